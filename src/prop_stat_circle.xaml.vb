' Edits a stat_circle object through a property panel. On first load it copies the object's values
' into the controls, and afterwards most handlers write user changes back into that same object.
' The firstLoad flag keeps the n text and data-combo handlers from acting while the controls are
' being filled. The data combo box lists the names of the application's datasets and copies the
' chosen name into the data text box. Pressing Enter in that box runs the main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

Class prop_stat_circle

    ''' <summary>
    ''' Must be set before the panel loads, because Loaded reads it without a null check.
    ''' </summary>
    Property CurrentObject As DataClass.stat_circle
    ''' <summary>
    ''' Cleared at the end of the first Loaded, so a later Loaded (for example when the panel
    ''' re-enters the visual tree) does not refill the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub prop_stat_bezier_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lstTemp As New List(Of String)
            ' Datasets named a and b give the combo items a, b, in list order.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lstTemp.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lstTemp

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_n.Text = CurrentObject.n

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

            ' Uses the same index order as cb_ShowLegend_SelectionChanged: 0 is NA, 1 is FALSE, 2
            ' is TRUE. Any other string leaves the selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Guarded so that filling txt_n during load does not write back into the object.
    ''' </summary>
    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim lstTemp As New List(Of String)

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1

                    ' Only the first dataset whose name matches is used. If its Columns is
                    ' Nothing, the loop exits without refreshing txt_stat_geom.
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then

                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstTemp.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next

                ' Clearing the selection lets the combo act as a picker, so choosing the same name
                ' again still fires a change.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by firstLoad: setting IsChecked during load writes the loaded value straight
    ''' back.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Also fires during load, where it rewrites the same string that was just read.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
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
End Class
