' Edits the seven string properties of a DataClass.expand_limits object through text boxes. On the
' first Loaded event each box is filled from CurrentObject, and from then on each TextChanged
' handler copies its box's text back into the matching property. Right-clicking a box records it
' in curTextBox, so the context-menu handlers know which box to fill with a preset expression.
' Pressing Enter asks the main window's plot definition to run the plot. CurrentObject must be
' assigned before the control loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_expand_limits
    Public CurrentObject As DataClass.expand_limits
    ''' <summary>
    ''' Stays True until the first Loaded pass has filled the boxes. The TextChanged handlers check
    ''' it so that filling the boxes does not write the same values back into CurrentObject.
    ''' </summary>
    Private firstLoad As Boolean = True
    Dim curTextBox As TextBox
    Private Sub prop_expand_limits_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If firstLoad = True Then
            txt_x.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            txt_alpha.Text = CurrentObject.alpha
            txt_colour.Text = CurrentObject.colour
            txt_fill.Text = CurrentObject.fill
            txt_size.Text = CurrentObject.size
            txt_stroke.Text = CurrentObject.stroke
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Only the Enter key has an effect. It calls the plot definition's run-button handler with
    ''' Nothing for sender and event arguments, as if that button had been clicked.
    ''' </summary>
    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Each preset handler replaces the whole text of curTextBox, the box last right-clicked. That
    ''' box's TextChanged handler then stores the text in CurrentObject. This preset is a pair of
    ''' dates parsed from day/month/year text.
    ''' </summary>
    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "as.Date(c('31/1/2011', '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "as.Date(c('31/1/2011', NA), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "as.Date(c(NA, '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_18(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "c(0,100)"
    End Sub

    Private Sub MenuItem_Click_19(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "c(0,NA)"
    End Sub

    Private Sub MenuItem_Click_20(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "c(NA,100)"
    End Sub

    Private Sub MenuItem_Click_21(sender As Object, e As RoutedEventArgs)
        curTextBox.Text = "c(""A"",""C"")"
    End Sub

    ''' <summary>
    ''' Each edit is written straight through to CurrentObject as raw text, so the stored value is
    ''' whatever string is in the box.
    ''' </summary>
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

    Private Sub txt_alpha_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.alpha = txt_alpha.Text
        End If
    End Sub

    Private Sub txt_colour_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.colour = txt_colour.Text
        End If
    End Sub

    Private Sub txt_fill_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.fill = txt_fill.Text
        End If
    End Sub

    Private Sub txt_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.size = txt_size.Text
        End If
    End Sub

    Private Sub txt_stroke_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.stroke = txt_stroke.Text
        End If
    End Sub

    ''' <summary>
    ''' The box is recorded when the right button is released, so a later preset menu choice knows
    ''' which box to fill. The handlers for the other boxes do the same.
    ''' </summary>
    Private Sub txt_x_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_x.MouseRightButtonUp
        curTextBox = sender
    End Sub

    Private Sub txt_y_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_y.MouseRightButtonUp
        curTextBox = sender
    End Sub

    Private Sub txt_alpha_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_alpha.MouseRightButtonUp
        curTextBox = sender
    End Sub

    Private Sub txt_colour_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_colour.MouseRightButtonUp
        curTextBox = sender
    End Sub

    Private Sub txt_fill_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_fill.MouseRightButtonUp
        curTextBox = sender
    End Sub

    Private Sub txt_size_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_size.MouseRightButtonUp
        curTextBox = sender
    End Sub

    Private Sub txt_stroke_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txt_stroke.MouseRightButtonUp
        curTextBox = sender
    End Sub
End Class
