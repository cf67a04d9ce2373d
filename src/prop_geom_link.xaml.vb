' Edits the settings of a geom-link object held in CurrentObject through WPF controls. On the
' first Loaded event, it passes the object to the stat/position editor and the object's aes to the
' aesthetics editor. It then copies na_rm, inherit_aes, show_legend, lineend, arrow and n into the
' controls. After that, each control's change handler writes its value straight back to the
' object, turning combo box indexes into the literal strings the object stores.
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Interaction logic for prop_geom_link.xaml
''' </summary>
Partial Public Class prop_geom_link
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Untyped, so every member access on it is late-bound; it must be assigned before Loaded
    ''' fires, because all handlers use it.
    ''' </summary>
    Property CurrentObject


    ''' <summary>
    ''' Becomes False only at the end of the first Loaded, so later loads don't overwrite user edits
    ''' and txt_arrow's handler ignores the text set during loading.
    ''' </summary>
    Dim FirstLoad As Boolean = True


    ''' <summary>
    ''' A change in the stat/position editor redraws the aesthetics editor so both panels stay in
    ''' step.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_link_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes

            dataAES.RefreshGUI()

            'na_rm

            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            'inherit.aes
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            'show_legend
            If CurrentObject.show_legend = "NA" Then
                ' The item order NA, FALSE, TRUE must match cb_ShowLegend_SelectionChanged; any
                ' other stored value leaves the selection as it is.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ''lineend
            If CurrentObject.lineend = """round""" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = """butt""" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = """square""" Then
                cb_lineend.SelectedIndex = 2
            End If


            ' Setting this text fires txt_arrow_TextChanged, which skips the write-back while
            ' FirstLoad is still True.
            txt_arrow.Text = CurrentObject.arrow

            ' txt_n's handler has no FirstLoad check, so this assignment writes the same value
            ' back into CurrentObject.n.
            txt_n.Text = CurrentObject.n

            FirstLoad = False

        End If

    End Sub

    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.arrow = txt_arrow.Text
        End If
    End Sub

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' After loading, this text change reaches CurrentObject.arrow through
        ' txt_arrow_TextChanged.
        txt_arrow.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim tmpArrow As New win_Arrow
        tmpArrow.ShowDialog()

        ' Only an applied dialog replaces the arrow text, so cancelling leaves the arrow
        ' unchanged.
        If tmpArrow.IsApply Then
            txt_arrow.Text = tmpArrow.GetCode
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.n = txt_n.Text
    End Sub


    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Index 0 is round, 1 is butt and 2 is square, matching Loaded; any other index, such as
        ' -1, leaves lineend untouched.
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = """round"""
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = """butt"""
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = """square"""
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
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

    Private Sub chb_inheritAes_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter runs the plot through the main window's plot definition, passing Nothing for
            ' both arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
