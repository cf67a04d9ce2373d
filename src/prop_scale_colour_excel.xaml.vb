' Panel that maps CurrentObject's palette text to a three-item combo box and back, after passing
' the object to the embedded scale_prop panel. The palette text keeps its quote marks, and both
' directions use the same order: 0 line, 1 fill, 2 new. firstLoad stops the selection set during
' loading from being written back.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Forms

Public Partial Class prop_scale_colour_excel
    Public CurrentObject As Object
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_excel_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' Each literal such as """line""" is the word wrapped in quote characters. A palette
            ' that matches none of the three leaves the combo box selection unchanged.
            If CurrentObject.palette = """line""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.palette = """fill""" Then
                txt_palette.SelectedIndex = 1
            ElseIf CurrentObject.palette = """new""" Then
                txt_palette.SelectedIndex = 2
            End If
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
            ' An index of -1, meaning no selection, matches no branch and leaves palette
            ' untouched.
            If txt_palette.SelectedIndex = 0 Then
                CurrentObject.palette = """line"""
            ElseIf txt_palette.SelectedIndex = 1 Then
                CurrentObject.palette = """fill"""
            ElseIf txt_palette.SelectedIndex = 2 Then
                CurrentObject.palette = """new"""
            End If
        End If
    End Sub
End Class
