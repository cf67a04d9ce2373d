' Edits a path geom layer through WPF controls. On the first load, it copies CurrentObject's
' stat/position, aes, line settings, arrow, flags and legend choice into the controls. After that,
' each control's handler writes its value straight back onto CurrentObject. The combo boxes map
' fixed index positions to option strings, so the item order in the combo boxes and in these
' handlers must match. Menu shortcuts change the text boxes, which then update the object through
' their own handlers.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass
Public Class prop_geom_path
    Public Property CurrentObject As geom_path
    ''' <summary>
    ''' Keeps the aes editor in step with the stat/position control whenever that control reports a
    ''' change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, and controls both the one-time setup and
    ''' whether the text boxes write back.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_path_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            txt_linemitre.Text = CurrentObject.linemitre
            ' A string outside the three known values leaves the combo on its current index; for
            ' example, "butt" selects index 1.
            If CurrentObject.lineend = "round" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = "butt" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = "square" Then
                cb_lineend.SelectedIndex = 2
            End If

            If CurrentObject.linejoin = "round" Then
                cb_linejoin.SelectedIndex = 0
            ElseIf CurrentObject.linejoin = "mitre" Then
                cb_linejoin.SelectedIndex = 1
            ElseIf CurrentObject.linejoin = "bevel" Then
                cb_linejoin.SelectedIndex = 2
            End If

            txt_arrow.Text = CurrentObject.arrow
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

            ' show_legend is held as the strings NA, FALSE or TRUE, which map to indexes 0, 1 and
            ' 2.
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
    ''' Writing back is skipped until loading finishes, so text placed in the box during setup is
    ''' not stored again.
    ''' </summary>
    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.arrow = txt_arrow.Text
        End If
    End Sub

    ''' <summary>
    ''' This handler is not gated by FirstLoad, so the index set during load writes the same string
    ''' back; for example, index 2 stores "square".
    ''' </summary>
    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If
    End Sub

    Private Sub cb_linejoin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_linejoin.SelectedIndex = 0 Then
            CurrentObject.linejoin = "round"
        ElseIf cb_linejoin.SelectedIndex = 1 Then
            CurrentObject.linejoin = "mitre"
        ElseIf cb_linejoin.SelectedIndex = 2 Then
            CurrentObject.linejoin = "bevel"
        End If
    End Sub

    Private Sub txt_linemitre_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.linemitre = txt_linemitre.Text
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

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

    ''' <summary>
    ''' CType throws if the application's main window is not a MainWindow, and the run handler
    ''' receives Nothing for both sender and args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting the text fires txt_linemitre_TextChanged, which stores "1" on the object once
        ' loading has finished.
        txt_linemitre.Text = "1"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_arrow.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' ShowDialog blocks until the arrow dialog closes, and the dialog's code replaces the
        ' arrow text only when IsApply is True.
        Dim tmpWindX As New win_Arrow()
        tmpWindX.ShowDialog()
        If tmpWindX.IsApply = True Then
            txt_arrow.Text = tmpWindX.GetCode()
        End If
    End Sub

End Class
