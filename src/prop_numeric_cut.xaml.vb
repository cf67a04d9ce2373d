' A WPF panel that edits the settings of one DataProcClass.numeric_cut object held in
' CurrentObject. On its first Loaded event it copies every setting into the controls, fills the
' variable list from the closest earlier qualifying object in the parent's Objects list, and calls
' ModeActivate to show only the controls for the current mode. After that, each change handler
' writes its control's value straight back to CurrentObject, and firstLoad stops those writes
' during the initial fill. Pressing Enter in any listed input runs the main window's plot handler.
' CurrentObject must be assigned before the panel loads.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_numeric_cut
    ''' <summary>
    ''' The object being edited. Every handler and ModeActivate dereference it, so it must be set
    ''' before Loaded fires.
    ''' </summary>
    Public CurrentObject As DataProcClass.numeric_cut

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. Setting Text, IsChecked or SelectedIndex
    ''' during that pass raises TextChanged, Checked and SelectionChanged, and each handler checks
    ''' this flag so those events do not write back. It also ensures the controls are filled only
    ''' once if Loaded fires again.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Shared KeyUp handler for the text boxes and combo boxes. Only the Enter key does anything;
    ''' every other key is ignored.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles cb_variable.KeyUp, cb_mode.KeyUp, txt_breaks.KeyUp, txt_labels.KeyUp, txt_diglab.KeyUp, txt_number_n.KeyUp, txt_interval_n.KeyUp, _
        txt_interval_length.KeyUp, txt_width_width.KeyUp, txt_width_center.KeyUp, txt_width_boundary.KeyUp, cb_width_closed.KeyUp, txt_col_name.KeyUp

        If (e.Key = System.Windows.Input.Key.Enter) Then
            ' Assumes the application's main window is a MainWindow with a myPlotDefinition
            ' member. The run handler is called directly with Nothing for both sender and event
            ' arguments.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If


    End Sub


    Private Sub prop_numeric_cut_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If (firstLoad = True) Then
            txt_col_name.Text = CurrentObject.colNAme


            ' Mode is stored with literal quote characters, so the comparison strings include the
            ' quotes. The index order here (basic 0, number 1, interval 2, width 3) must match
            ' cb_mode_SelectionChanged. Any other value leaves cb_mode untouched.
            If (CurrentObject.Mode = """basic""") Then
                cb_mode.SelectedIndex = 0
            ElseIf (CurrentObject.Mode = """number""") Then
                cb_mode.SelectedIndex = 1
            ElseIf (CurrentObject.Mode = """interval""") Then
                cb_mode.SelectedIndex = 2
            ElseIf (CurrentObject.Mode = """width""") Then
                cb_mode.SelectedIndex = 3
            End If

            ' Text settings are copied as raw strings, with no parsing or validation.
            txt_breaks.Text = CurrentObject.breaks

            txt_labels.Text = CurrentObject.labels


            ' Each Boolean setting maps directly onto its check box; the same pattern repeats for
            ' right and ordered_result.
            If (CurrentObject.include_lowest = True) Then
                chb_IncludeLowest.IsChecked = True
            Else
                chb_IncludeLowest.IsChecked = False
            End If

            If (CurrentObject.right = True) Then
                chb_rigth.IsChecked = True
            Else
                chb_rigth.IsChecked = False
            End If


            txt_diglab.Text = CurrentObject.dig_lab

            If (CurrentObject.ordered_result = True) Then
                chb_ordered_result.IsChecked = True
            Else
                chb_ordered_result.IsChecked = False
            End If

            txt_number_n.Text = CurrentObject.number_n
            txt_interval_n.Text = CurrentObject.interval_n
            txt_interval_length.Text = CurrentObject.interval_length
            txt_width_boundary.Text = CurrentObject.width_boundary
            txt_width_center.Text = CurrentObject.width_center
            txt_width_width.Text = CurrentObject.width_width


            ' Index 0 is right and index 1 is left, matching cb_closed_SelectionChanged. An
            ' unrecognised value leaves the combo box unchanged.
            If (CurrentObject.width_closed = """right""") Then
                cb_width_closed.SelectedIndex = 0
            ElseIf (CurrentObject.width_closed = """left""") Then
                cb_width_closed.SelectedIndex = 1
            End If

            ' Builds the column choices from the output columns of an earlier object in the
            ' parent's list.
            Dim FinalColumns = New List(Of String)()
            Dim currentIndex As Integer = 0
            ' This object's position in the parent's list. It is -1 if the object is absent and 0
            ' if it comes first; in both cases the variable list stays empty.
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' Defaults to 0. If no earlier object is both enabled and has final columns, the
            ' columns are read from the first object in the list anyway.
            Dim lastRelevant As Integer
            If (currentIndex > 0) Then
                ' Walks backwards and stops at the nearest qualifying object. For example, with
                ' objects [A enabled with columns, B disabled, this] and currentIndex 2, i=1 is
                ' skipped and i=0 is chosen, so lastRelevant is 0.
                For i As Integer = currentIndex - 1 To 0 Step -1

                    If (CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0) Then
                        lastRelevant = i
                        Exit For
                    End If
                Next
                ' Copies the columns into a new list, so later changes to the source collection do
                ' not alter the combo box items.
                For i As Integer = 0 To CurrentObject.parent.Objects(lastRelevant).Info.Final_Columns.count - 1
                    FinalColumns.Add(CurrentObject.parent.Objects(lastRelevant).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = FinalColumns


                ' An empty col means nothing is selected. A saved column that is no longer offered
                ' is cleared on CurrentObject, not just in the UI. The SelectionChanged raised by
                ' setting SelectedItem is ignored because firstLoad is still True.
                If (CurrentObject.col <> "") Then
                    If (FinalColumns.Contains(CurrentObject.col) = True) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If
            ' Runs after Mode has been read, because ModeActivate decides visibility from
            ' CurrentObject.Mode and not from cb_mode. Clearing firstLoad last lets every later
            ' user edit write through.
            ModeActivate()
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' SelectedItem is an Object and is assigned to col by implicit conversion. Clearing the
    ''' selection passes Nothing.
    ''' </summary>
    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_variable.SelectionChanged
        If (firstLoad = False) Then
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_col_name.TextChanged
        If (firstLoad = False) Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    ''' <summary>
    ''' Translates the index back to a quoted mode string, then refreshes which controls are
    ''' visible. With no selection (index -1), Mode keeps its old value, but ModeActivate still
    ''' runs.
    ''' </summary>
    Private Sub cb_mode_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_mode.SelectionChanged
        If (firstLoad = False) Then
            If (cb_mode.SelectedIndex = 0) Then
                CurrentObject.Mode = """basic"""
            ElseIf (cb_mode.SelectedIndex = 1) Then
                CurrentObject.Mode = """number"""
            ElseIf (cb_mode.SelectedIndex = 2) Then
                CurrentObject.Mode = """interval"""
            ElseIf (cb_mode.SelectedIndex = 3) Then
                CurrentObject.Mode = """width"""
            End If

            ModeActivate()
        End If
    End Sub

    ''' <summary>
    ''' First collapses every mode-specific image, label and input, then makes visible only the
    ''' group for CurrentObject.Mode. Collapsed rather than Hidden lets hidden rows give up their
    ''' layout space. An unrecognised mode leaves everything collapsed. New mode-specific controls
    ''' must be added to both the collapse list and their mode's branch.
    ''' </summary>
    Private Sub ModeActivate()
        img_breaks.Visibility = Windows.Visibility.Collapsed
        lbl_breaks.Visibility = Windows.Visibility.Collapsed
        txt_breaks.Visibility = Windows.Visibility.Collapsed

        img_labels.Visibility = Windows.Visibility.Collapsed
        lbl_Labels.Visibility = Windows.Visibility.Collapsed
        txt_labels.Visibility = Windows.Visibility.Collapsed
        chb_IncludeLowest.Visibility = Windows.Visibility.Collapsed
        chb_rigth.Visibility = Windows.Visibility.Collapsed
        img_IncludeLowest.Visibility = Windows.Visibility.Collapsed
        img_rigth.Visibility = Windows.Visibility.Collapsed

        img_diglab.Visibility = Windows.Visibility.Collapsed
        lbl_diglab.Visibility = Windows.Visibility.Collapsed
        txt_diglab.Visibility = Windows.Visibility.Collapsed
        chb_ordered_result.Visibility = Windows.Visibility.Collapsed
        img_ordered_result.Visibility = Windows.Visibility.Collapsed

        img_number_n.Visibility = Windows.Visibility.Collapsed
        lbl_number_n.Visibility = Windows.Visibility.Collapsed
        txt_number_n.Visibility = Windows.Visibility.Collapsed

        img_interval_n.Visibility = Windows.Visibility.Collapsed
        lbl_interval_n.Visibility = Windows.Visibility.Collapsed
        txt_interval_n.Visibility = Windows.Visibility.Collapsed
        img_interval_length.Visibility = Windows.Visibility.Collapsed
        lbl_interval_length.Visibility = Windows.Visibility.Collapsed
        txt_interval_length.Visibility = Windows.Visibility.Collapsed

        img_width_width.Visibility = Windows.Visibility.Collapsed
        lbl_width_width.Visibility = Windows.Visibility.Collapsed
        txt_width_width.Visibility = Windows.Visibility.Collapsed
        img_width_center.Visibility = Windows.Visibility.Collapsed
        lbl_width_center.Visibility = Windows.Visibility.Collapsed
        txt_width_center.Visibility = Windows.Visibility.Collapsed
        img_width_boundary.Visibility = Windows.Visibility.Collapsed
        lbl_width_boundary.Visibility = Windows.Visibility.Collapsed
        txt_width_boundary.Visibility = Windows.Visibility.Collapsed
        img_width_closed.Visibility = Windows.Visibility.Collapsed
        lbl_width_closed.Visibility = Windows.Visibility.Collapsed
        cb_width_closed.Visibility = Windows.Visibility.Collapsed

        ' The basic mode shows breaks, labels, include-lowest, right, dig_lab and ordered_result.
        ' The other three modes each show only their own parameters.
        If (CurrentObject.Mode = """basic""") Then
            img_breaks.Visibility = Windows.Visibility.Visible
            lbl_breaks.Visibility = Windows.Visibility.Visible
            txt_breaks.Visibility = Windows.Visibility.Visible

            img_labels.Visibility = Windows.Visibility.Visible
            lbl_Labels.Visibility = Windows.Visibility.Visible
            txt_labels.Visibility = Windows.Visibility.Visible
            chb_IncludeLowest.Visibility = Windows.Visibility.Visible
            chb_rigth.Visibility = Windows.Visibility.Visible
            img_IncludeLowest.Visibility = Windows.Visibility.Visible
            img_rigth.Visibility = Windows.Visibility.Visible

            img_diglab.Visibility = Windows.Visibility.Visible
            lbl_diglab.Visibility = Windows.Visibility.Visible
            txt_diglab.Visibility = Windows.Visibility.Visible
            chb_ordered_result.Visibility = Windows.Visibility.Visible
            img_ordered_result.Visibility = Windows.Visibility.Visible
        ElseIf (CurrentObject.Mode = """number""") Then
            img_number_n.Visibility = Windows.Visibility.Visible
            lbl_number_n.Visibility = Windows.Visibility.Visible
            txt_number_n.Visibility = Windows.Visibility.Visible
        ElseIf (CurrentObject.Mode = """interval""") Then
            img_interval_n.Visibility = Windows.Visibility.Visible
            lbl_interval_n.Visibility = Windows.Visibility.Visible
            txt_interval_n.Visibility = Windows.Visibility.Visible
            img_interval_length.Visibility = Windows.Visibility.Visible
            lbl_interval_length.Visibility = Windows.Visibility.Visible
            txt_interval_length.Visibility = Windows.Visibility.Visible
        ElseIf (CurrentObject.Mode = """width""") Then
            img_width_width.Visibility = Windows.Visibility.Visible
            lbl_width_width.Visibility = Windows.Visibility.Visible
            txt_width_width.Visibility = Windows.Visibility.Visible
            img_width_center.Visibility = Windows.Visibility.Visible
            lbl_width_center.Visibility = Windows.Visibility.Visible
            txt_width_center.Visibility = Windows.Visibility.Visible
            img_width_boundary.Visibility = Windows.Visibility.Visible
            lbl_width_boundary.Visibility = Windows.Visibility.Visible
            txt_width_boundary.Visibility = Windows.Visibility.Visible
            img_width_closed.Visibility = Windows.Visibility.Visible
            lbl_width_closed.Visibility = Windows.Visibility.Visible
            cb_width_closed.Visibility = Windows.Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' Each text handler after this one stores its text box content as-is into the matching field.
    ''' Empty text stores an empty string.
    ''' </summary>
    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_breaks.TextChanged
        If (firstLoad = False) Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub

    ''' <summary>
    ''' Puts a sample breaks vector into the text box. The resulting TextChanged then stores it in
    ''' CurrentObject.breaks, once firstLoad is False.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(2,5,10,20,50)"
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_labels.TextChanged
        If (firstLoad = False) Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub

    ''' <summary>
    ''' The doubled quotes yield the text c("Very low", "Low", "Middle", "High"), and
    ''' txt_labels_TextChanged then saves it to CurrentObject.labels.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "c(""Very low"", ""Low"", ""Middle"", ""High"")"
    End Sub

    ''' <summary>
    ''' Checked and Unchecked are handled as a pair, so either state change writes the matching
    ''' Boolean value.
    ''' </summary>
    Private Sub chb_IncludeLowest_Checked(sender As Object, e As RoutedEventArgs) Handles chb_IncludeLowest.Checked
        If (firstLoad = False) Then
            CurrentObject.include_lowest = True
        End If
    End Sub

    Private Sub chb_IncludeLowest_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_IncludeLowest.Unchecked
        If (firstLoad = False) Then
            CurrentObject.include_lowest = False
        End If
    End Sub

    ''' <summary>
    ''' Same pairing for the right flag. The control name chb_rigth must stay as it is, because the
    ''' XAML-declared control uses it.
    ''' </summary>
    Private Sub chb_rigth_Checked(sender As Object, e As RoutedEventArgs) Handles chb_rigth.Checked
        If (firstLoad = False) Then
            CurrentObject.right = True
        End If
    End Sub

    Private Sub chb_rigth_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_rigth.Unchecked
        If (firstLoad = False) Then
            CurrentObject.right = False
        End If
    End Sub

    Private Sub txt_diglab_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_diglab.TextChanged
        If (firstLoad = False) Then
            CurrentObject.dig_lab = txt_diglab.Text
        End If
    End Sub

    ''' <summary>
    ''' Same pairing for ordered_result.
    ''' </summary>
    Private Sub chb_ordered_result_Checked(sender As Object, e As RoutedEventArgs) Handles chb_ordered_result.Checked
        If (firstLoad = False) Then
            CurrentObject.ordered_result = True
        End If
    End Sub

    Private Sub chb_ordered_result_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_ordered_result.Unchecked
        If (firstLoad = False) Then
            CurrentObject.ordered_result = False
        End If
    End Sub

    ''' <summary>
    ''' number_n is stored as text. Any conversion to a number is left to the consumer of
    ''' CurrentObject.
    ''' </summary>
    Private Sub txt_number_n_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_number_n.TextChanged
        If (firstLoad = False) Then
            CurrentObject.number_n = txt_number_n.Text
        End If
    End Sub

    ''' <summary>
    ''' interval_length and interval_n are saved independently, and both stay stored even when
    ''' another mode is active.
    ''' </summary>
    Private Sub txt_interval_length_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_interval_length.TextChanged
        If (firstLoad = False) Then
            CurrentObject.interval_length = txt_interval_length.Text
        End If
    End Sub

    Private Sub txt_interval_n_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_interval_n.TextChanged
        If (firstLoad = False) Then
            CurrentObject.interval_n = txt_interval_n.Text
        End If
    End Sub

    ''' <summary>
    ''' The width-mode fields are written on every keystroke, so CurrentObject always holds the
    ''' current text.
    ''' </summary>
    Private Sub txt_width_width_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_width_width.TextChanged
        If (firstLoad = False) Then
            CurrentObject.width_width = txt_width_width.Text
        End If
    End Sub

    Private Sub txt_width_center_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_width_center.TextChanged
        If (firstLoad = False) Then
            CurrentObject.width_center = txt_width_center.Text
        End If
    End Sub

    Private Sub txt_width_boundary_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_width_boundary.TextChanged
        If (firstLoad = False) Then
            CurrentObject.width_boundary = txt_width_boundary.Text
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the mapping used in Loaded: index 0 stores the quoted right value and index 1 stores
    ''' the quoted left value. Any other index leaves width_closed unchanged.
    ''' </summary>
    Private Sub cb_closed_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_width_closed.SelectionChanged
        If (firstLoad = False) Then
            If (cb_width_closed.SelectedIndex = 0) Then
                CurrentObject.width_closed = """right"""
            ElseIf (cb_width_closed.SelectedIndex = 1) Then
                CurrentObject.width_closed = """left"""
            End If
        End If
    End Sub

End Class
