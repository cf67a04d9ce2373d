' Edits a custom theme's axis tick length through one text box, and only when type equals
' "axis.ticks.length". Callers set CurrentObject and type before calling Load, which copies the
' stored value into the box. Later edits are written straight back to CurrentObject, and pressing
' Enter reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_axis_ticks_length
    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim main As MainWindow = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Public Sub Load()
        If type = "axis.ticks.length" Then
            txt_angle.Text = CurrentObject.axis_ticks_length
        End If
    End Sub
    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        If type = "axis.ticks.length" Then
            CurrentObject.axis_ticks_length = txt_angle.Text
        End If
    End Sub
End Class
