''' <summary>
''' Edits the code text of a gg_custom object: loading fills the editor from it, the text-change
''' handler writes each edit back, and pressing Enter reruns the plot.
''' </summary>
Class prop_gg_custom
    Private firstLoad As Boolean = True

    Public CurrentObject As DataClass.gg_custom

    Private Sub prop_gg_custom_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        myEditor2.Text = CurrentObject.code
    End Sub

    Private Sub myEditor2_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        CurrentObject.code = myEditor2.Text
    End Sub

    Private Sub myEditor2_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim main As MainWindow = My.Application.MainWindow
            ' Calls the plot definition's run handler directly, with no sender or event arguments.
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Replaces whatever the editor holds with a single preset layer.
        myEditor2.Text = "geom_point()"
    End Sub
End Class
