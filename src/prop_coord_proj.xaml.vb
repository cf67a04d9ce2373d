''' <summary>
''' Edits a DataClass.coord_proj object through a property panel. On the first Loaded pass, the
''' object's fields fill the text boxes and check boxes. After that, each edit is written straight
''' back to the object. Context-menu handlers put preset or dialog-chosen values into the boxes, and
''' those values reach the object through the TextChanged handlers. Pressing Enter in a bound box
''' reruns the plot through the main window.
''' </summary>
Public Class prop_coord_proj
    Public CurrentObject As DataClass.coord_proj
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the controls are filled from the object only
    ''' once even if WPF raises Loaded again.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_coord_proj_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_xlim.Text = CurrentObject.xlim
            txt_ylim.Text = CurrentObject.ylim
            txt_proj.Text = CurrentObject.proj
            ' Setting IsChecked here raises the Checked/Unchecked handlers, which skip writing
            ' while firstLoad is still True.
            If CurrentObject.inverse Then
                cb_inverse.IsChecked = True
            Else
                cb_inverse.IsChecked = False
            End If
            If CurrentObject.degrees Then
                cb_degrees.IsChecked = True
            Else
                cb_degrees.IsChecked = False
            End If

            txt_ellps_default.Text = CurrentObject.ellps_default
            firstLoad = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Calls the plot-run click handler directly with Nothing for sender and args, as if
            ' its button had been pressed.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_xlim.Text = "1,100"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_ylim.Text = "1,100"
    End Sub

    Private Sub cb_inverse_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.inverse = True
        End If
    End Sub

    Private Sub cb_inverse_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.inverse = False
        End If
    End Sub

    Private Sub cb_degrees_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.degrees = True
        End If
    End Sub

    Private Sub cb_degrees_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.degrees = False
        End If
    End Sub

    Private Sub txt_proj_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Has no firstLoad guard, so the assignment in Loaded writes the value it just read back
        ' into proj.
        CurrentObject.proj = txt_proj.Text
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim w As New win_projections
        w.ShowDialog()
        If w.isApply Then
            ' Changes the text only if the dialog was applied. The definition is wrapped in double
            ' quotes (Chr(34)), and txt_proj_TextChanged then stores the quoted string in proj.
            txt_proj.Text = Chr(34) & w.ProjDef & Chr(34)
        End If

    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' The value is the clicked menu item's Tag, read late-bound and quoted; a Tag of abc gives
        ' the text "abc".
        txt_ellps_default.Text = Chr(34) & sender.Tag & Chr(34)
    End Sub

    Private Sub txt_ellps_default_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ellps_default = txt_ellps_default.Text
    End Sub

    Private Sub txt_xlim_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.xlim = txt_xlim.Text
    End Sub

    Private Sub txt_ylim_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ylim = txt_ylim.Text
    End Sub
End Class
