Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Editor for a regular expression. The caller fills myEditor.Text without quotes, opens the
''' window with ShowDialog and, when isApply is True, reads myEditor.Text back.
''' </summary>
Public Class win_Regex
    ''' <summary>
    ''' Stays False when the window is closed with Cancel or the title bar.
    ''' </summary>
    Public isApply As Boolean = False

    Private Sub win_Regex_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The callers pass the pattern as stored, with R's doubled backslashes, and double them
        ' again with RecodeRegEx on apply; the editor shows them single.
        myEditor.Text = myEditor.Text.Replace("\\", "\")
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        isApply = True
        Me.Close()
    End Sub
End Class
