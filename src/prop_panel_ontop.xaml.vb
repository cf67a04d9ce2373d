' Binds the theme's panel_ontop string to a check box, storing the text TRUE or FALSE as the box
' is ticked or cleared.
Imports System.Windows.Controls.Primitives

Public Class prop_panel_ontop

    Public CurrentObject As DataClass.CustomTheme

    Public type As String = ""


    Public Sub Load()
        ' Any other stored value leaves the check box in its current state.
        If CurrentObject.panel_ontop = "TRUE" Then
            lbl_family.IsChecked = True
        ElseIf CurrentObject.panel_ontop = "FALSE" Then
            lbl_family.IsChecked = False
        End If
    End Sub

    Private Sub lbl_family_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.panel_ontop = "TRUE"
    End Sub

    Private Sub lbl_family_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.panel_ontop = "FALSE"
    End Sub
End Class
