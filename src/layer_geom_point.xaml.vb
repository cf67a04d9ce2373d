' Edits a point geom layer. The first Loaded pass links the stat/position control and aes editor
' to CurrentObject and copies its flags and legend choice into the controls. After that, the
' checkbox and combo handlers write changes straight back to CurrentObject. A change in the
' stat/position control redraws the aes editor, and pressing Enter in a data box starts the main
' window's plot run.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass
Public Class prop_geom_point
    Public Property CurrentObject As geom_point
    ''' <summary>
    ''' Becomes False after the first Loaded pass, so the setup is not repeated when WPF raises
    ''' Loaded again.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_point_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Indexes 0, 1 and 2 stand for NA, FALSE and TRUE, and any other string leaves the
            ' combo's index unchanged.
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


    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Setting the index during load fires this handler, which writes the same string back; for
    ''' example, index 1 stores "FALSE".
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

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The cast throws if the application's main window is of another type, and the run
            ' handler receives Nothing for both sender and args.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub
End Class
