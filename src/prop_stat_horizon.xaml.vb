' Shows and edits the settings of one stat_horizon object in a WPF panel. On the first Loaded
' event it copies the object's values into text boxes, checkboxes and combo boxes, and fills the
' column pickers from the application's dataset list. After that, change handlers write edits
' straight back to CurrentObject. The firstLoad flag sets the order: the X, Y and Data handlers
' ignore events until loading finishes, but the bandwidth, checkbox and legend handlers do not
' check it. CurrentObject must be set before the panel loads.
Imports Norvetix.DataClass
Class prop_stat_horizon

    Property CurrentObject As stat_horizon

    ''' <summary>
    ''' Stays True until the first Loaded run finishes, so a later Loaded event does not fill the
    ''' controls again and overwrite the user's edits.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_horizon_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            '---Position---
            txt_StatPos.objs = Me.CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()
            '--- Data ---
            Dim lst As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y


            '--- X, Y ---
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A dataset with no column list leaves the loop early, so the pickers keep
                        ' whatever list they already had.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lstX_Y As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstX_Y.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX_Y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstX_Y
                        Exit For
                    End If
                Next
            End If
            ' The object's own dataset wins over the parent's. If no dataset with this name is
            ' found, or it has no columns, the parent's columns stay in the pickers.
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lstX_Y As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstX_Y.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX_Y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstX_Y
                        Exit For
                    End If
                Next
            End If
            txt_bandwidth.Text = CurrentObject.bandwidth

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


            ' show_legend is stored as text. Any value other than these three leaves the combo
            ' with no selection.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so the guarded handlers do not write the
            ' loaded values back.
            firstLoad = False
        End If

    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If

    End Sub

    ''' <summary>
    ''' cb_y works as a picker, not a stored choice. The picked column is copied into txt_y, and
    ''' holding Right Shift appends it instead: with "a" in the box, a shift-pick of "b" gives "ab".
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                ' Resetting the selection lets the same column be picked again. The reset raises
                ' this event again, and the > -1 check ends that call.
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Has no firstLoad guard, so it also writes back while the load step fills the box.
    ''' </summary>
    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = txt_bandwidth.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting the text raises TextChanged, which stores "0.25" in the object.
        txt_bandwidth.Text = "0.25"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter in the data box starts a plot run through the main window's plot
        ' definition.
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, Norvetix.MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                ' Only the name goes into the data box. The combo is cleared afterwards, so it
                ' acts as a picker like cb_X and cb_y.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                '---Update X, Y---
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lstX_Y As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstX_Y.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX_Y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstX_Y

                        ' Runs only when the chosen dataset is found and has a column list.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If

    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Same picker rule as cb_y: Right Shift appends the column to the X text, and
                ' otherwise the pick replaces it.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub


    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Maps the combo index back to the same strings the load step reads. Any index other than
        ' 0 to 2, such as -1, leaves show_legend unchanged.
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
