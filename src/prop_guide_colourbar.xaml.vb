' Code-behind for a WPF panel that edits one guide_colourbar object held in CurrentObject. A
' caller sets CurrentObject and then calls Load, which copies the object's fields into the
' controls and hands the nested title and label theme objects to the two child theme editors.
' After that first Load, every control's change handler writes the new value straight back onto
' the same object, so edits take effect without a save step. The FirstLoad flag keeps the handlers
' silent until Load has finished filling the controls. Pressing Enter in a bound text box asks the
' main window to rerun the plot.
Imports Norvetix.DataClass

Public Class prop_guide_colourbar

    Public CurrentObject As guide_colourbar
    ''' <summary>
    ''' Starts True so that change events raised while the controls are created or filled do
    ''' nothing, including before CurrentObject is set; only Load clears it.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    ''' <summary>
    ''' CurrentObject must be set before the first call. The body runs only once: later calls do
    ''' nothing, so assigning a different CurrentObject afterwards will not refresh the controls.
    ''' </summary>
    Public Sub Load()
        If FirstLoad Then
            txt_Title.Text = CurrentObject.title

            ' Positions map to combo indexes 0 top, 1 bottom, 2 left, 3 right, matching
            ' cb_title_position_SelectionChanged. Any other string leaves the combo at its
            ' existing selection.
            If CurrentObject.title_position = "top" Then
                cb_title_position.SelectedIndex = 0
            ElseIf CurrentObject.title_position = "bottom" Then
                cb_title_position.SelectedIndex = 1
            ElseIf CurrentObject.title_position = "left" Then
                cb_title_position.SelectedIndex = 2
            ElseIf CurrentObject.title_position = "right" Then
                cb_title_position.SelectedIndex = 3
            End If

            ' The child editor receives the same nested object, so its edits change
            ' CurrentObject.title_theme directly.
            title_theme.CurrentObject = CurrentObject.title_theme
            title_theme.Load()

            ' Anything other than True leaves the box unchecked.
            If CurrentObject.label = True Then
                cb_label.IsChecked = True
            Else
                cb_label.IsChecked = False
            End If

            If CurrentObject.label_position = "top" Then
                cb_label_position.SelectedIndex = 0
            ElseIf CurrentObject.label_position = "bottom" Then
                cb_label_position.SelectedIndex = 1
            ElseIf CurrentObject.label_position = "left" Then
                cb_label_position.SelectedIndex = 2
            ElseIf CurrentObject.label_position = "right" Then
                cb_label_position.SelectedIndex = 3
            End If

            label_theme.CurrentObject = CurrentObject.label_theme
            label_theme.Load()


            ' Values go into the text boxes as they are and come back unchanged as raw text in the
            ' matching TextChanged handlers.
            txt_barwidth.Text = CurrentObject.barwidth
            txt_barheight.Text = CurrentObject.barheight
            txt_nbin.Text = CurrentObject.nbin

            If CurrentObject.raster = True Then
                cb_raster.IsChecked = True
            ElseIf CurrentObject.raster = False Then
                cb_raster.IsChecked = False
            End If

            If CurrentObject.ticks = True Then
                cb_ticks.IsChecked = True
            ElseIf CurrentObject.ticks = False Then
                cb_ticks.IsChecked = False
            End If

            If CurrentObject.draw_ulim = True Then
                cb_draw_ulim.IsChecked = True
            ElseIf CurrentObject.draw_ulim = False Then
                cb_draw_ulim.IsChecked = False
            End If

            If CurrentObject.draw_llim = True Then
                cb_draw_llim.IsChecked = True
            ElseIf CurrentObject.draw_llim = False Then
                cb_draw_llim.IsChecked = False
            End If

            ' Only horizontal (index 0) and vertical (index 1) are recognised; any other value
            ' keeps the current selection.
            If CurrentObject.direction = "horizontal" Then
                cb_direction.SelectedIndex = 0
            ElseIf CurrentObject.direction = "vertical" Then
                cb_direction.SelectedIndex = 1
            End If

            txt_default_unit.Text = CurrentObject.default_unit
            txt_order.Text = CurrentObject.order
            If CurrentObject.reverse = True Then
                cb_reverse.IsChecked = True
            ElseIf CurrentObject.reverse = False Then
                cb_reverse.IsChecked = False
            End If

            txt_Title_hjust.Text = CurrentObject.title_hjust
            txt_Title_vjust.Text = CurrentObject.title_vjust
            txt_label_hjust.Text = CurrentObject.label_hjust
            txt_label_vjust.Text = CurrentObject.label_vjust
            ' Cleared last because each assignment above fires a change handler. Clearing it
            ' earlier would make those handlers write control values back onto CurrentObject while
            ' it is still being read, for example storing the text form of barwidth.
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' On Enter, this gets the application's main window and calls the plot definition's run-button
    ''' handler directly, passing Nothing for both sender and event args.
    ''' </summary>
    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim w As MainWindow = My.Application.MainWindow
            w.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Like the other handlers below, this writes only after the first Load and stores the text as
    ''' typed, without validation.
    ''' </summary>
    Private Sub txt_Title_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.title = txt_Title.Text
        End If
    End Sub

    ''' <summary>
    ''' Index 0 to 3 becomes top, bottom, left or right, the reverse of the mapping in Load. A
    ''' selection of -1 leaves title_position unchanged.
    ''' </summary>
    Private Sub cb_title_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_title_position.SelectedIndex = 0 Then
                CurrentObject.title_position = "top"
            ElseIf cb_title_position.SelectedIndex = 1 Then
                CurrentObject.title_position = "bottom"
            ElseIf cb_title_position.SelectedIndex = 2 Then
                CurrentObject.title_position = "left"
            ElseIf cb_title_position.SelectedIndex = 3 Then
                CurrentObject.title_position = "right"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checked and Unchecked are handled separately, so each pair sets the flag explicitly to True
    ''' or False instead of reading IsChecked.
    ''' </summary>
    Private Sub cb_label_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label = True
        End If
    End Sub

    Private Sub cb_label_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the same index-to-string mapping as the title position.
    ''' </summary>
    Private Sub cb_label_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_label_position.SelectedIndex = 0 Then
                CurrentObject.label_position = "top"
            ElseIf cb_label_position.SelectedIndex = 1 Then
                CurrentObject.label_position = "bottom"
            ElseIf cb_label_position.SelectedIndex = 2 Then
                CurrentObject.label_position = "left"
            ElseIf cb_label_position.SelectedIndex = 3 Then
                CurrentObject.label_position = "right"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index 0 becomes horizontal and index 1 becomes vertical. Any other index leaves direction
    ''' untouched.
    ''' </summary>
    Private Sub cb_direction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_direction.SelectedIndex = 0 Then
                CurrentObject.direction = "horizontal"
            ElseIf cb_direction.SelectedIndex = 1 Then
                CurrentObject.direction = "vertical"
            End If
        End If
    End Sub

    Private Sub txt_default_unit_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.default_unit = txt_default_unit.Text
        End If
    End Sub

    ''' <summary>
    ''' Wraps the clicked item's Tag in double quotes, so a Tag of abc becomes the text "abc" with
    ''' the quote characters included. Setting Text fires txt_default_unit_TextChanged, which stores
    ''' that quoted string in default_unit once FirstLoad is False. The sender is accessed
    ''' late-bound, so its Tag is read at run time.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_default_unit.Text = """" & sender.Tag & """"
    End Sub

    ''' <summary>
    ''' The order text is copied as is; nothing here checks that it is a number.
    ''' </summary>
    Private Sub txt_order_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.order = txt_order.Text
        End If
    End Sub

    ''' <summary>
    ''' The reverse, raster, ticks, draw_ulim and draw_llim handlers below all follow this pattern,
    ''' one handler per state.
    ''' </summary>
    Private Sub cb_reverse_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.reverse = True
        End If
    End Sub

    Private Sub cb_reverse_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.reverse = False
        End If
    End Sub

    Private Sub cb_raster_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.raster = True
        End If
    End Sub

    Private Sub cb_raster_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.raster = False
        End If
    End Sub

    Private Sub cb_ticks_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.ticks = True
        End If
    End Sub

    Private Sub cb_ticks_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.ticks = False
        End If
    End Sub

    Private Sub cb_draw_ulim_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.draw_ulim = True
        End If
    End Sub

    Private Sub cb_draw_ulim_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.draw_ulim = False
        End If
    End Sub

    Private Sub cb_draw_llim_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.draw_llim = True
        End If
    End Sub

    Private Sub cb_draw_llim_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.draw_llim = False
        End If
    End Sub

    ''' <summary>
    ''' nbin, barheight and barwidth receive the raw text. Any conversion or rejection of
    ''' non-numeric input happens in CurrentObject's property types, not here.
    ''' </summary>
    Private Sub txt_nbin_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.nbin = txt_nbin.Text
        End If
    End Sub

    Private Sub txt_barheight_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.barheight = txt_barheight.Text
        End If
    End Sub

    Private Sub txt_barwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.barwidth = txt_barwidth.Text
        End If
    End Sub

    ''' <summary>
    ''' The four hjust and vjust boxes pass their text through unchanged; an empty box stores an
    ''' empty string.
    ''' </summary>
    Private Sub txt_Title_hjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.title_hjust = txt_Title_hjust.Text
        End If
    End Sub

    Private Sub txt_Title_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.title_vjust = txt_Title_vjust.Text
        End If
    End Sub

    Private Sub txt_label_hjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label_hjust = txt_label_hjust.Text
        End If
    End Sub

    Private Sub txt_label_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label_vjust = txt_label_vjust.Text
        End If
    End Sub
End Class
