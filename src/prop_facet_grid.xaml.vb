' Property panel that edits the facet_grid held in CurrentObject. On the first Loaded event it
' fills both column pickers from the dataset whose Name matches the parent's Data, then copies
' each stored setting into its control. While that runs, firstLoad stays True, so the text and
' check handlers do not write back. After loading, every control's change handler writes its value
' straight back to CurrentObject. The column pickers only insert a name into the Rows or Cols
' text; that text's own handler then stores it.
Option Explicit On


Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports WPFToolkit.Extended

Public Class prop_facet_grid
    ''' <summary>
    ''' Must be assigned before the panel raises Loaded, because every handler reads or writes it
    ''' with no Nothing check.
    ''' </summary>
    Public CurrentObject As DataClass.facet_grid
    ''' <summary>
    ''' Stays True until Loaded has filled every control. This makes population run once even if
    ''' Loaded fires again, and blocks the guarded write-back handlers meanwhile.
    ''' </summary>
    Private firstLoad As Boolean = True

    Private Sub prop_facet_grid_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            ' An empty Data name skips the lookup and leaves both pickers without items.
            If CurrentObject.parent.Data <> "" Then
                ' Linear search in which the first dataset with a matching Name wins. A match
                ' whose Columns is Nothing ends the search with the pickers left empty.
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For

                        ' The column names are copied into one new list, which both pickers then
                        ' share as their source.
                        Dim index_retrv As New List(Of String)
                        For j_index As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            index_retrv.Add(My.Application.lst_DataSets.Item(i).Columns(j_index))
                        Next

                        Me.cb_Cols.ItemsSource = index_retrv
                        Me.cb_Rows.ItemsSource = index_retrv
                        Exit For
                    End If
                Next
            End If

            Me.txt_Cols.Text = CurrentObject.Cols
            Me.txt_Rows.Text = CurrentObject.Rows
            Me.txt_margins.Text = CurrentObject.margins

            ' A value outside these four strings leaves the combo box's selection as it was. The
            ' space and switch blocks below behave the same way.
            If CurrentObject.scales = "fixed" Then
                Me.cb_scales.SelectedIndex = 0
            ElseIf CurrentObject.scales = "free_x" Then
                Me.cb_scales.SelectedIndex = 1
            ElseIf CurrentObject.scales = "free_y" Then
                Me.cb_scales.SelectedIndex = 2
            ElseIf CurrentObject.scales = "free" Then
                Me.cb_scales.SelectedIndex = 3
            End If

            If CurrentObject.space = "fixed" Then
                Me.cb_space.SelectedIndex = 0
            ElseIf CurrentObject.space = "free_x" Then
                Me.cb_space.SelectedIndex = 1
            ElseIf CurrentObject.space = "free_y" Then
                Me.cb_space.SelectedIndex = 2
            ElseIf CurrentObject.space = "free" Then
                Me.cb_space.SelectedIndex = 3
            End If

            If CurrentObject.shrink Then
                Me.cb_shrink.IsChecked = True
            Else
                Me.cb_shrink.IsChecked = False
            End If

            Me.txt_labeller.Text = CurrentObject.labeller

            If CurrentObject.as_table Then
                Me.cb_as_table.IsChecked = True
            Else
                Me.cb_as_table.IsChecked = False
            End If

            ' An empty switch string maps to index 0, so "no switch" is the first entry.
            If CurrentObject.switch = "" Then
                Me.cb_switch.SelectedIndex = 0
            ElseIf CurrentObject.switch = "x" Then
                Me.cb_switch.SelectedIndex = 1
            ElseIf CurrentObject.switch = "y" Then
                Me.cb_switch.SelectedIndex = 2
            ElseIf CurrentObject.switch = "both" Then
                Me.cb_switch.SelectedIndex = 3
            End If

            If CurrentObject.drop Then
                Me.cb_drop.IsChecked = True
            Else
                Me.cb_drop.IsChecked = False
            End If

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition, as a Run button
    ''' click with no sender or arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_Rows_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.Rows = Me.txt_Rows.Text
    End Sub

    Private Sub txt_Cols_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.Cols = Me.txt_Cols.Text
    End Sub

    ''' <summary>
    ''' Picking a column replaces the Rows text, or appends to it while Right Shift is held. For
    ''' example, "a" followed by a shift-pick of "b" gives "a + b". Resetting the index to -1 raises
    ''' this handler again, and the &gt; -1 test ignores that call. The reset also lets the same
    ''' column be picked twice.
    ''' </summary>
    Private Sub cb_Rows_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If Me.cb_Rows.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                Me.txt_Rows.Text = Me.txt_Rows.Text + " + " & Me.cb_Rows.SelectedItem
            Else
                Me.txt_Rows.Text = Me.cb_Rows.SelectedItem
            End If
            Me.cb_Rows.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Same replace-or-append behaviour as the Rows picker, applied to the Cols text.
    ''' </summary>
    Private Sub cb_Cols_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If Me.cb_Cols.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                Me.txt_Cols.Text = Me.txt_Cols.Text + " + " & Me.cb_Cols.SelectedItem
            Else
                Me.txt_Cols.Text = Me.cb_Cols.SelectedItem
            End If
            Me.cb_Cols.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_margins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.margins = Me.txt_margins.Text
    End Sub

    ''' <summary>
    ''' Each menu item's Tag, read late-bound as a string, selects a preset margins expression. Any
    ''' other Tag changes nothing. Setting the Text routes the value through txt_margins_TextChanged
    ''' into CurrentObject.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        If sender.Tag = "1" Then
            Me.txt_margins.Text = "FALSE"
        ElseIf sender.Tag = "2" Then
            Me.txt_margins.Text = "TRUE"
        ElseIf sender.Tag = "3" Then
            Me.txt_margins.Text = """Col_1"""
        ElseIf sender.Tag = "4" Then
            Me.txt_margins.Text = "c(""Col_1"",""Col_2"")"
        End If
    End Sub

    ''' <summary>
    ''' Index-to-string mapping matching the one in Loaded. This handler has no firstLoad guard, so
    ''' during loading it writes back the same string the index was chosen from. An index of -1
    ''' leaves the stored value untouched.
    ''' </summary>
    Private Sub cb_scales_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_scales.SelectedIndex = 0 Then
            CurrentObject.scales = "fixed"
        ElseIf Me.cb_scales.SelectedIndex = 1 Then
            CurrentObject.scales = "free_x"
        ElseIf Me.cb_scales.SelectedIndex = 2 Then
            CurrentObject.scales = "free_y"
        ElseIf Me.cb_scales.SelectedIndex = 3 Then
            CurrentObject.scales = "free"
        End If
    End Sub

    ''' <summary>
    ''' Same mapping and unguarded behaviour as the scales handler, applied to space.
    ''' </summary>
    Private Sub cb_space_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_space.SelectedIndex = 0 Then
            CurrentObject.space = "fixed"
        ElseIf Me.cb_space.SelectedIndex = 1 Then
            CurrentObject.space = "free_x"
        ElseIf Me.cb_space.SelectedIndex = 2 Then
            CurrentObject.space = "free_y"
        ElseIf Me.cb_space.SelectedIndex = 3 Then
            CurrentObject.space = "free"
        End If
    End Sub

    Private Sub cb_shrink_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.shrink = True
    End Sub

    Private Sub cb_shrink_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.shrink = False
    End Sub

    Private Sub txt_labeller_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.labeller = Me.txt_labeller.Text
    End Sub

    ''' <summary>
    ''' The clicked item's Tag becomes the labeller text verbatim, and the TextChanged handler then
    ''' stores it.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Me.txt_labeller.Text = sender.Tag
    End Sub

    ''' <summary>
    ''' Index 0 stores an empty string, the value Loaded maps back to index 0.
    ''' </summary>
    Private Sub cb_switch_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_switch.SelectedIndex = 0 Then
            CurrentObject.switch = ""
        ElseIf Me.cb_switch.SelectedIndex = 1 Then
            CurrentObject.switch = "x"
        ElseIf Me.cb_switch.SelectedIndex = 2 Then
            CurrentObject.switch = "y"
        ElseIf Me.cb_switch.SelectedIndex = 3 Then
            CurrentObject.switch = "both"
        End If
    End Sub

    Private Sub cb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.drop = False
    End Sub

    Private Sub cb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.drop = True
    End Sub

    Private Sub cb_as_table_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.as_table = True
    End Sub

    Private Sub cb_as_table_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.as_table = False
    End Sub

    ''' <summary>
    ''' Opens the cut dialog modally, seeded with the current Rows text. The dialog's Rcode replaces
    ''' that text only when isApply is set after the dialog closes.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim win As New win_CutDiscreteData
        win.Col = Me.txt_Rows.Text
        win.ShowDialog()
        If win.isApply Then
            Me.txt_Rows.Text = win.Rcode
        End If
    End Sub

    ''' <summary>
    ''' Same dialog round-trip as for Rows, applied to the Cols text.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        Dim win As New win_CutDiscreteData
        win.Col = Me.txt_Cols.Text
        win.ShowDialog()
        If win.isApply Then
            Me.txt_Cols.Text = win.Rcode
        End If
    End Sub
End Class
