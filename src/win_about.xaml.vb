Imports System
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports System.IO.IsolatedStorage
Imports System.Windows.Controls

Public Class win_about

    ''' <summary>
    ''' Clicking the label hands the fixed web address straight to Process.Start, and nothing here
    ''' catches a failure to launch it.
    ''' </summary>
    Private Sub Label_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Process.Start("http://www.charts.example")
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        ' Closes the window without setting any result.
        Me.Close()
    End Sub

    Private Sub win_about_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The edition label stays "Standard" from the XAML unless run.isRegistered is true.
        If run.isRegistered Then
            ' This handler only ever switches the label to "Professional" and never sets it back.
            lbl_edition.Content = "Professional"
        End If
    End Sub
End Class
