' Generic theme panel: on first load it fills base family and size from CurrentObject, writes size
' edits back, and runs the plot on Return. CurrentObject is typed Object, so its members resolve
' only at run time.
Imports System.Windows

Imports System.Windows.Controls

Public Class theme_
    Public Property CurrentObject As Object
    Dim firstLoad As Boolean = True
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        ' Skipped until Loaded sets firstLoad to False, so filling the box writes nothing back.
        If firstLoad = False Then
            CurrentObject.base_size = txt_base_size.Text
        End If
    End Sub

    Private Sub theme__Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family

            txt_base_size.Text = CurrentObject.base_size
            firstLoad = False
        End If
    End Sub
End Class
