' Binds the theme's complete flag to a check box. Load pushes the flag into the box, and the
' Checked and Unchecked handlers write each toggle back to CurrentObject.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_complete
    Public CurrentObject As DataClass.CustomTheme
    Public type As String = ""
    Public Sub Load()
        ' A value that equals neither True nor False leaves the box as it was.
        If CurrentObject.complete = True Then
            lbl_family.IsChecked = True
        ElseIf CurrentObject.complete = False Then
            lbl_family.IsChecked = False
        End If
    End Sub
    Private Sub lbl_family_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.complete = True
    End Sub
    Private Sub lbl_family_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.complete = False
    End Sub
End Class
