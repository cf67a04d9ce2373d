' Runs once, on the first Loaded event. It passes CurrentObject to the shared scale control and
' has that control build its GUI. It then gives the values and na.value text controls the object's
' current text, a mode string and the object itself.
Imports System.Windows.Controls
Imports System.Windows

Public Class prop_scale_colour_manual
    Public CurrentObject
    Private firstLoad As Boolean = True

    Private Sub prop_scale_colour_manual_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Without this flag, a later Loaded event would redo all of this setup.
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            txt_values.txt_T.Text = CurrentObject.values
            txt_values.Mode = "values"
            txt_values.Obj = CurrentObject
            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject
            firstLoad = False
        End If
    End Sub
End Class
