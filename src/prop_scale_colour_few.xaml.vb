' Panel that passes CurrentObject to the embedded scale_prop panel and keeps its palette text in
' step with a three-item combo box. Index 0 is Medium, 1 is Dark and 2 is Light, each stored with
' surrounding quote marks. Changes only reach the object after the first Loaded pass has finished,
' and Enter in the combo box re-runs the plot.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Forms

Public Partial Class prop_scale_colour_few
    Public CurrentObject As Object
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_few_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' The comparison includes the quote characters, so an unquoted Medium would not match,
            ' and any unmatched value keeps the combo box's existing selection.
            If CurrentObject.palette = """Medium""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.palette = """Dark""" Then
                txt_palette.SelectedIndex = 1
            ElseIf CurrentObject.palette = """Light""" Then
                txt_palette.SelectedIndex = 2
            End If
            ' Set only after SelectedIndex is assigned, so the SelectionChanged event that
            ' assignment raises does not write back.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txt_palette.KeyUp
        If e.Key = System.Windows.Input.Key.Enter Then
            Dim main As MainWindow
            main = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_palette_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles txt_palette.SelectionChanged
        If firstLoad = False Then
            If txt_palette.SelectedIndex = 0 Then
                CurrentObject.palette = """Medium"""
            ElseIf txt_palette.SelectedIndex = 1 Then
                CurrentObject.palette = """Dark"""
            ElseIf txt_palette.SelectedIndex = 2 Then
                CurrentObject.palette = """Light"""
            End If
        End If
    End Sub
End Class
