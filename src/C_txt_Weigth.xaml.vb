' A WPF text box that copies its text into the weight member of whatever object is set in Obj on
' every edit. Releasing Enter reruns the plot through the main window's plot definition, and two
' menu items replace the text with NA or wrap it in factor().
Imports System.Windows.Controls
Imports System.Windows.Shell

Public Class c_txt_Weigth

    ''' <summary>
    ''' Late bound, so it can hold either data class; edits are ignored while it is Nothing.
    ''' </summary>
    Public Obj As Object
    Private Sub txt_T_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not IsNothing(Obj) Then
            ' A stat_geom spells the member weigth; a geom_aes spells it weight.
            If TypeOf Obj Is DataClass.stat_geom Then Obj.weigth = txt_T.Text Else Obj.weight = txt_T.Text
        End If
    End Sub
    Private Sub txt_T_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Setting Text raises TextChanged, so "x" becomes "factor(x)" in Obj as well.
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub
End Class
