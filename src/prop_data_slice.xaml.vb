Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Settings panel bound to one slice step; the row positions are written straight into
''' CurrentObject.slice.
''' </summary>
Public Class prop_data_slice
    Public CurrentObject As DataProcClass.data_slice
    Private firstLoad As Boolean = True
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_slice_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' Runs while firstLoad is still True, so the TextChanged this raises does not write
            ' the value back.
            txt_slice.Text = CurrentObject.slice
            firstLoad = False
        End If
    End Sub

    Private Sub txt_slice_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.slice = txt_slice.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The Tag is R text; it reaches CurrentObject.slice through txt_slice_TextChanged.
        txt_slice.Text = sender.Tag
    End Sub
End Class
