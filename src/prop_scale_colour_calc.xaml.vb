' Backs a property panel for a calculated colour scale: on first load it hands CurrentObject to
' the shared scale_prop panel, and Enter in the data box runs the plot from the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports unvell.ReoGrid

Public Class prop_scale_colour_calc

    Public CurrentObject
    Dim firstLoad As Boolean = True


    Private Sub prop_scale_colour_grey_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            firstLoad = False
        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then

            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
