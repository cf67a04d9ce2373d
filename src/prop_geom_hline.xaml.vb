' Property panel for a horizontal-line layer with fewer settings than the histogram panel. On
' first load it copies the aesthetics, NA handling and legend mode from CurrentObject into the
' controls, and the control handlers write later changes back. Pressing Enter in the data box runs
' the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports Norvetix.DataClass

Public Class prop_geom_hline
    Public Property CurrentObject As geom_hline

    ''' <summary>
    ''' Set to False after the first Loaded pass, so when the panel raises Loaded again it does not
    ''' refill the controls from CurrentObject.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub prop_geom_hline_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then

            ' CurrentObject must be assigned before load; its aes is handed to dataAES, which is
            ' then redrawn.
            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()

            If CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            ' Legend text NA, FALSE or TRUE selects index 0, 1 or 2; any other value leaves the
            ' combo as it is.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If

    End Sub

    ''' <summary>
    ''' Enter runs the plot through the main window's Run Plot handler.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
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
    ''' This also fires when the Loaded handler sets the index, and then it writes the same legend
    ''' text back.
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

End Class
