''' <summary>
''' A WPF property panel that shows the settings of one stat_density_2d object and writes the user's
''' edits back into it. The Loaded handler fills every control from CurrentObject a single time.
''' While it does so, firstLoad stays True, which makes most change handlers ignore the values being
''' set. The column combo boxes list the columns of the chosen data set. Picking a column copies its
''' name into the matching text box, and from there it reaches CurrentObject. Pressing Enter in the
''' data box asks the main window to run the plot.
''' </summary>
Public Class prop_stat_density_2d
    Public Property CurrentObject As DataClass.stat_density_2d

    ''' <summary>
    ''' Stays True until the end of the first Loaded run, so a later Loaded event does not refill
    ''' the controls. The guarded change handlers skip writing to CurrentObject while the load sets
    ''' control values.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_density_2d_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            ' The position and geometry sub-controls are given the object before RefreshGUI, so
            ' they read their values from it.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()


            ' Names of all loaded data sets, offered in cb_Data as choices for the Data text.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            Me.cb_Data.ItemsSource = lst
            Me.txt_Data.txt_T.Text = CurrentObject.Data
            Me.txt_Data.Obj = CurrentObject
            Me.txt_X.Text = CurrentObject.x
            Me.txt_y.Text = CurrentObject.y
            ' Column lists come first from the parent's data set, then from the object's own data
            ' set if it has one, which replaces them. For example, with parent "df1" and own
            ' "df2", the X and y combos end up showing df2's columns. A matching set whose Columns
            ' is Nothing leaves the combos as they were.
            If Not CurrentObject.parent.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_col As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_col.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_col
                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = lst_col
                        Exit For
                    End If
                Next
            End If
            If Not CurrentObject.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_col As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_col.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_col
                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = lst_col
                        Exit For
                    End If
                Next
            End If
            ' firstLoad is still True here, so the TextChanged and contour handlers do not echo
            ' these values back.
            txt_n.Text = CurrentObject.n
            txt_h.Text = CurrentObject.h
            If CurrentObject.contour = True Then
                cb_contour.IsChecked = True
            Else
                cb_contour.IsChecked = False
            End If
            If CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If
            If CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If
            ' Maps the stored strings to combo positions 0, 1 and 2, the reverse of
            ' cb_ShowLegend_SelectionChanged. Any other string leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' From this point on, the guarded handlers start writing control changes into
            ' CurrentObject.
            firstLoad = False
        End If

    End Sub

    Private Sub cb_contour_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.contour = True
        End If
    End Sub

    Private Sub cb_contour_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.contour = False
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    Private Sub txt_h_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.h = txt_h.Text
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by firstLoad. Enter calls the main window's plot-run click handler directly,
    ''' passing Nothing for both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen set name into txt_Data and reloads the X and y column lists for that set.
    ''' The geometry sub-control is refreshed only when the set is found and has columns.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If Me.cb_Data.SelectedIndex > -1 Then
                Me.txt_Data.txt_T.Text = Me.cb_Data.SelectedItem
                Dim lst As New List(Of String)
                For a = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(a).Name = Me.cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(a).Columns) Then
                            Exit For
                        End If
                        For i = 0 To My.Application.lst_DataSets(a).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(a).Columns(i))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst
                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = lst
                        Me.txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Clearing the selection lets the same data set be picked again. It also re-enters
                ' this handler, where the check for an index above -1 makes it do nothing.
                Me.cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the column name instead of replacing the text. For example, with
    ''' "a" already in the box, picking "b" gives "ab". The new text then reaches CurrentObject.x
    ''' through txt_X_TextChanged.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If Me.cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_X.Text = Me.txt_X.Text & Me.cb_X.SelectedItem
                Else
                    Me.txt_X.Text = Me.cb_X.SelectedItem
                End If
                ' Resets the selection so the combo acts as a picker: any column can be chosen
                ' again, including the same one.
                Me.cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = Me.txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Same picker behaviour as cb_X, feeding txt_y and therefore CurrentObject.y.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If Me.cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_y.Text = Me.txt_y.Text & Me.cb_y.SelectedItem
                Else
                    Me.txt_y.Text = Me.cb_y.SelectedItem
                End If
                Me.cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the contour handlers, these checkbox handlers have no firstLoad check. When the load
    ''' sets the box, it writes the value it just read straight back to na_rm.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Also unguarded. Setting SelectedIndex during the load stores the same string back into
    ''' show_legend.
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
    ''' inherit_aes follows the checkbox directly, including when the load first sets it.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
