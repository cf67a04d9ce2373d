' A text box that writes its text into the label member of the late-bound Obj on each change. Menu
' items set NULL or insert code built in a plot-math dialog, and Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class c_txt_label
    Public Obj As Object
    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNothing(Obj) = False Then
            Obj.label = txt_T.Text
        End If
    End Sub
    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim w As New win_PlotMath
        w.ShowDialog()
        ' The text is replaced only when the dialog was applied and its editor holds text, so an
        ' empty editor keeps the current label.
        If w.IsApply = True And w.myeditor.Text <> "" Then
            txt_T.Text = w.ReturnCode
        End If
    End Sub
End Class
