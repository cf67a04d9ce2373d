' Maps the theme's strip_placement onto a two-item selector, where index 0 means inside and any
' other index means outside.
Imports System.Windows.Controls.Primitives

Public Class prop_strip_placement

    Public CurrentObject As DataClass.CustomTheme

    Public type As String = ""


    Public Sub Load()
        ' Any value other than inside, including an empty one, selects index 1. If that changes
        ' the index, SelectionChanged then stores outside.
        If CurrentObject.strip_placement = "inside" Then
            txt_angle.SelectedIndex = 0
        Else
            txt_angle.SelectedIndex = 1
        End If
    End Sub

    Private Sub txt_angle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If txt_angle.SelectedIndex = 0 Then
            CurrentObject.strip_placement = "inside"
        Else
            CurrentObject.strip_placement = "outside"
        End If
    End Sub
End Class
