' Binds the editable settings of a stat_summary object to the controls of a WPF panel. On the
' first Loaded event it copies the object's fields into the controls, fills the dataset list from
' My.Application.lst_DataSets, and fills the x and y column pickers from the matching dataset's
' columns. After that, the TextChanged handlers write each text box back to CurrentObject. The
' firstLoad flag keeps the initial fill from writing back. The combo boxes work as one-shot
' pickers: a selection copies its item into a text box, then the combo resets to no selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_summary

    ''' <summary>
    ''' Must be assigned before the panel loads, because every handler uses it without a null check.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_summary
    ''' <summary>
    ''' Stays True until the end of the first Loaded pass, so the text and picker handlers ignore
    ''' the control changes made while populating. It also stops a later Loaded event from refilling
    ''' the controls.
    ''' </summary>
    Public firstLoad As Boolean = True

    Private Sub prop_stat_summary_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim ls As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                ls.Add(My.Application.lst_DataSets.Item(i).Name)
            Next
            cb_Data.ItemsSource = ls

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' Column lists come from the parent's dataset first. If the object has its own Data
            ' naming a dataset with columns, the block below replaces them, so the object's own
            ' dataset wins. For example, with parent "df1" and own "df2", the pickers show the
            ' columns of df2. Requires CurrentObject.parent to be set.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.parent.Data Then
                        ' Only the first dataset with a matching name is used. If its Columns is
                        ' Nothing, the pickers keep what they had before.
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For

                        Dim lsCol As New List(Of String)
                        For icol As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lsCol.Add(My.Application.lst_DataSets.Item(i).Columns(icol))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lsCol
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lsCol

                        Exit For

                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For

                        Dim lsCol As New List(Of String)
                        For icol As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lsCol.Add(My.Application.lst_DataSets.Item(i).Columns(icol))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lsCol
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lsCol

                        Exit For

                    End If
                Next
            End If

            txt_fun_args.Text = CurrentObject.fun_args
            txt_fun_y.Text = CurrentObject.fun_y
            txt_fun_ymax.Text = CurrentObject.fun_ymax
            txt_fun_ymin.Text = CurrentObject.fun_ymin
            txt_fun_data.Text = CurrentObject.fun_data

            ' Setting IsChecked here raises the unguarded Checked handlers, which write the same
            ' value back to CurrentObject.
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


            ' Maps "NA" to 0, "FALSE" to 1 and "TRUE" to 2. Any other string leaves the combo's
            ' selection untouched. The resulting SelectionChanged event writes the same string
            ' back.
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
    ''' The menu handlers copy the clicked item's Tag into a text box, and that box's TextChanged
    ''' handler then stores the text on CurrentObject. Tag is read late-bound because sender is
    ''' typed As Object.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_fun_data.Text = sender.Tag
    End Sub

    Private Sub txt_fun_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.fun_y = txt_fun_y.Text
    End Sub

    Private Sub txt_fun_ymin_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.fun_ymin = txt_fun_ymin.Text
    End Sub

    Private Sub txt_fun_ymax_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.fun_ymax = txt_fun_ymax.Text
    End Sub

    Private Sub txt_fun_args_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.fun_args = txt_fun_args.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_fun_y.Text = sender.Tag
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_fun_ymin.Text = sender.Tag
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_fun_ymax.Text = sender.Tag
    End Sub

    ''' <summary>
    ''' All text boxes share this handler, so Enter in any of them reruns the plot. The cast fails
    ''' if the main window is not Norvetix.MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, Norvetix.MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset writes its name into txt_Data's inner text box, loads that dataset's
    ''' columns into both pickers and refreshes txt_stat_geom.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim ls As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1

                If My.Application.lst_DataSets.Item(i).Name = cb_Data.SelectedItem Then
                    ' A dataset without columns stops the search before any picker or
                    ' txt_stat_geom is updated, though the name has already been written above.
                    If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                    For icol As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                        ls.Add(My.Application.lst_DataSets.Item(i).Columns(icol))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = ls
                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = ls
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next

            ' Clearing the selection lets the same dataset be picked again. The SelectionChanged
            ' event this raises does nothing, because the index is now -1.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.x = txt_X.Text
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_X.SelectedIndex > -1 Then
            ' Holding Right Shift (not Left Shift) appends the column name instead of replacing
            ' the text. For example, "a" plus a pick of "b" gives "ab".
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            ' Resetting re-enters this handler, but the -1 check makes that pass a no-op, so the
            ' same column can be chosen repeatedly.
            cb_X.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.y = txt_y.Text
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_y.SelectedIndex > -1 Then
            ' Same Right Shift append rule as the x picker.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_y.Text = txt_y.Text & cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' These checkbox handlers have no firstLoad guard, so they also run during the initial fill.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the mapping used on load: index 0 gives "NA", 1 gives "FALSE" and 2 gives "TRUE".
    ''' An index of -1 leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
            Exit Sub
        End If
        If cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
            Exit Sub
        End If
        If cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
            Exit Sub
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Also receives text set by MenuItem_Click, so menu picks are stored here once loading has
    ''' finished.
    ''' </summary>
    Private Sub txt_fun_data_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.fun_data = txt_fun_data.Text
    End Sub

End Class
