' Lets the user edit the log-tick annotation object held in CurrentObject. Loaded copies the
' object's values into the controls once, and after that each text box or check box change writes
' straight back to the object. Pressing Enter in a data box reruns the plot.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_annotation_logticks


    Public Property CurrentObject As DataClass.annotation_logticks

    ''' <summary>
    ''' Stays True until Loaded has filled every control, so SetPosition ignores the check box
    ''' events that this filling raises.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_annotation_logticks_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_base.Text = CurrentObject.base
            ' Each letter found in sides ticks one box, wherever it sits in the string and with or
            ' without the surrounding quotes, so a stored "lb" ticks left and bottom.
            If CurrentObject.sides.Contains("b") Then chb_position_bottom.IsChecked = True
            If CurrentObject.sides.Contains("l") Then chb_position_left.IsChecked = True
            If CurrentObject.sides.Contains("r") Then chb_position_rigth.IsChecked = True
            If CurrentObject.sides.Contains("t") Then chb_position_top.IsChecked = True

            If CurrentObject.scaled Then
                chb_scaled.IsChecked = True
            Else
                chb_scaled.IsChecked = False
            End If

            txt_short.Text = CurrentObject._short
            txt_mid.Text = CurrentObject.mid
            txt_long.Text = CurrentObject._long
            txt_colour.txt_T.Text = CurrentObject.colour
            txt_colour.Obj = CurrentObject
            txt_size.txt_T.Text = CurrentObject.size
            txt_size.Obj = CurrentObject
            txt_linetype.txt_T.Text = CurrentObject.linetype
            txt_linetype.Obj = CurrentObject
            txt_alpha.txt_T.Text = CurrentObject.alpha
            txt_alpha.Obj = CurrentObject
            ' Cleared only after every box is set. Otherwise the Checked events raised above would
            ' rebuild sides from a partly filled set of boxes.
            firstLoad = False
        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Enter reruns the plot through the main window's plot definition, so the edit shows
            ' at once.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_base_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.base = txt_base.Text
    End Sub

    Private Sub chb_position_top_Checked(sender As Object, e As RoutedEventArgs)
        SetPosition()
    End Sub

    Private Sub chb_position_top_Unchecked(sender As Object, e As RoutedEventArgs)
        SetPosition()
    End Sub

    ''' <summary>
    ''' Rebuilds sides from all four boxes in the fixed order top, right, bottom, left and wraps the
    ''' result in double quotes. With top and left ticked the result is "tl" including the quotes,
    ''' and with none ticked it is just the two quotes.
    ''' </summary>
    Private Function SetPosition()
        If Not firstLoad Then
            Dim Sides As String = ""

            If chb_position_top.IsChecked Then Sides += "t"
            If chb_position_rigth.IsChecked Then Sides += "r"
            If chb_position_bottom.IsChecked Then Sides += "b"
            If chb_position_left.IsChecked Then Sides += "l"

            CurrentObject.sides = Chr(34) & Sides & Chr(34)
        End If
    End Function

    Private Sub chb_scaled_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.scaled = True
    End Sub


    Private Sub chb_scaled_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.scaled = False
    End Sub


    Private Sub txt_short_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject._short = txt_short.Text
    End Sub

    Private Sub txt_mid_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.mid = txt_mid.Text
    End Sub

    Private Sub txt_long_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject._long = txt_long.Text
    End Sub


End Class
