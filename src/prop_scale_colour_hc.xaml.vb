' Sets up scale_prop from CurrentObject and mirrors its palette string into a two-item list, index
' 0 for default and 1 for darkunica, and later selections write the matching value back. Enter
' runs the main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_scale_colour_hc

    Public CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_hc_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            ' The stored palette includes its own double quotes, so the comparison is against the
            ' quoted text; any other value leaves the list's selection as it was.
            If CurrentObject.palette = """default""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.palette = """darkunica""" Then
                txt_palette.SelectedIndex = 1
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_palette_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If txt_palette.SelectedIndex = 0 Then
                CurrentObject.palette = """default"""
            ElseIf txt_palette.SelectedIndex = 1 Then
                CurrentObject.palette = """darkunica"""
            End If
        End If
    End Sub

End Class
