' On first load, this panel passes the linetype scale to the shared scale editor and binds the
' missing-value editor to na_value. The firstLoad flag stops this from repeating on later Loaded
' events.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_scale_linetype_discrete
    Public CurrentObject As DataClass.scale_linetype_discrete
    Dim firstLoad As Boolean = True
    Private Sub prop_scale_linetype_discrete_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_na_value.Obj = CurrentObject
            txt_na_value.mode = "na.value"
            txt_na_value.txt_T.Text = CurrentObject.na_value

            firstLoad = False
        End If

    End Sub
End Class
