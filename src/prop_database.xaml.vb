' Shows and edits the connection string and SQL command of a database step, writing each text box
' change straight back to CurrentObject once the panel has loaded.
Imports Xceed.Wpf.AvalonDock.Layout
Imports System.Windows.Interop
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_database
    Public CurrentObject As DataProcClass.Database
    Private firstLoad As Boolean = True
    Private Sub prop_database_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The text boxes are filled while firstLoad is still True, so the TextChanged events this
        ' raises do not write the same values back.
        If firstLoad Then
            txt_sqlCommand.Text = CurrentObject.SQLcommand
            txt_connectionString.Text = CurrentObject.connectionString
            firstLoad = False

        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_connectionString_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.connectionString = txt_connectionString.Text
        End If
    End Sub

    Private Sub txt_sqlCommand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.SQLcommand = txt_sqlCommand.Text
        End If
    End Sub

    ''' <summary>
    ''' Opens the SQL editor modally on the current command; applied text goes into the text box,
    ''' whose TextChanged handler then stores it on CurrentObject.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_Preproces_SQL
        win.myEditor.Text = CurrentObject.SQLcommand
        win.ShowDialog()
        If win.isApply Then
            txt_sqlCommand.Text = win.myEditor.Text
        End If
    End Sub
End Class
