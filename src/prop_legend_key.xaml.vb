''' <summary>
''' Provides one text editor for three CustomTheme fields picked by type: legend.key.size,
''' legend.key.height or legend.key.width go to the matching legend_key_ property. Load fills the
''' box, edits write back to the same field, Enter reruns the plot and a menu inserts a
''' one-centimetre unit.
''' </summary>
Class prop_legend_key

    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)

        If e.Key = Key.Enter Then
            Dim main As MainWindow = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub

    Public Sub Load()
        ' With an unknown type, Load fills nothing.
        If type = "legend.key.size" Then
            txt_angle.Text = CurrentObject.legend_key_size
        ElseIf type = "legend.key.height" Then
            txt_angle.Text = CurrentObject.legend_key_height
        ElseIf type = "legend.key.width" Then
            txt_angle.Text = CurrentObject.legend_key_width
        End If
    End Sub

    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The same type check as Load, so with an unknown type edits are not stored.
        If type = "legend.key.size" Then
            CurrentObject.legend_key_size = txt_angle.Text
        ElseIf type = "legend.key.height" Then
            CurrentObject.legend_key_height = txt_angle.Text
        ElseIf type = "legend.key.width" Then
            CurrentObject.legend_key_width = txt_angle.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Replacing the text raises the text-change handler, which stores it like any typed edit.
        txt_angle.Text = "unit(1, units=""cm"")"
    End Sub
End Class
