' Edits the facetting settings of one DataClass.facet_wrap through a WPF panel. The Loaded handler
' copies CurrentObject's values into the controls once, and each control's change handler writes
' its value back to that same object. The firstLoad flag is shared by these handlers: most of them
' ignore changes until the initial copy is finished, so filling the controls does not write to the
' object. CurrentObject must be assigned before the panel first loads. Combo boxes map a fixed
' index order to the string codes stored on the object.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_facet_wrap
    Public CurrentObject As DataClass.facet_wrap


    ''' <summary>
    ''' Stays True until the end of the first Loaded pass. Handlers that test it skip writing back
    ''' while the controls are being filled.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_facet_wrap_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again, for example when the panel is shown again. The guard makes the
        ' control setup run only once.
        If firstLoad Then

            ' Offers the column names of the data set whose Name equals the parent's Data. If no
            ' data set matches, or that data set has no Columns, cb_facets keeps no item source.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim l As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            l.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        cb_facets.ItemsSource = l
                        Exit For
                    End If

                Next
            End If


            txt_facets.Text = CurrentObject.facets
            txt_ncol.Text = CurrentObject.nCol
            txt_nrow.Text = CurrentObject.nRow

            'setup scales
            If CurrentObject.scales = "fixed" Then
                cb_scales.SelectedIndex = 0
            ElseIf CurrentObject.scales = "free_x" Then
                cb_scales.SelectedIndex = 1
            ElseIf CurrentObject.scales = "free_y" Then
                cb_scales.SelectedIndex = 2
            ElseIf CurrentObject.scales = "free" Then
                cb_scales.SelectedIndex = 3
            End If

            'setup shrink
            If CurrentObject.shrink Then
                cb_shrink.IsChecked = True
            Else
                cb_shrink.IsChecked = False
            End If

            txt_labeller.Text = CurrentObject.labeller

            'setup as table
            If CurrentObject.as_table Then
                cb_as_table.IsChecked = True
            Else
                cb_as_table.IsChecked = False
            End If

            'setup drop
            If CurrentObject.drop Then
                cb_drop.IsChecked = True
            Else
                cb_drop.IsChecked = False
            End If

            'setup dir
            If CurrentObject.dir = "h" Then
                cb_dir.SelectedIndex = 0
            ElseIf CurrentObject.dir = "v" Then
                cb_dir.SelectedIndex = 1
            End If

            'setup strip position
            If CurrentObject.strip_position = "top" Then
                cb_strip_position.SelectedIndex = 0
            ElseIf CurrentObject.strip_position = "bottom" Then
                cb_strip_position.SelectedIndex = 1
            ElseIf CurrentObject.strip_position = "left" Then
                cb_strip_position.SelectedIndex = 2
            ElseIf CurrentObject.strip_position = "right" Then
                cb_strip_position.SelectedIndex = 3
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter runs the plot through the main window's plot definition, the same as its
        ' run button.
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This handler does not check firstLoad, so selecting an index during loading writes back the
    ''' string that was just read.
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
        If Not firstLoad Then CurrentObject.shrink = True
    End Sub

    Private Sub cb_shrink_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.shrink = False
    End Sub

    Private Sub txt_labeller_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.labeller = txt_labeller.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The chosen menu item's Tag becomes the labeller text. txt_labeller_TextChanged then
        ' stores it on CurrentObject.
        txt_labeller.Text = sender.Tag
    End Sub

    Private Sub cb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.drop = False
    End Sub

    Private Sub cb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.drop = True
    End Sub

    Private Sub cb_as_table_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.as_table = True
    End Sub

    Private Sub cb_as_table_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.as_table = False
    End Sub

    Private Sub txt_facets_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.facets = txt_facets.Text
    End Sub


    Private Sub cb_facets_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            ' With Right Shift held, the column is appended as " + column". For example, "a" plus
            ' column b gives "a + b". Otherwise the text is replaced by the column. Either change
            ' reaches CurrentObject through txt_facets_TextChanged.
            If cb_facets.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_facets.Text = txt_facets.Text + " + " & cb_facets.SelectedItem
                Else
                    txt_facets.Text = cb_facets.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked again. The handler fires
                ' again for this change, but the index check above skips it.
                cb_facets.SelectedIndex = -1
            End If
        End If
    End Sub


    Private Sub txt_ncol_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.nCol = txt_ncol.Text
    End Sub

    Private Sub txt_nrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.nRow = txt_nrow.Text
    End Sub

    ''' <summary>
    ''' Like the scales handler, this runs without the firstLoad check. Index 0 means "h" and index
    ''' 1 means "v".
    ''' </summary>
    Private Sub cb_dir_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_dir.SelectedIndex = 0 Then
            CurrentObject.dir = "h"
        ElseIf cb_dir.SelectedIndex = 1 Then
            CurrentObject.dir = "v"
        End If
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Opens win_CutDiscreteData as a modal dialog, starting from the current facet text. Only
        ' when its isApply is set does the returned Rcode replace that text.
        Dim w As New win_CutDiscreteData
        w.Col = txt_facets.Text
        w.ShowDialog()
        If w.isApply Then
            txt_facets.Text = w.Rcode()
        End If
    End Sub

    Private Sub cb_strip_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            ' Index order top, bottom, left, right must match the Loaded setup and the combo box
            ' items.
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
End Class
