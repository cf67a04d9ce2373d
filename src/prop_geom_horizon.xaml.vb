' Property panel for a geom_horizon object. On first load it copies the object's settings into the
' controls, then writes each control change straight back to the object. The stat/position editor
' receives the object and the aesthetics editor its aes. Afterwards any stat change redraws the
' aesthetics editor, and pressing Enter in txt_Data runs the plot from the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Automation
Imports System.Windows.Media.Animation
Imports System.Windows.Input


Public Class prop_geom_horizon
    ''' <summary>
    ''' Must be set before the control loads, because the Loaded handler reads it without a null
    ''' check.
    ''' </summary>
    Public Property CurrentObject As DataClass.geom_horizon

    ''' <summary>
    ''' WPF can raise Loaded again whenever the control re-enters the visual tree, so this flag
    ''' limits the copy into the controls to the first time and later loads don't reset edits.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' Redraws the aesthetics editor from its current geom each time the stat/position editor
    ''' reports a change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_horizon_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            Me.txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            txt_bandwidth.Text = CurrentObject.bandwidth
            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            ' Maps the legend string to combo index 0, 1 or 2, and any other string leaves the
            ' selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Stores the raw text with no numeric check, so a value such as "abc" reaches bandwidth
    ''' unchanged.
    ''' </summary>
    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = txt_bandwidth.Text
    End Sub

    ''' <summary>
    ''' Restores the default of 0.25 by editing the box only, and CurrentObject.bandwidth is written
    ''' by txt_bandwidth_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_bandwidth.Text = "0.25"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Calls the main window's run-plot handler directly, with Nothing as sender and
            ' arguments, as if its button had been clicked.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the load mapping: index 0 gives "NA", 1 gives "FALSE" and 2 gives "TRUE". Index -1
    ''' (nothing selected) leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
