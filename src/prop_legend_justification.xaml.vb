''' <summary>
''' Edits legend_justification as raw text. Load copies it in, edits write it back, Enter reruns the
''' plot, and a menu offers presets.
''' </summary>
Class prop_legend_justification

    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)

        If e.Key = Key.Enter Then
            Dim main As MainWindow = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub

    Public Sub Load()
        txt_angle.Text = CurrentObject.legend_justification
    End Sub

    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.legend_justification = txt_angle.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' A tagged item gives its tag in double quotes, e.g. tag x yields "x"; an untagged one
        ' gives the c(1,1) vector.
        If sender.Tag <> "" Then
            txt_angle.Text = """" & sender.Tag & """"
        Else
            txt_angle.Text = "c(1,1)"
        End If
    End Sub
End Class
