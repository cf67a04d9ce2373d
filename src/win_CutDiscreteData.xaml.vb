' Defines a dialog that builds the text of an R-style binning call (`cut_interval`, `cut_number`,
' `cut_width` or `cut`) for one column, from values typed into the window. The caller sets `Col`
' before showing the window, and `Loaded` copies it into the x box. The `cb_CutAs` selection
' decides which parameter rows are shown and which branch `Rcode` uses to assemble the call. After
' the window closes, the caller can check `isApply` to tell the apply button from the other close
' button, then call `Rcode`, which reads the controls' current values.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Each parameter has up to three controls: a `lbl_` caption, a `txt_` or `cb_` input, and an
''' `img_` element. The `lbl_` controls for include_lowest, right and ordered_result are read
''' through `IsChecked`, so they act as the inputs themselves and have no `txt_` partner.
''' </summary>
Public Class win_CutDiscreteData
    ''' <summary>
    ''' Column expression supplied by the caller; it is only read once, on `Loaded`, so later
    ''' changes do not reach the x box.
    ''' </summary>
    Public Col As String
    ''' <summary>
    ''' Stays False unless `Button_Click_1` runs, so closing by any other route leaves it False.
    ''' </summary>
    Public isApply As Boolean = False

    ''' <summary>
    ''' Blocks the visibility switching in `cb_CutAs_SelectionChanged` until `Loaded` has run, so a
    ''' selection change raised while the window is still being built leaves the panels as the
    ''' markup set them.
    ''' </summary>
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' Every option is appended as "name= value, " and the final trailing ", " is cut before ")" is
    ''' added. For example, with index 1, x "mpg" and n "3", the text grows to "cut_number(mpg, n=
    ''' 3, " and becomes "cut_number(mpg, n= 3)". With n empty it becomes "cut_number(mpg)". Box
    ''' text is inserted verbatim, unquoted and unchecked, so values must already be valid
    ''' expressions, such as c(0,10,20) for breaks.
    ''' </summary>
    Public Function Rcode() As String
        Try
            Dim RC As String = ""
            ' With an index outside 0 to 3 (for example -1 when nothing is selected), no case
            ' matches, RC stays empty, and the method returns only ")".
            Select Case cb_CutAs.SelectedIndex
                Case 0
                    RC = "cut_interval(" & txt_x.Text & ", "
                    ' Empty boxes are left out entirely so the called function falls back to its
                    ' own defaults; n and length are both passed when both are filled.
                    If txt_n.Text <> "" Then RC &= "n= " & txt_n.Text & ", "
                    If txt_length.Text <> "" Then RC &= "length= " & txt_length.Text & ", "
                Case 1
                    RC = "cut_number(" & txt_x.Text & ", "
                    If txt_n.Text <> "" Then RC &= "n= " & txt_n.Text & ", "
                Case 2
                    RC = "cut_width(" & txt_x.Text & ", "
                    If txt_width.Text <> "" Then RC &= "width= " & txt_width.Text & ", "
                    If txt_center.Text <> "" Then RC &= "center= " & txt_center.Text & ", "
                    If txt_boundary.Text <> "" Then RC &= "boundary= " & txt_boundary.Text & ", "
                    ' Index 0 gives "right"; any other index, including -1 with no selection,
                    ' gives "left", so closed is always written for `cut_width`.
                    If cb_closed.SelectedIndex = 0 Then
                        RC &= "closed= ""right"", "
                    Else
                        RC &= "closed= ""left"", "
                    End If
                Case 3
                    RC = "cut(" & txt_x.Text & ", "
                    If txt_breaks.Text <> "" Then RC &= "breaks= " & txt_breaks.Text & ", "
                    If txt_labels.Text <> "" Then RC &= "labels= " & txt_labels.Text & ", "

                    ' `IsChecked` is a nullable Boolean, so an indeterminate (Nothing) state fails
                    ' the `= True` test and is written as FALSE. Unlike the text options, these
                    ' three flags are always emitted.
                    If lbl_include_lowest.IsChecked = True Then
                        RC &= "include.lowest=TRUE, "
                    Else
                        RC &= "include.lowest=FALSE, "
                    End If
                    If lbl_right.IsChecked = True Then
                        RC &= "right=TRUE, "
                    Else
                        RC &= "right=FALSE, "
                    End If
                    If txt_dig_lab.Text <> "" Then RC &= "dig.lab= " & txt_dig_lab.Text & ", "
                    If lbl_ordered_result.IsChecked = True Then
                        RC &= "ordered_result=TRUE, "
                    Else
                        RC &= "ordered_result=FALSE, "
                    End If
            End Select

            ' Every branch that ran ends with ", " after x, so this trim leaves the last argument
            ' directly before the closing parenthesis.
            If RC.EndsWith(", ") Then
                RC = RC.Substring(0, RC.Length - 2)
            End If
            RC &= ")"
            Return RC
        Catch

        End Try
    End Function

    ''' <summary>
    ''' Fills x from `Col` and only then clears `firstLoad`, so later changes to `cb_CutAs` start
    ''' switching the panels.
    ''' </summary>
    Private Sub win_CutDiscreteData_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txt_x.Text = Col
        firstLoad = False
    End Sub

    ''' <summary>
    ''' Wired from markup rather than by `Handles`. For each of the four choices it shows exactly
    ''' the caption, input and image rows that `Rcode` reads for that branch, and hides every other
    ''' row. Because this only runs once `firstLoad` is False, the layout for the initially selected
    ''' item comes from the markup.
    ''' </summary>
    Private Sub cb_CutAs_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try

            If firstLoad = False Then
                Select Case cb_CutAs.SelectedIndex
                    Case 0
                        ' Index 0 (`cut_interval`) shows n and length.
                        lbl_n.Visibility = Windows.Visibility.Visible
                        lbl_length.Visibility = Windows.Visibility.Visible
                        ' Hidden rather than Collapsed, so the hidden rows keep their space and
                        ' the layout does not shift between choices.
                        lbl_width.Visibility = Windows.Visibility.Hidden
                        lbl_center.Visibility = Windows.Visibility.Hidden
                        lbl_boundary.Visibility = Windows.Visibility.Hidden
                        lbl_closed.Visibility = Windows.Visibility.Hidden
                        lbl_breaks.Visibility = Windows.Visibility.Hidden
                        lbl_labels.Visibility = Windows.Visibility.Hidden
                        lbl_include_lowest.Visibility = Windows.Visibility.Hidden
                        lbl_right.Visibility = Windows.Visibility.Hidden
                        lbl_dig_lab.Visibility = Windows.Visibility.Hidden
                        lbl_ordered_result.Visibility = Windows.Visibility.Hidden

                        txt_n.Visibility = Windows.Visibility.Visible
                        txt_length.Visibility = Windows.Visibility.Visible
                        txt_width.Visibility = Windows.Visibility.Hidden
                        txt_center.Visibility = Windows.Visibility.Hidden
                        txt_boundary.Visibility = Windows.Visibility.Hidden
                        cb_closed.Visibility = Windows.Visibility.Hidden
                        txt_breaks.Visibility = Windows.Visibility.Hidden
                        txt_labels.Visibility = Windows.Visibility.Hidden
                        txt_dig_lab.Visibility = Windows.Visibility.Hidden

                        img_n.Visibility = Windows.Visibility.Visible
                        img_length.Visibility = Windows.Visibility.Visible
                        img_width.Visibility = Windows.Visibility.Hidden
                        img_center.Visibility = Windows.Visibility.Hidden
                        img_boundary.Visibility = Windows.Visibility.Hidden
                        img_closed.Visibility = Windows.Visibility.Hidden
                        img_breaks.Visibility = Windows.Visibility.Hidden
                        img_labels.Visibility = Windows.Visibility.Hidden
                        img_include_lowest.Visibility = Windows.Visibility.Hidden
                        img_right.Visibility = Windows.Visibility.Hidden
                        img_dig_lab.Visibility = Windows.Visibility.Hidden
                        img_ordered_result.Visibility = Windows.Visibility.Hidden
                    ' Index 1 (`cut_number`) shows only n.
                    Case 1
                        lbl_n.Visibility = Windows.Visibility.Visible
                        lbl_length.Visibility = Windows.Visibility.Hidden
                        lbl_width.Visibility = Windows.Visibility.Hidden
                        lbl_center.Visibility = Windows.Visibility.Hidden
                        lbl_boundary.Visibility = Windows.Visibility.Hidden
                        lbl_closed.Visibility = Windows.Visibility.Hidden
                        lbl_breaks.Visibility = Windows.Visibility.Hidden
                        lbl_labels.Visibility = Windows.Visibility.Hidden
                        lbl_include_lowest.Visibility = Windows.Visibility.Hidden
                        lbl_right.Visibility = Windows.Visibility.Hidden
                        lbl_dig_lab.Visibility = Windows.Visibility.Hidden
                        lbl_ordered_result.Visibility = Windows.Visibility.Hidden

                        txt_n.Visibility = Windows.Visibility.Visible
                        txt_length.Visibility = Windows.Visibility.Hidden
                        txt_width.Visibility = Windows.Visibility.Hidden
                        txt_center.Visibility = Windows.Visibility.Hidden
                        txt_boundary.Visibility = Windows.Visibility.Hidden
                        cb_closed.Visibility = Windows.Visibility.Hidden
                        txt_breaks.Visibility = Windows.Visibility.Hidden
                        txt_labels.Visibility = Windows.Visibility.Hidden
                        txt_dig_lab.Visibility = Windows.Visibility.Hidden

                        img_n.Visibility = Windows.Visibility.Visible
                        img_length.Visibility = Windows.Visibility.Hidden
                        img_width.Visibility = Windows.Visibility.Hidden
                        img_center.Visibility = Windows.Visibility.Hidden
                        img_boundary.Visibility = Windows.Visibility.Hidden
                        img_closed.Visibility = Windows.Visibility.Hidden
                        img_breaks.Visibility = Windows.Visibility.Hidden
                        img_labels.Visibility = Windows.Visibility.Hidden
                        img_include_lowest.Visibility = Windows.Visibility.Hidden
                        img_right.Visibility = Windows.Visibility.Hidden
                        img_dig_lab.Visibility = Windows.Visibility.Hidden
                        img_ordered_result.Visibility = Windows.Visibility.Hidden
                    ' Index 2 (`cut_width`) shows width, center, boundary and the closed combo
                    ' box.
                    Case 2
                        lbl_n.Visibility = Windows.Visibility.Hidden
                        lbl_length.Visibility = Windows.Visibility.Hidden
                        lbl_width.Visibility = Windows.Visibility.Visible
                        lbl_center.Visibility = Windows.Visibility.Visible
                        lbl_boundary.Visibility = Windows.Visibility.Visible
                        lbl_closed.Visibility = Windows.Visibility.Visible
                        lbl_breaks.Visibility = Windows.Visibility.Hidden
                        lbl_labels.Visibility = Windows.Visibility.Hidden
                        lbl_include_lowest.Visibility = Windows.Visibility.Hidden
                        lbl_right.Visibility = Windows.Visibility.Hidden
                        lbl_dig_lab.Visibility = Windows.Visibility.Hidden
                        lbl_ordered_result.Visibility = Windows.Visibility.Hidden

                        txt_n.Visibility = Windows.Visibility.Hidden
                        txt_length.Visibility = Windows.Visibility.Hidden
                        txt_width.Visibility = Windows.Visibility.Visible
                        txt_center.Visibility = Windows.Visibility.Visible
                        txt_boundary.Visibility = Windows.Visibility.Visible
                        cb_closed.Visibility = Windows.Visibility.Visible
                        txt_breaks.Visibility = Windows.Visibility.Hidden
                        txt_labels.Visibility = Windows.Visibility.Hidden
                        txt_dig_lab.Visibility = Windows.Visibility.Hidden

                        img_n.Visibility = Windows.Visibility.Hidden
                        img_length.Visibility = Windows.Visibility.Hidden
                        img_width.Visibility = Windows.Visibility.Visible
                        img_center.Visibility = Windows.Visibility.Visible
                        img_boundary.Visibility = Windows.Visibility.Visible
                        img_closed.Visibility = Windows.Visibility.Visible
                        img_breaks.Visibility = Windows.Visibility.Hidden
                        img_labels.Visibility = Windows.Visibility.Hidden
                        img_include_lowest.Visibility = Windows.Visibility.Hidden
                        img_right.Visibility = Windows.Visibility.Hidden
                        img_dig_lab.Visibility = Windows.Visibility.Hidden
                        img_ordered_result.Visibility = Windows.Visibility.Hidden
                    ' Index 3 (`cut`) shows breaks, labels and dig_lab boxes plus the three check
                    ' controls, whose `lbl_` entries here are the inputs themselves.
                    Case 3
                        lbl_n.Visibility = Windows.Visibility.Hidden
                        lbl_length.Visibility = Windows.Visibility.Hidden
                        lbl_width.Visibility = Windows.Visibility.Hidden
                        lbl_center.Visibility = Windows.Visibility.Hidden
                        lbl_boundary.Visibility = Windows.Visibility.Hidden
                        lbl_closed.Visibility = Windows.Visibility.Hidden
                        lbl_breaks.Visibility = Windows.Visibility.Visible
                        lbl_labels.Visibility = Windows.Visibility.Visible
                        lbl_include_lowest.Visibility = Windows.Visibility.Visible
                        lbl_right.Visibility = Windows.Visibility.Visible
                        lbl_dig_lab.Visibility = Windows.Visibility.Visible
                        lbl_ordered_result.Visibility = Windows.Visibility.Visible

                        txt_n.Visibility = Windows.Visibility.Hidden
                        txt_length.Visibility = Windows.Visibility.Hidden
                        txt_width.Visibility = Windows.Visibility.Hidden
                        txt_center.Visibility = Windows.Visibility.Hidden
                        txt_boundary.Visibility = Windows.Visibility.Hidden
                        cb_closed.Visibility = Windows.Visibility.Hidden
                        txt_breaks.Visibility = Windows.Visibility.Visible
                        txt_labels.Visibility = Windows.Visibility.Visible
                        txt_dig_lab.Visibility = Windows.Visibility.Visible

                        img_n.Visibility = Windows.Visibility.Hidden
                        img_length.Visibility = Windows.Visibility.Hidden
                        img_width.Visibility = Windows.Visibility.Hidden
                        img_center.Visibility = Windows.Visibility.Hidden
                        img_boundary.Visibility = Windows.Visibility.Hidden
                        img_closed.Visibility = Windows.Visibility.Hidden
                        img_breaks.Visibility = Windows.Visibility.Visible
                        img_labels.Visibility = Windows.Visibility.Visible
                        img_include_lowest.Visibility = Windows.Visibility.Visible
                        img_right.Visibility = Windows.Visibility.Visible
                        img_dig_lab.Visibility = Windows.Visibility.Visible
                        img_ordered_result.Visibility = Windows.Visibility.Visible
                End Select
            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Closes without setting `isApply`, so the caller sees False and should ignore `Rcode`.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the flag before closing so it is already True when the caller resumes after the window
    ''' shuts.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        isApply = True
        Me.Close()
    End Sub
End Class
