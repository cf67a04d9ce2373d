' Binds a property panel to a count layer object in CurrentObject. On first load it fills the
' checkboxes and legend combo from the object and hands the object to the stat/position and
' aesthetics editors. After that each control change is written straight back. A stat change
' triggers an aesthetics redraw.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_count

    Property CurrentObject As DataClass.geom_count
    ''' <summary>
    ''' Stops repeated Loaded events from refilling the controls from the object.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_count_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        If FirstLoad Then
            ' The editor gets its object before refreshing so the refresh can read it.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' Setting IsChecked fires the Checked or Unchecked handlers below, which store the
            ' same flag back.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Indexes 0, 1 and 2 stand for NA, FALSE and TRUE; any other string leaves the index
            ' as it was.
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

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs) Handles chb_na_rm.Checked
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_na_rm.Unchecked
        CurrentObject.na_rm = False
    End Sub


    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_ShowLegend.SelectionChanged
        ' Index -1 (no selection) matches no branch, so show_legend keeps its value.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs) Handles chb_inheritAes.Checked
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_inheritAes.Unchecked
        CurrentObject.inherit_aes = False
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter asks the main window's plot definition to run the plot, with Nothing for
            ' sender and arguments.
            CType(System.Windows.Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
