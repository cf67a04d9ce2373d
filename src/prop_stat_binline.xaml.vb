' A property panel that edits one stat_binline object. On its first Loaded event it copies the
' object's fields into text boxes, combo boxes and check boxes, and from then on each control's
' change handler writes the new value back to the object. The firstLoad flag is shared by the
' handlers: the guarded ones ignore events raised while the controls are being filled, and it is
' cleared at the end of the load routine. Column lists for the X and Y pickers come from the
' application's dataset list, matched by name first to the parent's dataset and then to the
' object's own one. The picker combo boxes act as one-shot inserters that reset to no selection
' after copying their item.
Imports System.Windows

Public Class prop_stat_binline
    ''' <summary>
    ''' The object being edited; it must be set before the control loads, since the Loaded handler
    ''' reads it and its parent without a null check.
    ''' </summary>
    Property CurrentObject As DataClass.stat_binline
    ''' <summary>
    ''' True until the first Loaded run finishes; handlers test it to skip change events caused by
    ''' filling the controls.
    ''' </summary>
    Public firstLoad As Boolean = True
    ''' <summary>
    ''' Loaded can fire more than once in WPF; the flag limits initialisation to the first time.
    ''' </summary>
    Private Sub prop_stat_binline_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            ' Each child editor gets the object before its RefreshGUI call, so it refreshes from
            ' that object's values.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' cb_Data lists every dataset name in the application's order; choosing one is handled
            ' by cb_Data_SelectionChanged.
            Dim list As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                list.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = list
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            ' These are set while firstLoad is still True, so the TextChanged handlers do not
            ' write them back.
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' An empty parent Data skips the lookup; otherwise the first dataset with a matching
            ' name supplies the columns, and one whose Columns is Nothing leaves the pickers
            ' unchanged.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        Else
                            'Columns list for X , Y
                            Dim temp_list As New List(Of String)
                            For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                temp_list.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next


                            ' Set to Nothing first so the combo drops its previous items before
                            ' taking the new list.
                            cb_X.ItemsSource = Nothing
                            cb_X.ItemsSource = temp_list
                            cb_y.ItemsSource = Nothing
                            cb_y.ItemsSource = temp_list

                            Exit For
                        End If
                    End If
                Next
            End If


            ' This must run after the parent block: a layer dataset replaces both column lists.
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    ' Same name match as above; if the layer's dataset has no columns, the
                    ' parent's lists stay. Example: parent Data "df1" and layer Data "df2" with
                    ' columns a and b leave both pickers showing a and b.
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        Else
                            'Columns list for X and Y
                            Dim temp_list As New List(Of String)
                            For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                temp_list.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next

                            cb_X.ItemsSource = Nothing
                            cb_X.ItemsSource = temp_list
                            cb_y.ItemsSource = Nothing
                            cb_y.ItemsSource = temp_list

                            Exit For
                        End If
                    End If
                Next
            End If

            ' Bin settings are kept as text and copied unchanged; their TextChanged handlers have
            ' no firstLoad test, so these assignments store the same strings back.
            txt_binwidth.Text = CurrentObject.binwidth
            txt_bins.Text = CurrentObject.bins
            txt_center.Text = CurrentObject.center
            txt_boundary.Text = CurrentObject.boundary
            txt_breaks.Text = CurrentObject.breaks


            ' closed is stored with its surrounding double quote characters; index 1 shows left
            ' and every other value shows index 0, as cb_closed_SelectionChanged maps them.
            If CurrentObject.closed = """left""" Then
                cb_closed.SelectedIndex = 1
            Else
                cb_closed.SelectedIndex = 0
            End If
            If CurrentObject.pad = True Then
                chb_pad.IsChecked = True
            Else
                chb_pad.IsChecked = False
            End If

            If CurrentObject.draw_baseline = True Then
                chb_draw_baseline.IsChecked = True
            Else
                chb_draw_baseline.IsChecked = False
            End If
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


            ' A show_legend value other than NA, FALSE or TRUE leaves the combo's selection
            ' untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2

            End If

            ' Cleared last so that the guarded handlers react only to user edits.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Enter in the data box runs the plot through the main window's definition panel; CType throws
    ''' if the main window is of another type.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset copies its name into the Data text box and loads its columns into both
    ''' pickers; the geometry editor is refreshed only when the dataset has columns.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then

            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim temp_list As New List(Of String)
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        Else
                            For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                temp_list.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next

                            cb_X.ItemsSource = Nothing
                            cb_X.ItemsSource = temp_list
                            cb_y.ItemsSource = Nothing
                            cb_y.ItemsSource = temp_list
                            txt_stat_geom.RefreshGUI()
                            Exit For
                        End If

                    End If

                Next
                ' Resetting the selection raises SelectionChanged again with index -1, which the
                ' test above ignores, and lets the same dataset be chosen again.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps x in step with every keystroke once loading has finished.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then

            If cb_X.SelectedIndex > -1 Then
                ' Holding right Shift appends the column name instead of replacing the text, e.g.
                ' "a" then choosing "b" gives "ab"; setting txt_X.Text fires txt_X_TextChanged,
                ' which stores it in x.
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same write-back as for x, only after loading.
    ''' </summary>
    Private Sub txt_y_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then

            If cb_y.SelectedIndex > -1 Then
                ' Right Shift appends, as for X; the text change then reaches y through
                ' txt_y_TextChanged.
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem

                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' The na_rm handlers have no firstLoad test, so setting the box during load stores the value
    ''' just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' Indexes 0, 1 and 2 map to NA, FALSE and TRUE, the reverse of the load mapping; any other
    ''' index, such as -1, leaves the value unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Stored as typed, with no parsing; an empty box stores an empty string.
    ''' </summary>
    Private Sub txt_binwidth_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.binwidth = txt_binwidth.Text
    End Sub

    Private Sub txt_bins_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.bins = txt_bins.Text
    End Sub

    Private Sub txt_center_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.center = txt_center.Text
    End Sub

    Private Sub txt_boundary_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.boundary = txt_boundary.Text
    End Sub

    Private Sub txt_breaks_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.breaks = txt_breaks.Text
    End Sub

    ''' <summary>
    ''' Any index other than 1, including 0 and -1, stores right with its quote characters.
    ''' </summary>
    Private Sub cb_closed_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_closed.SelectedIndex = 1 Then
            CurrentObject.closed = """left"""
        Else
            CurrentObject.closed = """right"""

        End If
    End Sub

    ''' <summary>
    ''' The pad and draw_baseline handlers ignore events raised while loading.
    ''' </summary>
    Private Sub chb_pad_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.pad = True
        End If
    End Sub

    Private Sub chb_pad_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.pad = False
        End If
    End Sub

    Private Sub chb_draw_baseline_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.draw_baseline = True
        End If
    End Sub

    Private Sub chb_draw_baseline_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.draw_baseline = False
        End If
    End Sub
End Class
