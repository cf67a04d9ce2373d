''' <summary>
''' Edits the settings of one violin layer object held in CurrentObject, which must be assigned
''' before the control first loads. On the first Loaded event the object's values are copied into
''' the controls, and the object and its aes are handed to the stat/position and aesthetics
''' sub-editors. After that, the change handlers write control values back into the object.
''' FirstLoad is the shared state that keeps this initial fill from being written back, and Enter in
''' the data box starts a plot run through the main window.
''' </summary>
Public Class prop_geom_violin

    Private _CurrentObject As DataClass.geom_violin
    Public Property CurrentObject() As DataClass.geom_violin
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_violin)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes, so guarded handlers ignore events raised
    ''' while controls are being filled.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' Redraws the aesthetics editor whenever the stat/position editor reports a change,
        ' keeping both views of the same object in step.
        dataAES.RefreshGUI()
    End Sub
    Private Sub prop_geom_violin_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again when the control is re-added to the visual tree, so filling runs
        ' only once per instance.
        If (FirstLoad) Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()


            txt_adjust.Text = CurrentObject.adjust
            txt_draw_quantiles.Text = CurrentObject.draw_quantiles

            If (CurrentObject.trim) Then
                chb_trim.IsChecked = True
            Else
                chb_trim.IsChecked = False
            End If

            ' Index order area, count, width must match cb_scale_SelectionChanged; an unrecognised
            ' value leaves the current selection in place.
            If (CurrentObject.scale = "area") Then
                cb_scale.SelectedIndex = 0
            ElseIf (CurrentObject.scale = "count") Then
                cb_scale.SelectedIndex = 1
            ElseIf (CurrentObject.scale = "width") Then
                cb_scale.SelectedIndex = 2
            End If

            If (CurrentObject.na_rm) Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If (CurrentObject.inherit_aes) Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Same NA, FALSE, TRUE order as cb_ShowLegend_SelectionChanged.
            If (CurrentObject.show_legend = "NA") Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf (CurrentObject.show_legend = "FALSE") Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf (CurrentObject.show_legend = "TRUE") Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared last, so every control above is set while the guards still suppress
            ' write-back.
            FirstLoad = False
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        If (Not FirstLoad) Then
            ' Quantile preset; once loading is done, the text box's change handler carries this
            ' text into draw_quantiles.
            txt_draw_quantiles.Text = "c(0.5)"
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        If (Not FirstLoad) Then
            txt_draw_quantiles.Text = "c(0.25, 0.5, 0.75)"
        End If
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        If (Not FirstLoad) Then
            txt_draw_quantiles.Text = "c(0.05, 0.95)"
        End If
    End Sub

    Private Sub chb_trim_Checked(sender As Object, e As RoutedEventArgs)
        If (Not FirstLoad) Then
            CurrentObject.trim = True
        End If
    End Sub

    Private Sub chb_trim_Unchecked(sender As Object, e As RoutedEventArgs)
        If (Not FirstLoad) Then
            CurrentObject.trim = False
        End If
    End Sub

    Private Sub txt_adjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Not FirstLoad) Then
            ' adjust is stored as the raw text, with no numeric check here.
            CurrentObject.adjust = txt_adjust.Text
        End If
    End Sub

    Private Sub cb_scale_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Maps the index back in the order Loaded uses, so index 1 stores "count". There is no
        ' FirstLoad guard, so a selection made during loading stores the value it was just read
        ' from.
        If (cb_scale.SelectedIndex = 0) Then
            CurrentObject.scale = "area"
        ElseIf (cb_scale.SelectedIndex = 1) Then
            CurrentObject.scale = "count"
        ElseIf (cb_scale.SelectedIndex = 2) Then
            CurrentObject.scale = "width"
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter reruns the plot by calling the main window's run-button handler directly with
        ' Nothing arguments; the cast needs the application's main window to be a MainWindow.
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

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (cb_ShowLegend.SelectedIndex = 0) Then
            CurrentObject.show_legend = "NA"
        ElseIf (cb_ShowLegend.SelectedIndex = 1) Then
            CurrentObject.show_legend = "FALSE"
        ElseIf (cb_ShowLegend.SelectedIndex = 2) Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_draw_quantiles_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Not FirstLoad) Then
            CurrentObject.draw_quantiles = txt_draw_quantiles.Text
        End If
    End Sub
End Class
