' Edits the theme's legend position as free text: Load copies it into the box, each change writes
' it back, and Enter reruns the plot through the main window.
Imports System.Windows.Controls.Primitives

Public Class prop_legend_position

    Public CurrentObject As DataClass.CustomTheme

    Public type As String = ""

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mymain As Norvetix.MainWindow = My.Application.MainWindow
            mymain.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Public Sub Load()
        txt_angle.Text = CurrentObject.legend_position
    End Sub

    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.legend_position = txt_angle.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' A tagged menu item yields its tag wrapped in double quotes, so a tag of right gives
        ' "right". An empty or missing tag gives the c(1,1) vector.
        If sender.Tag <> "" Then
            txt_angle.Text = """" & sender.Tag & """"
        Else
            txt_angle.Text = "c(1,1)"
        End If

    End Sub
End Class
