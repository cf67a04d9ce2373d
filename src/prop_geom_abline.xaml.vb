' Edits a geom_abline in a property panel. On the first Loaded event, the object's aes, na_rm and
' show_legend values are copied into the controls. After that, each control handler writes its
' change straight back into CurrentObject, so CurrentObject must be assigned before the panel
' loads.
Imports Norvetix.DataClass
Public Class prop_geom_abline
    Public Property CurrentObject As geom_abline

    Dim FirstLoad As Boolean = True

    Private Sub prop_geom_abline_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again when the panel re-enters the visual tree, and FirstLoad keeps
        ' later edits from being reset.
        If FirstLoad = True Then
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            'Na_rm
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            'Show_legend
            If CurrentObject.show_legend = "NA" Then
                ' Indexes 0, 1 and 2 map to NA, FALSE and TRUE, the reverse of
                ' cb_ShowLegend_SelectionChanged; any other stored value leaves the combo's
                ' selection unchanged.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub

#Region "Modif Data"

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter reruns the plot by calling the main window's run-plot handler directly.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
#End Region

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If

    End Sub

End Class
