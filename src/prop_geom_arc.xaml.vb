' Edits a geom_arc in a property panel. On the first Loaded event, the stat/position control and
' the aes editor are pointed at the object, and na_rm, inherit_aes, show_legend, arrow, lineend
' and n are copied into their controls. After that, each control's handler writes edits back into
' CurrentObject. The arrow text can also be filled from a context menu, either with NULL or with
' code built in the win_Arrow dialog, and that text reaches the object through
' txt_arrow_TextChanged.
Imports Norvetix.DataClass
Public Class prop_geom_arc
    Public Property CurrentObject As geom_arc

    Dim FirstLoad As Boolean = True

    ''' <summary>
    ''' A change of stat or position refreshes the aes editor.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_arc_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' This guard stops a reload from overwriting edits with a fresh copy, and FirstLoad stays
        ' True until every control has been filled.
        If FirstLoad = True Then
            'Calcul
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            'Na_rm
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            'Inherit aes
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            'Show_legend
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            'arrow
            txt_arrow.Text = CurrentObject.arrow


            ' CONTROLE DE LA feuille de style  lineend
            ' ************************************************************
            If CurrentObject.lineend = """round"""
                ' A lineend value without the surrounding quote characters matches no branch, so
                ' the selection stays unchanged.
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = """butt""" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = """square""" Then
                cb_lineend.SelectedIndex = 2
            End If

            'n
            txt_n.Text = CurrentObject.n

            FirstLoad = False
        End If

    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Each index stores the word wrapped in literal double-quote characters, the same form the
        ' Loaded handler compares against; for example, index 1 stores butt in quotes.
        If cb_lineend.SelectedIndex = 0
            CurrentObject.lineend = """round"""
        ElseIf cb_lineend.SelectedIndex = 1
            CurrentObject.lineend = """butt"""
        ElseIf cb_lineend.SelectedIndex = 2
            CurrentObject.lineend = """square"""
        End If
    End Sub

    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' During loading FirstLoad is still True, so filling txt_arrow from the object does not
        ' write back into it, while user edits after loading do.
        If FirstLoad = False Then
            CurrentObject.arrow = txt_arrow.Text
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

#Region "Modif Data"

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
#End Region

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting the text rather than the object lets txt_arrow_TextChanged store NULL into
        ' arrow.
        txt_arrow.Text = "NULL"
    End Sub

#Region "Menu arrow"
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim arrowWindow As New win_Arrow
        arrowWindow.ShowDialog()
        ' Only an applied dialog changes the text, so cancelling keeps the current arrow code.
        If arrowWindow.IsApply = True Then
            txt_arrow.Text = arrowWindow.GetCode
        End If
    End Sub
#End Region
End Class
