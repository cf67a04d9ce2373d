' Edits a manual linetype scale. On first load it binds the shared scale editor and the na_value
' editor and fills txt_values from the object's values. After that, edits to txt_values are
' written back, two menu items insert sample vectors, and Enter runs the plot again.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_scale_linetype_manual
    Public CurrentObject As DataClass.scale_linetype_manual
    Dim firstLoad As Boolean = True
    Private Sub prop_scale_linetype_manual_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_na_value.Obj = CurrentObject
            txt_na_value.mode = "na.value"
            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_values.Text = CurrentObject.values

            firstLoad = False
        End If

    End Sub

    Private Sub txt_T_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' This acts as if the main window's run button were clicked, passing no sender or
            ' event data.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting Text raises TextChanged, which copies this sample into values.
        txt_values.Text = "c(""solid"", ""dashed"", ""dotted"")"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_values.Text = "c(rep(""solid"", 2), rep(""dashed"", 2))"
    End Sub

    Private Sub txt_values_TextChanged(sender As Object, e As Controls.TextChangedEventArgs)
        ' Filling txt_values during setup also raises TextChanged while firstLoad is still True,
        ' so that echo is not written back. Only later edits reach values.
        If firstLoad = False Then
            CurrentObject.values = txt_values.Text
        End If
    End Sub
End Class
