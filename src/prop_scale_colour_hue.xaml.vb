' Loads l, c, h, h_start and na_value from CurrentObject into the panel, hands the object to
' scale_prop and sets the direction check box, then writes later edits back. firstLoad holds the
' change handlers off until Loaded ends, Enter runs the main window's plot, and a menu item opens
' a separate win_hueHelper window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_scale_colour_hue

    Public CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_hue_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_l.Text = CurrentObject.l
            txt_c.Text = CurrentObject.c
            txt_h.Text = CurrentObject.h
            txt_h_start.Text = CurrentObject.h_start

            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject

            ' Only the exact string "1" leaves the box unchecked; "-1" or any other value checks
            ' it, though nothing is written back during load.
            If CurrentObject.direction = "1" Then
                cb_direction.IsChecked = False
            Else
                cb_direction.IsChecked = True
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub cb_direction_Checked(sender As Object, e As RoutedEventArgs)
        ' Checked maps to "-1" and Unchecked to "1", matching the test in Loaded.
        If Not firstLoad Then CurrentObject.direction = "-1"
    End Sub

    Private Sub cb_direction_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.direction = "1"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_h_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.h = txt_h.Text
    End Sub

    Private Sub txt_c_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.c = txt_c.Text
    End Sub

    Private Sub txt_l_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.l = txt_l.Text
    End Sub

    Private Sub txt_h_start_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.h_start = txt_h_start.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' A new window is created on each click; Show leaves the panel usable while it is open.
        Dim w_hueHelper As New win_hueHelper
        w_hueHelper.Show()
    End Sub

End Class
