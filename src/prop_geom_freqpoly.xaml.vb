''' <summary>
''' Property panel that edits a DataClass.geom_freqpoly: on first load it copies the object's
''' settings into its controls, and afterwards each control's change handler writes the new value
''' straight back into CurrentObject. CurrentObject must be set before the panel loads. The
''' stat/position editor and the aesthetics editor both get the same object (its aes for the
''' latter). A stat change makes the aesthetics editor refresh.
''' </summary>
Class prop_geom_freqpoly

    Public Property CurrentObject As DataClass.geom_freqpoly
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes, so the text-box handlers ignore the
    ''' TextChanged events raised while the panel fills itself.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' Refreshes the aesthetics editor whenever the stat/position editor reports a new stat, so
    ''' both show the same object state.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_freqpoly_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The guard makes later Loaded events, such as the control being shown again, leave the
        ' user's edits alone.
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' This assignment raises TextChanged, but FirstLoad is still True, so binwidth is not
            ' written back onto itself.
            txt_binwidth.Text = CurrentObject.binwidth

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

            ' The combo order is NA, FALSE, TRUE at indices 0, 1, 2. A show_legend value other
            ' than these three strings leaves the combo's current selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' From here on, text edits are copied into CurrentObject.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_binwidth_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not FirstLoad Then
            ' The text is stored as typed, with no parsing or validation.
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter here runs the plot through the main window's plot-definition button handler,
    ''' passing Nothing for both event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            Dim WMain As MainWindow = My.Application.MainWindow
            WMain.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' This reverses the mapping used on load. For example, picking index 1 stores the string
    ''' "FALSE".
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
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
End Class
