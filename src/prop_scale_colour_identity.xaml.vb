' Hands CurrentObject to scale_prop and maps its guide string to a three-item list, none,
' colourbar and legend at indexes 0 to 2, writing the chosen value back after the first load.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_scale_colour_identity

    Public CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_identity_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            ' A guide value outside these three leaves the list's selection untouched.
            If CurrentObject.guide = "none" Then
                cb_guide.SelectedIndex = 0
            ElseIf CurrentObject.guide = "colourbar" Then
                cb_guide.SelectedIndex = 1
            ElseIf CurrentObject.guide = "legend" Then
                cb_guide.SelectedIndex = 2
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub cb_guide_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            ' An index of -1, as when nothing is selected, matches no branch and leaves guide
            ' unchanged.
            If cb_guide.SelectedIndex = 0 Then
                CurrentObject.guide = "none"
            ElseIf cb_guide.SelectedIndex = 1 Then
                CurrentObject.guide = "colourbar"
            ElseIf cb_guide.SelectedIndex = 2 Then
                CurrentObject.guide = "legend"
            End If
        End If
    End Sub

End Class
