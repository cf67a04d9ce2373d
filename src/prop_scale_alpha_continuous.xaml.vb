' Edits a continuous alpha scale. The embedded scale_prop control receives the same object and
' loads its own settings, while this control's two boxes carry range and na_value and write edits
' straight back to that shared object.
Imports System.Windows.Controls

Public Class prop_scale_alpha_continuous

    ''' <summary>
    ''' Untyped, so it is Object, and range and na_value are resolved late-bound at run time.
    ''' </summary>
    Public CurrentObject

    Dim firstLoad As Boolean = True

    Private Sub prop_scale_alpha_continuous_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            txt_range.Text = CurrentObject.range
            txt_na_value.Text = CurrentObject.na_value
            ' Set last, so filling the two boxes above does not write back through their
            ' TextChanged handlers.
            firstLoad = False
        End If

    End Sub


    Private Sub txt_T_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(Application.Current.MainWindow, Norvetix.MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub txt_range_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.range = txt_range.Text
        End If
    End Sub


    Private Sub txt_na_value_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.na_value = txt_na_value.Text
        End If
    End Sub
End Class
