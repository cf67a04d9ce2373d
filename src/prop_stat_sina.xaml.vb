''' <summary>
''' Provides the WPF property panel for a DataClass.stat_sina object, which must be assigned to
''' CurrentObject before the panel loads. On the first Loaded event it copies the object's stored
''' values into the text boxes, check boxes and combo boxes. It also fills the data-set picker from
''' My.Application.lst_DataSets and fills the X/Y column pickers from the matching data set. After
''' that, each control's change handler writes its value back to CurrentObject. The shared firstLoad
''' flag lets some handlers ignore the events raised while the load is still filling controls.
''' </summary>
Public Class prop_stat_sina

    Public Property CurrentObject As DataClass.stat_sina
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the handlers it guards skip writes during
    ''' that pass, and a later Loaded event does not refill the controls.
    ''' </summary>
    Private firstLoad As Boolean = True

#Region "Propertiers Change"

    Private Sub prop_stat_sina_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            ' The two child editors receive the same CurrentObject and refresh themselves before
            ' the remaining fields are filled.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()


            ' Data-set names are listed in collection order, so combo index i corresponds to
            ' lst_DataSets item i.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                lst.Add(My.Application.lst_DataSets.Item(i).Name)
            Next
            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            'Add Axis to list
            If Not CurrentObject.parent.Data = "" Then
                ' The column pickers are first filled from the parent's data set, matched by name.
                ' Only the first match is used, and a match whose Columns is Nothing leaves the
                ' pickers empty.
                For i = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim lst_col As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1 Step 1
                            lst_col.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_col
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_col


                        Exit For
                    End If
                Next
            End If
            ' Runs after the parent block, so the object's own data set wins. For example, with
            ' parent "df1" and own "df2", both having columns, the pickers end up showing df2's
            ' columns. If the own name matches nothing, the parent's columns remain.
            If Not CurrentObject.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim lst_col As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1 Step 1
                            lst_col.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_col
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_col

                        Exit For
                    End If
                Next
            End If

            txt_binwidth.Text = CurrentObject.binwidth
            txt_bins.Text = CurrentObject.bins

            If CurrentObject.scale Then
                chb_scale.IsChecked = True
            Else
                chb_scale.IsChecked = False
            End If

            ' method is stored with literal double quotes (Chr(34)), so the comparison must
            ' include them. Any other value leaves cb_method at its existing selection.
            If CurrentObject.method = Chr(34) & "density" & Chr(34) Then
                cb_method.SelectedIndex = 0
            ElseIf CurrentObject.method = Chr(34) & "counts" & Chr(34) Then
                cb_method.SelectedIndex = 1
            End If
            txt_maxwidth.Text = CurrentObject.maxwidth
            txt_adjust.Text = CurrentObject.adjust
            txt_bin_limit.Text = CurrentObject.bin_limit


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

            ' Maps the stored text "NA", "FALSE" or "TRUE" to combo index 0, 1 or 2. Any other
            ' text leaves the selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so the guarded handlers start writing
            ' only for user edits.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' This handler is not guarded by firstLoad, so it also fires while the load fills the box,
    ''' writing back the value that was just read. The same holds for the bins, maxwidth, adjust,
    ''' bin_limit, method, na_rm, inherit_aes and show_legend handlers.
    ''' </summary>
    Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.binwidth = txt_binwidth.Text
    End Sub

    Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bins = txt_bins.Text
    End Sub

    Private Sub chb_scale_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.scale = True
        End If
    End Sub
    Private Sub chb_scale_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.scale = False
        End If
    End Sub

    ''' <summary>
    ''' Converts index 0 or 1 back to the quoted form that the load comparison expects. An index of
    ''' -1 leaves method unchanged.
    ''' </summary>
    Private Sub cb_method_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_method.SelectedIndex = 0 Then
            CurrentObject.method = Chr(34) & "density" & Chr(34)
        ElseIf cb_method.SelectedIndex = 1 Then
            CurrentObject.method = Chr(34) & "counts" & Chr(34)
        End If
    End Sub

    Private Sub txt_maxwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.maxwidth = txt_maxwidth.Text
    End Sub

    Private Sub txt_adjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.adjust = txt_adjust.Text
    End Sub

    Private Sub txt_bin_limit_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bin_limit = txt_bin_limit.Text
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Acts as a column picker rather than a stored selection. For example, with txt_y holding "a"
    ''' and Right Shift held, picking "b" gives "ab"; without Shift it gives "b". The text change
    ''' then reaches CurrentObject.y through txt_y_TextChanged.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then

            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                ' Resetting to -1 lets the same column be picked again. The resulting re-entry
                ' into this handler is ignored by the index check.
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the data box runs the plot through the main window's plot
            ' definition.
            Dim w As MainWindow = My.Application.MainWindow
            w.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                ' Writes the chosen data-set name into the data box before reloading the column
                ' pickers for that set.
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                For i = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    If My.Application.lst_DataSets.Item(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim lst_col As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1 Step 1
                            lst_col.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_col
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_col
                        ' The geom editor is refreshed only when a matching data set with columns
                        ' is found.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Cleared so the same data set can be chosen again. The re-entry with -1 is
                ' ignored by the check above.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            ' Guarded so the load's assignment of txt_X does not trigger a write back to the
            ' object.
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Unguarded, so the load's IsChecked assignment fires this handler with the value it already
    ''' holds.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Inverse of the load mapping: index 0, 1 or 2 becomes "NA", "FALSE" or "TRUE". An index of -1
    ''' leaves show_legend unchanged.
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

    ''' <summary>
    ''' Paired with the Unchecked handler below, so every toggle sets inherit_aes directly from the
    ''' check state.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

End Class
