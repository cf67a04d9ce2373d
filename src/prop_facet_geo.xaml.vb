''' <summary>
''' A WPF property panel that shows and edits the settings of a DataClass.facet_geo object held in
''' CurrentObject. The Loaded handler runs its body once: it fills cb_facets with the column names
''' of the application dataset whose Name equals CurrentObject.parent.Data, then copies every stored
''' setting into the matching control. After that, the change handlers write each edit straight back
''' into CurrentObject. Many of them check firstLoad so that events raised while Loaded fills the
''' controls do not write values back. Menu items and dialogs only set control text, and the
''' TextChanged handlers then store it.
''' </summary>
Public Class prop_facet_geo
    ''' <summary>
    ''' Must be assigned before the panel loads, because the Loaded handler reads it and its parent
    ''' at once.
    ''' </summary>
    Public CurrentObject As DataClass.facet_geo
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so a later Loaded event does not reload the
    ''' controls.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_facet_geo_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' Only the first dataset whose Name matches is used; with no match, or no Columns,
            ' cb_facets keeps no items.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.MyWpfExtension.Application.lst_DataSets.Count - 1
                    If My.MyWpfExtension.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.MyWpfExtension.Application.lst_DataSets(i).Columns) = True Then Exit For
                        Dim lst As New List(Of String)
                        For j = 0 To My.MyWpfExtension.Application.lst_DataSets(i).Columns.Count - 1
                            lst.Add(My.MyWpfExtension.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_facets.ItemsSource = lst
                        Exit For

                    End If
                Next
            End If
            txt_facets.Text = CurrentObject.facets
            txt_grid.Text = CurrentObject.grid
            txt_label.Text = CurrentObject.label
            ' Maps the scale text to an item index: fixed 0, free_x 1, free_y 2, free 3. Any other
            ' text leaves the selection unchanged. cb_scales_SelectionChanged uses the same order,
            ' so both must follow the item order of the combo box.
            If CurrentObject.scales = "fixed" Then
                cb_scales.SelectedIndex = 0
            ElseIf CurrentObject.scales = "free_x" Then
                cb_scales.SelectedIndex = 1
            ElseIf CurrentObject.scales = "free_y" Then
                cb_scales.SelectedIndex = 2
            ElseIf CurrentObject.scales = "free" Then
                cb_scales.SelectedIndex = 3
            End If
            ' Setting IsChecked raises Checked or Unchecked, and those handlers skip the write
            ' because firstLoad is still True.
            If CurrentObject.shrink = True Then
                cb_shrink.IsChecked = True
            Else
                cb_shrink.IsChecked = False
            End If
            txt_labeller.Text = CurrentObject.labeller
            If CurrentObject.drop = True Then
                cb_drop.IsChecked = True
            Else
                cb_drop.IsChecked = False
            End If
            If CurrentObject.move_axes = True Then
                cb_move_axes.IsChecked = True
            Else
                cb_move_axes.IsChecked = False
            End If
            ' Index order is top 0, bottom 1, left 2, right 3, the same as in
            ' cb_strip_position_SelectionChanged.
            If CurrentObject.strip_position = "top" Then
                cb_strip_position.SelectedIndex = 0
            ElseIf CurrentObject.strip_position = "bottom" Then
                cb_strip_position.SelectedIndex = 1
            ElseIf CurrentObject.strip_position = "left" Then
                cb_strip_position.SelectedIndex = 2
            ElseIf CurrentObject.strip_position = "right" Then
                cb_strip_position.SelectedIndex = 3
            End If

            ' Cleared only after every control is filled, so the guarded handlers start writing
            ' from here on.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' This handler has no firstLoad check, so the assignment in Loaded also passes through it and
    ''' writes back the value just read.
    ''' </summary>
    Private Sub txt_grid_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.grid = txt_grid.Text

    End Sub

    Private Sub txt_label_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label = txt_label.Text
    End Sub

    Private Sub cb_move_axes_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.move_axes = True
        End If

    End Sub

    Private Sub cb_move_axes_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.move_axes = False
        End If

    End Sub

    ''' <summary>
    ''' Wraps the menu item's Tag in double quotes, so a Tag of abc becomes "abc" with the quotes;
    ''' txt_grid_TextChanged then stores it.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_grid.Text = """" & sender.Tag & """"
    End Sub

    ''' <summary>
    ''' Enter starts a plot run through the main window's plot definition, calling its click handler
    ''' with Nothing for both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.MyWpfExtension.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Index -1 (no selection) leaves scales unchanged.
    ''' </summary>
    Private Sub cb_scales_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_scales.SelectedIndex = 0 Then
            CurrentObject.scales = "fixed"
        ElseIf cb_scales.SelectedIndex = 1 Then
            CurrentObject.scales = "free_x"
        ElseIf cb_scales.SelectedIndex = 2 Then
            CurrentObject.scales = "free_y"
        ElseIf cb_scales.SelectedIndex = 3 Then
            CurrentObject.scales = "free"
        End If
    End Sub

    Private Sub cb_shrink_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.shrink = True
        End If
    End Sub

    Private Sub cb_shrink_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.shrink = False
        End If
    End Sub

    Private Sub txt_labeller_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.labeller = txt_labeller.Text
        End If
    End Sub

    ''' <summary>
    ''' Unlike the grid menu, the Tag is used as it is, without quotes.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_labeller.Text = sender.Tag
    End Sub

    Private Sub cb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.drop = False
        End If
    End Sub

    Private Sub cb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.drop = True
        End If
    End Sub


    Private Sub txt_facets_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.facets = txt_facets.Text
        End If
    End Sub

    ''' <summary>
    ''' Picking a column replaces the facets text, or appends it when right Shift is held. For
    ''' example, with "a" in the box, a Shift-pick of b gives "a + b". Resetting the index to -1
    ''' raises this event again, which the &gt; -1 check ignores, and lets the same column be picked
    ''' again.
    ''' </summary>
    Private Sub cb_facets_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_facets.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_facets.Text = txt_facets.Text & " + " & cb_facets.SelectedItem
                Else
                    txt_facets.Text = cb_facets.SelectedItem
                End If
                cb_facets.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the current facets text to the cut dialog as Col; the text is replaced by win.Rcode()
    ''' only when the dialog sets isApply.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim win As New win_CutDiscreteData()
        win.Col = txt_facets.Text
        win.ShowDialog()
        If win.isApply = True Then
            txt_facets.Text = win.Rcode()
        End If
    End Sub

    ''' <summary>
    ''' Any index outside 0 to 3 leaves strip_position unchanged.
    ''' </summary>
    Private Sub cb_strip_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_strip_position.SelectedIndex = 0 Then
                CurrentObject.strip_position = "top"
            ElseIf cb_strip_position.SelectedIndex = 1 Then
                CurrentObject.strip_position = "bottom"
            ElseIf cb_strip_position.SelectedIndex = 2 Then
                CurrentObject.strip_position = "left"
            ElseIf cb_strip_position.SelectedIndex = 3 Then
                CurrentObject.strip_position = "right"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid text is replaced by the dialog's generated code only when IsApply is True.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        Dim win As New win_Geofacet_definition()
        win.ShowDialog()
        If win.IsApply = True Then
            txt_grid.Text = win.GetGridCode()
        End If
    End Sub

    ''' <summary>
    ''' Stores the word code wrapped in double quotes.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_label.Text = """code"""
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_label.Text = """name"""
    End Sub
End Class
