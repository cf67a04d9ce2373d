Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass

''' <summary>
''' Property panel for a coord_polar. CurrentObject must be set before Loaded, which reads it
''' without a null check.
''' </summary>
Public Class prop_coord_polar
    Public CurrentObject As coord_polar
    Dim firstLoad = True

    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub txt_start_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.start = txt_start.Text
        End If
    End Sub

    ''' <summary>
    ''' Handles the <see cref="E:Loaded"/> event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
    Private Sub prop_coord_polar_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' Fenster wird geladen
        If firstLoad Then

            txt_start.Text = CurrentObject.start

            ' The SelectionChanged handlers also run during load, so these assignments write back
            ' at once. Any direction other than "1" is stored as "-1", and any theta other than
            ' "x" is stored as "y".
            If CurrentObject.direction = "1" Then
                txt_direction.SelectedIndex = 0
            Else
                txt_direction.SelectedIndex = 1
            End If

            If CurrentObject.theta = "x" Then
                txt_theta.SelectedIndex = 0
            Else
                txt_theta.SelectedIndex = 1
            End If

            firstLoad = False

        End If
    End Sub

    ''' <summary>
    ''' Handles the <see cref="E:KeyUp"/> event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="KeyEventArgs" /> instance containing the event data.</param>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Enter redraws the plot through the main window's run button handler, called with Nothing
        ' for both arguments.
        If e.Key = Key.Enter Then
            Dim progWin As MainWindow = My.Application.MainWindow
            progWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub txt_theta_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If (txt_theta.SelectedIndex = 0) Then
            CurrentObject.theta = "x"
        Else
            CurrentObject.theta = "y"
        End If

    End Sub

    Private Sub txt_direction_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If (txt_direction.SelectedIndex = 0) Then
            CurrentObject.direction = "1"
        Else
            CurrentObject.direction = "-1"
        End If
    End Sub

End Class
