' Edits the settings of a facet_grid_paginate object through a WPF property panel, mirroring each
' setting in a text box, check box or combo box. The Loaded handler copies every value from
' CurrentObject into the controls once, and fills the row and column pickers with the column names
' of the data set named by the parent's Data. After that, each control's change handler writes its
' value straight back to CurrentObject. Most handlers skip that write while firstLoad is True, so
' populating the controls does not echo values back. Helper menus and pickers only set text box
' contents and rely on the TextChanged handlers to store the result.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_facet_grid_paginate
    ''' <summary>
    ''' Must be assigned before the control loads, because Loaded dereferences it and its parent
    ''' without a null check.
    ''' </summary>
    Public CurrentObject As DataClass.facet_grid_paginate
    ''' <summary>
    ''' Stays True until the end of the first Loaded run; the Checked, Unchecked, TextChanged and
    ''' SelectionChanged guards read it to ignore events raised while the controls are being filled.
    ''' </summary>
    Dim firstLoad As Boolean = True
    ''' <summary>
    ''' WPF can raise Loaded more than once, for example when the panel is re-added to the visual
    ''' tree, so the firstLoad test keeps later loads from overwriting edits with stored values.
    ''' </summary>
    Private Sub prop_facet_grid_paginate_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' An empty Data name skips the search, which leaves both column pickers without items.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' When the matching data set has no column list, the loop stops without
                        ' filling the pickers.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim ls As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            ls.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' Both pickers share the same list instance, so they always offer
                        ' identical column names.
                        cb_Cols.ItemsSource = ls
                        cb_Rows.ItemsSource = ls
                        Exit For
                    End If
                Next
            End If
            txt_Cols.Text = CurrentObject.Cols
            txt_Rows.Text = CurrentObject.Rows

            txt_margins.Text = CurrentObject.margins
            ' The index order here must match cb_scales_SelectionChanged: fixed 0, free_x 1,
            ' free_y 2, free 3. A value outside these four leaves the selection unchanged.
            If CurrentObject.scales = "fixed" Then
                cb_scales.SelectedIndex = 0
            ElseIf CurrentObject.scales = "free_x" Then
                cb_scales.SelectedIndex = 1
            ElseIf CurrentObject.scales = "free_y" Then
                cb_scales.SelectedIndex = 2
            ElseIf CurrentObject.scales = "free" Then
                cb_scales.SelectedIndex = 3
            End If
            If CurrentObject.space = "fixed" Then
                cb_space.SelectedIndex = 0
            ElseIf CurrentObject.space = "free_x" Then
                cb_space.SelectedIndex = 1
            ElseIf CurrentObject.space = "free_y" Then
                cb_space.SelectedIndex = 2
            ElseIf CurrentObject.space = "free" Then
                cb_space.SelectedIndex = 3
            End If
            If CurrentObject.shrink = True Then
                cb_shrink.IsChecked = True
            Else
                cb_shrink.IsChecked = False
            End If
            txt_labeller.Text = CurrentObject.labeller
            If CurrentObject.as_table = True Then
                cb_as_table.IsChecked = True
            Else
                cb_as_table.IsChecked = False
            End If
            ' An empty switch maps to index 0, and the reverse mapping in
            ' cb_switch_SelectionChanged writes an empty string back.
            If CurrentObject.switch = "" Then
                cb_switch.SelectedIndex = 0
            ElseIf CurrentObject.switch = "x" Then
                cb_switch.SelectedIndex = 1
            ElseIf CurrentObject.switch = "y" Then
                cb_switch.SelectedIndex = 2
            ElseIf CurrentObject.switch = "both" Then
                cb_switch.SelectedIndex = 3
            End If
            If CurrentObject.drop = True Then
                cb_drop.IsChecked = True
            Else
                cb_drop.IsChecked = False
            End If
            txt_ncol.Text = CurrentObject.ncol
            txt_nrow.Text = CurrentObject.nrow
            txt_page.Text = CurrentObject.page
            If CurrentObject.byrow = True Then
                cb_byrow.IsChecked = True
            Else
                cb_byrow.IsChecked = False
            End If

            ' Cleared only after every control is set, so the guarded handlers begin writing to
            ' CurrentObject from here on.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike most handlers, this one has no firstLoad guard, so it also runs during loading; it
    ''' then stores back the value that was just read. The same holds for nrow, page, and the
    ''' scales, space and switch pickers.
    ''' </summary>
    Private Sub txt_ncol_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ncol = txt_ncol.Text
    End Sub

    Private Sub txt_nrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.nrow = txt_nrow.Text
    End Sub

    Private Sub txt_page_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.page = txt_page.Text
    End Sub

    Private Sub cb_byrow_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.byrow = True
        End If
    End Sub

    Private Sub cb_byrow_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.byrow = False
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter reruns the plot through the main window's plot definition, using the same
    ''' handler as its run button.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_Rows_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.Rows = txt_Rows.Text
        End If
    End Sub

    Private Sub txt_Cols_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.Cols = txt_Cols.Text
        End If
    End Sub

    ''' <summary>
    ''' Choosing a column while Right Shift is held appends it to the existing text with " + "; for
    ''' example, "a" plus "b" gives "a + b". Without Right Shift, the choice replaces the text. The
    ''' TextChanged handler then stores the result in Rows.
    ''' </summary>
    Private Sub cb_Rows_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Rows.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Rows.Text = txt_Rows.Text & " + " & cb_Rows.SelectedItem
                Else
                    txt_Rows.Text = cb_Rows.SelectedItem
                End If
                ' Resetting to -1 lets the same column be picked again. The SelectionChanged event
                ' this raises is ignored by the index test above.
                cb_Rows.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub cb_Cols_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Cols.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Cols.Text = txt_Cols.Text & " + " & cb_Cols.SelectedItem
                Else
                    txt_Cols.Text = cb_Cols.SelectedItem
                End If
                cb_Cols.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_margins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.margins = txt_margins.Text
        End If
    End Sub

    ''' <summary>
    ''' The menu item's Tag chooses a preset margins expression, and any other tag leaves the text
    ''' unchanged. Tag 3 gives the quoted column "Col_1", and tag 4 gives c("Col_1","Col_2").
    ''' Storing happens through txt_margins_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        If sender.Tag = "1" Then
            txt_margins.Text = "FALSE"
        ElseIf sender.Tag = "2" Then
            txt_margins.Text = "TRUE"
        ElseIf sender.Tag = "3" Then
            txt_margins.Text = Chr(34) + "Col_1" + Chr(34)
        ElseIf sender.Tag = "4" Then
            txt_margins.Text = "c(" + Chr(34) + "Col_1" + Chr(34) + "," + Chr(34) + "Col_2" + Chr(34) + ")"
        End If
    End Sub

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

    Private Sub cb_space_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_space.SelectedIndex = 0 Then
            CurrentObject.space = "fixed"
        ElseIf cb_space.SelectedIndex = 1 Then
            CurrentObject.space = "free_x"
        ElseIf cb_space.SelectedIndex = 2 Then
            CurrentObject.space = "free_y"
        ElseIf cb_space.SelectedIndex = 3 Then
            CurrentObject.space = "free"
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
    ''' The menu item's Tag text is used as the labeller value, and txt_labeller_TextChanged stores
    ''' it.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_labeller.Text = sender.Tag
    End Sub

    Private Sub cb_switch_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_switch.SelectedIndex = 0 Then
            CurrentObject.switch = ""
        ElseIf cb_switch.SelectedIndex = 1 Then
            CurrentObject.switch = "x"
        ElseIf cb_switch.SelectedIndex = 2 Then
            CurrentObject.switch = "y"
        ElseIf cb_switch.SelectedIndex = 3 Then
            CurrentObject.switch = "both"
        End If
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

    Private Sub cb_as_table_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.as_table = True
        End If
    End Sub

    Private Sub cb_as_table_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.as_table = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the cut dialog modally, seeded with the current Rows text. The text is replaced by the
    ''' dialog's generated code only when the dialog reports isApply.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim win As New win_CutDiscreteData
        win.Col = txt_Rows.Text
        win.ShowDialog()
        If win.isApply Then
            txt_Rows.Text = win.Rcode
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as the Rows version but for Cols, so the result reaches
    ''' CurrentObject.Cols through txt_Cols_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        Dim win As New win_CutDiscreteData
        win.Col = txt_Cols.Text
        win.ShowDialog()
        If win.isApply Then
            txt_Cols.Text = win.Rcode
        End If
    End Sub
End Class
