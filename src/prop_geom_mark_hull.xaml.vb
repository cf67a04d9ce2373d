' Property panel for a DataClass.geom_mark_hull object, with the same load-then-write-back scheme
' as the ellipsis panel. The Loaded handler runs once and pushes the object's state into the
' stat/position box, the aesthetics grid, the check boxes, the legend combo and the expand, radius
' and concavity boxes. Each control's handler then copies its value back to CurrentObject, which
' must be set before the panel loads.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_geom_mark_hull
    Public Property CurrentObject As DataClass.geom_mark_hull
    ''' <summary>
    ''' Ensures the controls are filled from CurrentObject only on the first Loaded, so later Loaded
    ''' events do not overwrite what the user has since entered.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub prop_geom_mark_hull_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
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

            ' Index order 0=NA, 1=FALSE, 2=TRUE must stay in step with
            ' cb_ShowLegend_SelectionChanged and with the combo's items; an unrecognised string
            ' leaves the combo unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            txt_expand.Text = CurrentObject.expand
            txt_radius.Text = CurrentObject.radius
            txt_concavity.Text = CurrentObject.concavity

            FirstLoad = False
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_expand.Text = "unit(5, ""mm"")"
    End Sub

    ''' <summary>
    ''' Redraws the aesthetics grid after a stat or position change, using the m_geom set during
    ''' load.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.expand = txt_expand.Text
    End Sub

    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.radius = txt_radius.Text
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' With no selection (index -1), no branch runs and show_legend is left unchanged.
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

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        ' Enter in the data box triggers a plot run through the main window's run handler; the
        ' CType cast fails if the main window is not a MainWindow.
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_radius.Text = "unit(5, ""mm"")"
    End Sub

    ''' <summary>
    ''' The concavity text is stored on the object as typed, with no checking here.
    ''' </summary>
    Private Sub txt_concavity_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.concavity = txt_concavity.Text
    End Sub
End Class
