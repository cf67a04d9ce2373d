' Edits one theme setting of CurrentObject through txt_angle, with type choosing aspect_ratio or
' axis_ticks_length. Set CurrentObject and type before calling Load, which fills the box; each
' edit writes the value back, and Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_aspect_ratio
    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""

    
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Public Sub Load()
        If type = "aspect.ratio" Then
            txt_angle.Text = CurrentObject.aspect_ratio
        ElseIf type = "axis.ticks.length" Then
            txt_angle.Text = CurrentObject.axis_ticks_length
        End If
    End Sub

    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' For any other type string, Load leaves the box unchanged and edits are not stored.
        If type = "aspect.ratio" Then
            CurrentObject.aspect_ratio = txt_angle.Text
        ElseIf type = "axis.ticks.length" Then
            CurrentObject.axis_ticks_length = txt_angle.Text
        End If
    End Sub

End Class
