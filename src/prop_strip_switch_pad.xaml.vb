' Edits one of two padding text values on a CustomTheme, picked by the type string. Set type and
' CurrentObject before calling Load, which fills the text box; later edits write back to the same
' field.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_strip_switch_pad
    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter runs the plot again through the main window, passing no sender or event arguments.
        If e.Key = Key.Enter Then CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)

    End Sub

    Sub Load()
        If type = "strip.switch.pad.grid" Then
            txt_angle.Text = CurrentObject.strip_switch_pad_grid
        ElseIf type = "strip.switch.pad.wrap" Then
            txt_angle.Text = CurrentObject.strip_switch_pad_wrap
        End If
    End Sub


    ''' <summary>
    ''' Any other type value leaves the theme unchanged.
    ''' </summary>
    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        If type = "strip.switch.pad.grid" Then
            CurrentObject.strip_switch_pad_grid = txt_angle.Text
        ElseIf type = "strip.switch.pad.wrap" Then
            CurrentObject.strip_switch_pad_wrap = txt_angle.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Resets the text to a zero-centimetre unit expression.
        txt_angle.Text = "unit(0, ""cm"")"
    End Sub

End Class
