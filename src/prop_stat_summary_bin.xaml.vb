' Code-behind for a WPF property panel that shows and edits one stat_summary_bin object held in
' CurrentObject. The Loaded handler copies the object's fields into the controls and fills the
' dataset and column pickers from My.Application.lst_DataSets. It then clears firstLoad, and only
' after that do the TextChanged handlers write text back to the object. The dataset and column
' combo boxes work as one-shot pickers: each pushes its choice into a text box and then resets to
' no selection. Menu items fill the fun_* text boxes from their Tag, and that text reaches the
' object through the same TextChanged path.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_summary_bin
    Public Property CurrentObject As DataClass.stat_summary_bin

    ''' <summary>
    ''' Guards the initial fill. While it is True, the TextChanged handlers ignore the text being
    ''' loaded into their boxes. Once it is False, a later Loaded event skips the whole fill, so
    ''' edits made since are not overwritten.
    ''' </summary>
    Public firstLoad As Boolean = True
    Private Sub prop_stat_summary_bin_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' CurrentObject must be set before the panel loads, because every line of this block
            ' reads from it.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()
            ' Dataset names for cb_Data, kept in lst_DataSets order.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The parent's dataset columns are loaded first, and the next block replaces them when
            ' the object names its own dataset, so the object's own Data wins. For example, parent
            ' Data df1 with columns a and b, and object Data df2 with column c, leaves both
            ' pickers listing only c. If no dataset matches, or its Columns is Nothing, the
            ' earlier list stays.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim s As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            s.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = s
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = s
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim s As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            s.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = s
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = s
                        Exit For
                    End If
                Next
            End If
            txt_fun_args.Text = CurrentObject.fun_args
            txt_fun_y.Text = CurrentObject.fun_y
            txt_fun_ymax.Text = CurrentObject.fun_ymax
            txt_fun_ymin.Text = CurrentObject.fun_ymin
            txt_fun_data.Text = CurrentObject.fun_data

            ' Setting IsChecked can raise the Checked or Unchecked handler, which writes the same
            ' value back to the object, since those handlers do not look at firstLoad.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            '----------------------------------
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            '-----------------------------------
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' From here on, edits in the text boxes flow into CurrentObject.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Tag is read late-bound from the clicked menu item. Assigning it fires
    ''' txt_fun_data_TextChanged, which stores the text in fun_data.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_fun_data.Text = sender.Tag
    End Sub

    Private Sub txt_fun_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun_y = txt_fun_y.Text
        End If
    End Sub

    Private Sub txt_fun_ymin_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun_ymin = txt_fun_ymin.Text
        End If
    End Sub

    Private Sub txt_fun_ymax_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun_ymax = txt_fun_ymax.Text
        End If
    End Sub

    Private Sub txt_fun_args_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun_args = txt_fun_args.Text
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_fun_y.Text = sender.Tag
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_fun_ymin.Text = sender.Tag
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_fun_ymax.Text = sender.Tag
    End Sub


    ''' <summary>
    ''' Pressing Enter in the dataset box runs the plot through the main window's plot definition,
    ''' calling its button handler with no sender or event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset name copies it into txt_Data, reloads both column pickers from that
    ''' dataset's Columns and refreshes the stat/geom control. The selection is then reset to -1 so
    ''' the same name can be picked again. That reset re-enters this handler, where the
    ''' SelectedIndex &gt; -1 test turns it into a no-op.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem
            Dim s As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    ' A dataset without Columns leaves the column pickers unchanged, though the
                    ' selection is still reset below.
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                    For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        s.Add(My.Application.lst_DataSets(i).Columns(k))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = s
                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = s
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_X.SelectedIndex > -1 Then
            ' Holding the right Shift key appends the chosen column to the existing text instead
            ' of replacing it; for example, text a with column b chosen becomes ab.
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            ' Resetting lets the same column be chosen again, and the re-entry this causes is
            ' ignored by the index test.
            cb_X.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Works the same way as the cb_X picker, but for the y text box.
        If firstLoad = False AndAlso cb_y.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_y.Text = txt_y.Text & cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Unlike the text boxes, the check box handlers write to the object even during the first
    ''' load.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Indexes 0, 1 and 2 map to NA, FALSE and TRUE, the reverse of the mapping in the Loaded
    ''' handler. Any other index, such as -1, leaves show_legend unchanged.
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
    ''' Receives text both from typing and from MenuItem_Click.
    ''' </summary>
    Private Sub txt_fun_data_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun_data = txt_fun_data.Text
        End If
    End Sub
End Class
