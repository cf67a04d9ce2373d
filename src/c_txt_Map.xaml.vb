' Lets the user type or pick a map data expression and passes it on to a bound object. Each text
' change copies the box into Obj.Map. Each preset menu item only overwrites the box, and that
' change in turn raises the text change handler. Pressing Enter asks the main window's plot
' definition to run the plot. Until Obj is assigned, edits stay in the box only.
Imports System.Windows

Public Class c_txt_Map
    ''' <summary>
    ''' Untyped, so Obj.Map is resolved at run time; the assigned object must expose a writable Map
    ''' member.
    ''' </summary>
    Public Obj 

    Private Sub txt_T_TextChanged( ByVal sender as object,  ByVal e as Windows.Controls.TextChangedEventArgs) 
        if Not isNothing(Obj) then
            ' The whole text is copied on every change, so Map follows each keystroke while Obj is
            ' set.
            Obj.Map = txt_T.Text
        End if
    End Sub

    Private Sub txt_T_KeyUp( ByVal sender as object,  ByVal e as Windows.Input.KeyEventArgs)
        if e.Key = Windows.Input.Key.Enter then
            ' Reuses the Run button's handler by calling it directly with Nothing for both
            ' arguments; the application's main window must be a MainWindow for the cast to
            ' succeed.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(nothing,nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Presets never touch Obj themselves; the write happens in the TextChanged handler.
        txt_T.Text =  "map_data(""world"")" 
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""world"", regions=c(""germany""))" 
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Doubled quotes in the literal become single quotes in the box, which shows
        ' map_data("world", regions=c("germany","czech","slovakia")).
        txt_T.Text = "map_data(""world"", regions=c(""germany"",""czech"",""slovakia""))"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""usa"")" 
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""state"")" 
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""state"", regions = c(""New York""))"
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""state"", regions = c(""New Jersey"",""New York""))"
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""county"")"  
    End Sub

    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""county"", regions = c(""New York""))"
    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""county"", regions = c(""New Jersey"",""New York""))"
    End Sub

    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""italy"")" 
    End Sub

    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""france"")" 
    End Sub

    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "map_data(""world2"")" 
    End Sub

End Class
