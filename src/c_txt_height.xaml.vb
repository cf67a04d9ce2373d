' A text box that writes its text into the height member of the late-bound Obj on each change.
' Menu items set NA or wrap the text in factor(), and Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class c_txt_height
    Public Obj As Object
    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' While Obj is Nothing, edits stay in the text box only.
        If IsNothing(Obj) = False Then
            ' A stat_geom spells the member heigth; a geom_aes spells it height.
            If TypeOf Obj Is DataClass.stat_geom Then Obj.heigth = txt_T.Text Else Obj.height = txt_T.Text
        End If
    End Sub
    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The current text is wrapped, so 2 becomes factor(2), and repeated clicks nest further.
        txt_T.Text = "factor(" + txt_T.Text + ")"
    End Sub
End Class
