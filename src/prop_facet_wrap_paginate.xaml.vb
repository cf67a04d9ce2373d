' A property panel that shows the settings of a facet_wrap_paginate object in WPF controls and
' writes edits back to that object. On the first Loaded event it fills cb_facets with the column
' names of the dataset whose Name equals the parent's Data. It then copies each stored value into
' its control, turning strings such as "free_x" or "h" into combo indexes. Handlers guarded by
' firstLoad ignore the events that this loading raises. The combo handlers for scales, switch and
' dir, and the page handler, write without that guard.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Xaml
Partial Public Class prop_facet_wrap_paginate
    Inherits System.Windows.Controls.UserControl
    ''' <summary>
    ''' Must be assigned before the control loads, because Loaded and every handler use it with no
    ''' null check.
    ''' </summary>
    Public CurrentObject As DataClass.facet_wrap_paginate
    ''' <summary>
    ''' Stays True while Loaded copies values into the controls, so guarded handlers don't echo them
    ''' back. Once False, a later Loaded event (for example after the control is re-added to the
    ''' tree) doesn't repopulate the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_facet_wrap_paginate_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then

            ' When the parent names no dataset, cb_facets keeps no items and only the stored
            ' values are loaded.
            If CurrentObject.parent.Data <> "" Then
                'Add list of variables to cb_facets
                For c As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(c).Name = CurrentObject.parent.Data Then
                        ' Only the first dataset with a matching name is used. If it has no
                        ' Columns, the search stops and the list stays empty.
                        If IsNothing(My.Application.lst_DataSets.Item(c).Columns) = True Then
                            Exit For
                        End If
                        Dim a As New List(Of String)
                        For h As Integer = 0 To My.Application.lst_DataSets.Item(c).Columns.Count - 1
                            a.Add(My.Application.lst_DataSets.Item(c).Columns(h))
                        Next
                        ' Column names are copied into a new list in their original order, and
                        ' that list becomes the combo's items.
                        cb_facets.ItemsSource = a
                        Exit For
                    End If
                Next
            End If
            'Load data in CurrentObject to UI
            txt_facets.Text = CurrentObject.facets
            txt_ncol.Text = CurrentObject.nCol
            txt_nrow.Text = CurrentObject.nRow
            ' A value other than the four known strings leaves the selection as it was. Setting
            ' SelectedIndex raises cb_scales_SelectionChanged, which has no firstLoad guard, so
            ' the same string is written straight back.
            If CurrentObject.scales = "fixed" Then
                cb_scales.SelectedIndex = 0
            ElseIf CurrentObject.scales = "free_x" Then
                cb_scales.SelectedIndex = 1
            ElseIf CurrentObject.scales = "free_y" Then
                cb_scales.SelectedIndex = 2
            ElseIf CurrentObject.scales = "free" Then
                cb_scales.SelectedIndex = 3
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

            ' An empty switch maps to index 0, "x" to 1 and "y" to 2, the reverse of
            ' cb_switch_SelectionChanged.
            If CurrentObject.switch = "" Then
                cb_switch.SelectedIndex = 0
            ElseIf CurrentObject.switch = "x" Then
                cb_switch.SelectedIndex = 1
            ElseIf CurrentObject.switch = "y" Then
                cb_switch.SelectedIndex = 2
            End If

            If CurrentObject.drop = True Then
                cb_drop.IsChecked = True
            Else
                cb_drop.IsChecked = False
            End If

            If CurrentObject.dir = "h" Then
                cb_dir.SelectedIndex = 0
            ElseIf CurrentObject.dir = "v" Then
                cb_dir.SelectedIndex = 1
            End If

            If CurrentObject.strip_position = "top" Then
                cb_strip_position.SelectedIndex = 0
            ElseIf CurrentObject.strip_position = "bottom" Then
                cb_strip_position.SelectedIndex = 1
            ElseIf CurrentObject.strip_position = "left" Then
                cb_strip_position.SelectedIndex = 2
            ElseIf CurrentObject.strip_position = "right" Then
                cb_strip_position.SelectedIndex = 3
            End If

            ' txt_page_TextChanged is unguarded, so this assignment immediately stores the same
            ' text back into page.
            txt_page.Text = CurrentObject.page
            ' Cleared only after every control is filled, so that from here on user edits reach
            ' CurrentObject.
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition, passing Nothing for
    ''' both event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            'run plot
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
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

    Private Sub cb_shrink_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.shrink = True
        End If
    End Sub

    Private Sub cb_shrink_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.shrink = False
        End If
    End Sub

    Private Sub txt_labeller_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.labeller = txt_labeller.Text
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Each menu item carries a labeller value in its Tag. Setting Text raises
        ' txt_labeller_TextChanged, which stores the value once loading is done.
        txt_labeller.Text = sender.Tag
    End Sub

    Private Sub cb_switch_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_switch.SelectedIndex = 0 Then
            CurrentObject.switch = ""
        ElseIf cb_switch.SelectedIndex = 1 Then
            CurrentObject.switch = "x"

        ElseIf cb_switch.SelectedIndex = 2 Then
            CurrentObject.switch = "y"
        End If
    End Sub

    Private Sub cb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = False
        End If
    End Sub

    Private Sub cb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = True
        End If
    End Sub

    Private Sub cb_as_table_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.as_table = True
        End If
    End Sub

    Private Sub cb_as_table_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.as_table = False
        End If
    End Sub

    Private Sub txt_facets_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.facets = txt_facets.Text
        End If
    End Sub

    Private Sub cb_facets_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' With Right Shift held, the picked column is appended, so "a" then "b" gives "a + b";
        ' otherwise it replaces the text. Resetting SelectedIndex to -1 raises this event again,
        ' which the > -1 test ignores, and lets the same column be picked twice.
        If firstLoad = False AndAlso cb_facets.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_facets.Text &= " + " & cb_facets.SelectedItem
            Else
                txt_facets.Text = cb_facets.SelectedItem
            End If
            cb_facets.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_ncol_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' The text is assigned as typed; no parsing or range check happens in this handler.
            CurrentObject.nCol = txt_ncol.Text
        End If
    End Sub

    Private Sub txt_nrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.nRow = txt_nrow.Text
        End If
    End Sub

    Private Sub cb_dir_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_dir.SelectedIndex = 0 Then
            CurrentObject.dir = "h"
        ElseIf cb_dir.SelectedIndex = 1 Then
            CurrentObject.dir = "v"
        End If
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' The dialog receives the current facets text as Col. Only when isApply is True does Rcode
        ' replace the text, which then reaches facets through txt_facets_TextChanged.
        Dim win As New win_CutDiscreteData
        win.Col = txt_facets.Text
        win.ShowDialog()
        If win.isApply = True Then
            txt_facets.Text = win.Rcode
        End If
    End Sub

    Private Sub cb_strip_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' This is the only combo handler guarded by firstLoad, so the index set during Loaded is
        ' not written back.
        If firstLoad = False Then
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

    Private Sub txt_page_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' No firstLoad guard, so page is also written while Loaded fills the text box.
        CurrentObject.page = txt_page.Text
    End Sub
End Class
