' Edits the options of one ribbon layer object from a WPF panel. On the first Loaded event, the
' panel fills its check boxes and legend combo box from the object and connects the stat/position
' and aesthetics child controls to it. After that, every change handler writes its value directly
' into the shared CurrentObject. Pressing Enter in the data box asks the main window to redraw the
' plot.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports SearchOption = System.IO.SearchOption
Public Class prop_geom_ribbon
    Public Property CurrentObject() As DataClass.geom_ribbon
    ''' <summary>
    ''' This flag keeps a repeated Loaded event from re-seeding the controls and overwriting what
    ''' the user has already chosen.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_StatPos.StatChanged
        ' The aesthetics list is rebuilt after a stat change, because the set of valid mappings
        ' can differ.
        dataAES.RefreshGUI()
    End Sub


    Private Sub prop_geom_ribbon_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            ' The aesthetics control works on the object's own aes collection, so edits made there
            ' land directly on this layer.
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' "NA" selects item 0, "FALSE" item 1 and "TRUE" item 2; an unrecognised string leaves
            ' the combo unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub


    Private Sub chb_na_rm_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        ' Each index is turned back into the matching string, such as 2 to "TRUE"; an empty
        ' selection is ignored.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The main window must be of type MainWindow for this cast, and the plot runs as if
            ' its run button had been clicked.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
