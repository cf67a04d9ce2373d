' Edits a curve layer's settings. The Loaded handler copies CurrentObject into the panel's
' controls once, and each control handler then writes edits back into that same object.
' CurrentObject is passed to the stat/position control and its aes to the aesthetics control,
' which is refreshed whenever the stat changes. The arrow text can also be filled from a context
' menu, either with NULL or with code built in a win_Arrow dialog, and that text reaches the
' object through the arrow box's own change handler.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_geom_curve

    ' Load Current object into properties.
    Public Property CurrentObject As DataClass.geom_curve

    ''' <summary>
    ''' Keeps the text handlers from writing back until the first load finishes, and stops repeated
    ''' Loaded events from refilling the controls.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_curve_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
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

            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2

            End If

            ' These boxes are always overwritten, even with an empty string. FirstLoad still
            ' blocks their change handlers from writing the value back.
            txt_angle.Text = CurrentObject.angle
            txt_arrow.Text = CurrentObject.arrow
            txt_ncp.Text = CurrentObject.ncp


            txt_curvature.Text = CurrentObject.curvature

            ' Line end maps round, butt and square to indexes 0, 1 and 2.
            ' cb_lineend_SelectionChanged uses the same order, so reorder both together.
            If CurrentObject.lineend = "round" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = "butt" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = "square" Then
                cb_lineend.SelectedIndex = 2
            End If
            FirstLoad = False
        End If
    End Sub

    Private Sub cb_lineend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' With no selection the index is -1, and lineend is left as it was.
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If
    End Sub

    Private Sub txt_curvature_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' The text is stored exactly as typed, with no numeric check. For example, typing 0.5
        ' stores the string "0.5".
        If FirstLoad = False Then CurrentObject.curvature = txt_curvature.Text
    End Sub

    Private Sub txt_angle_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then CurrentObject.angle = txt_angle.Text
    End Sub

    Private Sub txt_ncp_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then CurrentObject.ncp = txt_ncp.Text
    End Sub

    Private Sub txt_arrow_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then CurrentObject.arrow = txt_arrow.Text
    End Sub


    Private Sub chb_na_rm_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' This uses the same order as the loader: 0 is NA, 1 is FALSE and 2 is TRUE.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Enter triggers the main window's run-plot button handler directly, with Nothing for sender
    ''' and arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        'When user press Enter key in this text field, Auto run plot function also.
        If e.Key = Windows.Input.Key.Enter Then DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting the text fires txt_arrow_TextChanged, which, once loading is done, stores NULL
        ' in CurrentObject.arrow.
        txt_arrow.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim frm As New win_Arrow
        ' ShowDialog blocks until the dialog closes. Only when it reports IsApply is its generated
        ' code copied into the arrow box, so cancelling leaves the current arrow unchanged.
        frm.ShowDialog()
        If frm.IsApply = True Then
            txt_arrow.Text = frm.GetCode
        End If

    End Sub
End Class
