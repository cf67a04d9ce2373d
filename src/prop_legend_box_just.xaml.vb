''' <summary>
''' Maps a CustomTheme's legend_box_just string to combo box positions and back. Load selects index
''' 0 to 3 for top, bottom, left or right, and each selection change writes the matching string.
''' CurrentObject must be set before Load runs.
''' </summary>
Class prop_legend_box_just

    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""
    Public Sub Load()
        ' Any other stored value leaves the current selection untouched.
        If CurrentObject.legend_box_just = "top" Then
            cb.SelectedIndex = 0
        ElseIf CurrentObject.legend_box_just = "bottom" Then
            cb.SelectedIndex = 1
        ElseIf CurrentObject.legend_box_just = "left" Then
            cb.SelectedIndex = 2
        ElseIf CurrentObject.legend_box_just = "right" Then
            cb.SelectedIndex = 3
        End If
    End Sub

    Private Sub ComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        ' The index order must stay the same as in Load; with no selection (index -1), nothing is
        ' written.
        If cb.SelectedIndex = 0 Then
            CurrentObject.legend_box_just = "top"
        ElseIf cb.SelectedIndex = 1 Then
            CurrentObject.legend_box_just = "bottom"
        ElseIf cb.SelectedIndex = 2 Then
            CurrentObject.legend_box_just = "left"
        ElseIf cb.SelectedIndex = 3 Then
            CurrentObject.legend_box_just = "right"
        End If
    End Sub
End Class
