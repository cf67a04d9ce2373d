''' <summary>
''' Edits a DataClass.coord_trans object. The first Loaded pass copies limx, limy, x and y into four
''' text boxes, and afterwards each TextChanged handler writes its box back to the matching field.
''' Every TextChanged handler checks firstLoad, so the initial fill writes nothing back.
''' Context-menu items set preset limits or insert a menu item's Tag, quoted or raw, and Enter
''' reruns the plot.
''' </summary>
Public Class prop_coord_trans
    Public CurrentObject As DataClass.coord_trans
    Private firstLoad As Boolean = True

    Private Sub prop_coord_trans_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_xlim.Text = CurrentObject.limx
            txt_ylim.Text = CurrentObject.limy

            txt_x.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' Cleared only after all four boxes are filled, so the TextChanged events raised by
            ' those assignments skip writing.
            firstLoad = False
        End If
    End Sub


    Private Sub txt_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_x.Text
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    Private Sub txt_xlim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.limx = txt_xlim.Text
        End If
    End Sub

    Private Sub txt_ylim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.limy = txt_ylim.Text
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Calls the plot-run click handler directly with Nothing arguments, as if its button
            ' had been pressed.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Replaces any existing limit text with the preset 1,100, which reaches limx through
        ' txt_xlim_TextChanged.
        txt_xlim.Text = "1,100"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_ylim.Text = "1,100"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Wraps the Tag in double quotes, so a Tag of abc gives "abc". MenuItem_Click_3 inserts
        ' the Tag unquoted, and _4/_5 do the same for txt_y.
        txt_x.Text = Chr(34) & sender.Tag & Chr(34)
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_x.Text = sender.Tag
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_y.Text = Chr(34) & sender.Tag & Chr(34)
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_y.Text = sender.Tag
    End Sub
End Class
