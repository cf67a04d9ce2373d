' Property panel for a from_console step. On first load it copies dataset into the text box, after
' which every text change is written back to dataset, and Enter re-runs the plot through the main
' window.
Imports System.Windows.Input

Partial Public Class prop_from_console

    Public CurrentObject As DataProcClass.from_console
    Dim firstLoad As Boolean = True

    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The clicked item's Tag becomes the text, which TextChanged then stores in dataset.
        txt_data.Text = sender.Tag
    End Sub


    Private Sub prop_from_console_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_data.Text = CurrentObject.dataset
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim parentWindow As MainWindow = CType(My.Application.MainWindow, MainWindow)
            parentWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_data_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.dataset = txt_data.Text
        End If
    End Sub
End Class
