''' <summary>
''' Serves as one combo editor for two CustomTheme settings, chosen by type: "legend.box" targets
''' legend_box and "legend.direction" targets legend_direction. Load turns the stored word into
''' index 0 (horizontal) or 1 (vertical), and selection changes write the word back. type and
''' CurrentObject must be set before Load.
''' </summary>
Class prop_legend_direction

    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""
    Public Sub Load()
        ' With an unrecognised type, the combo is left as it is.
        If type = "legend.box" Then
            If CurrentObject.legend_box = "horizontal" Then
                cb.SelectedIndex = 0
            ElseIf CurrentObject.legend_box = "vertical" Then
                cb.SelectedIndex = 1
            End If
        ElseIf type = "legend.direction" Then
            If CurrentObject.legend_direction = "horizontal" Then
                cb.SelectedIndex = 0
            ElseIf CurrentObject.legend_direction = "vertical" Then
                cb.SelectedIndex = 1
            End If
        End If
       
    End Sub

    Private Sub ComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        ' The same type check as Load, so with another type a selection changes nothing.
        If type = "legend.box" Then
            If cb.SelectedIndex = 0 Then
                CurrentObject.legend_box = "horizontal"
            ElseIf cb.SelectedIndex = 1 Then
                CurrentObject.legend_box = "vertical"
            End If
        ElseIf type = "legend.direction" Then
            If cb.SelectedIndex = 0 Then
                CurrentObject.legend_direction = "horizontal"
            ElseIf cb.SelectedIndex = 1 Then
                CurrentObject.legend_direction = "vertical"
            End If
        End If

    End Sub
End Class
