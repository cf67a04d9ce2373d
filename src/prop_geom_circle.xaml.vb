''' <summary>
''' Edits the settings of a DataClass.geom_circle held in CurrentObject through a WPF property
''' panel. On the first Loaded event the panel copies the object's values into its controls. It also
''' hands the object to txt_StatPos and the object's aes to dataAES, then refreshes both. After
''' that, each control's change handler writes its new value straight back to CurrentObject.
''' CurrentObject must be set before the panel loads, because the Loaded handler reads it without a
''' null check.
''' </summary>
Public Class prop_geom_circle

    Public Property CurrentObject() As DataClass.geom_circle
    ''' <summary>
    ''' Limits the initial fill to one run, even if Loaded is raised again when the control
    ''' re-enters the visual tree.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub prop_geom_circle_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' Setting IsChecked here can raise the Checked or Unchecked handler, which writes the
            ' same value back to CurrentObject.
            If CurrentObject.na_rm = True Then chb_na_rm.IsChecked = True Else chb_na_rm.IsChecked = False
            If CurrentObject.inherit_aes = True Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False

            ' The combo index mirrors the three strings NA, FALSE and TRUE in that order; any
            ' other value leaves the selection as it is.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' The text handlers below have no FirstLoad check, so these assignments pass through
            ' them and store the same text back into CurrentObject.
            txt_expand.Text = CurrentObject.expand
            txt_radius.Text = CurrentObject.radius
            txt_n.Text = CurrentObject.n

            FirstLoad = False

        End If

    End Sub

    ''' <summary>
    ''' A stat change from txt_StatPos triggers a redraw of the aesthetics editor.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.n = txt_n.Text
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


    ''' <summary>
    ''' Index 1, for example, stores the string FALSE; this is the reverse of the mapping used in
    ''' the Loaded handler.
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


    ''' <summary>
    ''' On Enter, calls the main window's run-plot click handler directly with no sender or
    ''' arguments; the cast throws if the main window is not a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
