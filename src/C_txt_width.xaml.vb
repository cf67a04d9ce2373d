' The same text box pattern writes the width member of Obj on each edit, reruns the plot on Enter,
' and offers NA and factor() menu shortcuts.
Imports System.Windows.Controls
Imports System.Windows.Shell

Public Class c_txt_width
    Public Obj As Object
    Private Sub txt_T_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not IsNothing(Obj) Then
            ' Late-bound assignment: Obj must expose a width member, or this fails at run time.
            Obj.width = txt_T.Text
        End If
    End Sub
    Private Sub txt_T_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Enter Then
            ' The application's main window must be a MainWindow, or the cast throws.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Wrapping goes through TextChanged, so Obj.width receives "factor(x)" too.
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub
End Class
