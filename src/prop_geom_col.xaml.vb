''' <summary>
''' Edits the settings of a DataClass.geom_col held in CurrentObject through a WPF property panel,
''' with the same first-load fill as the circle panel. On the first Loaded event the panel copies
''' width, the checkboxes and the legend mode into its controls. It also gives the object to
''' txt_StatPos and the object's aes to dataAES. Afterwards each handler writes its control's value
''' back to CurrentObject. A context menu of width presets fills the width box, and that box's
''' change handler stores the value.
''' </summary>
Public Class prop_geom_col

    Public Property CurrentObject() As DataClass.geom_col
    ''' <summary>
    ''' Stays True until the Loaded fill finishes; the width handler reads it to tell the fill apart
    ''' from user edits.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_col_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' This assignment raises txt_width_TextChanged, but FirstLoad is still True, so width
            ' is not written back.
            txt_width.Text = CurrentObject.width

            If CurrentObject.na_rm = True Then chb_na_rm.IsChecked = True Else chb_na_rm.IsChecked = False
            If CurrentObject.inherit_aes = True Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False

            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, which enables the width handler from
            ' here on.
            FirstLoad = False

        End If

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

    Private Sub txt_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Edits by hand and the preset menu both reach CurrentObject.width through this check once
        ' the initial fill is done.
        If FirstLoad = False Then
            CurrentObject.width = txt_width.Text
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

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Matches the clicked item's header text exactly; for example, "60 %" puts 0.6 in the box,
        ' and the resulting TextChanged stores it. Headers not listed do nothing.
        Select Case DirectCast(sender, MenuItem).Header
            Case "20 %"
                txt_width.Text = "0.2"
            Case "40 %"
                txt_width.Text = "0.4"
            Case "60 %"
                txt_width.Text = "0.6"
            Case "80 %"
                txt_width.Text = "0.8"
            Case "100 %"
                ' The integer 1 is converted implicitly to the text "1".
                txt_width.Text = 1
        End Select
    End Sub
End Class
