' Shows the attached object's dataset in a text box, filling it once on first load and writing
' every later edit straight back.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_create
    Public CurrentObject As Object
    Private firstLoad As Boolean = True 'flag to initialise only once

    Private Sub prop_create_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_data.Text = CurrentObject.dataset
            firstLoad = False
        End If
    End Sub

    Private Sub txt_data_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The flag is cleared only after the initial fill, so that fill's change event is skipped.
        If firstLoad = False Then
            CurrentObject.dataset = txt_data.Text
        End If
    End Sub
End Class
