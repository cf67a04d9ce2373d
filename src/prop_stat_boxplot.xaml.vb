' Edits a boxplot stat object through a property panel. On first load it copies the object's
' fields into the controls and fills the dataset and column pickers from the application's dataset
' list; after that, each change handler writes the edited value back to CurrentObject. The
' firstLoad flag separates the two phases, so that filling text and combo controls does not write
' back into the object. The combo boxes act as one-shot pickers that copy their item into a text
' box and then reset. CurrentObject must be assigned before Loaded fires, because Loaded reads it
' without a check.
Imports System.Windows.Input
Imports WPFExtensions

Public Class prop_stat_boxplot
    Public Property CurrentObject As DataClass.stat_boxplot

    ''' <summary>
    ''' Stays True until Loaded finishes its one-time fill. Guarded handlers skip their writes while
    ''' it is True, and any later Loaded event does nothing.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_boxplot_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim mylist As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                mylist.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = mylist

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            'update the listing of the variables in the cb_X, cb_y
            If CurrentObject.parent.Data <> "" Then
                ' Column lists come from the parent's dataset first. If the stat has its own Data,
                ' the block below replaces these lists, so the stat's own dataset wins. An empty
                ' name skips the search.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset with no Columns ends the search and leaves the
                        ' pickers as they were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim idx As New List(Of String)
                        For p As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            idx.Add(My.Application.lst_DataSets(i).Columns(p))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = idx
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = idx
                        Exit For
                    End If
                Next
            End If
            ' Same lookup for the stat's own dataset, overriding any columns taken from the
            ' parent.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim idx As New List(Of String)
                        For p As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            idx.Add(My.Application.lst_DataSets(i).Columns(p))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = idx
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = idx
                        Exit For
                    End If
                Next
            End If

            txt_coef.Text = CurrentObject.coef

            ' The checkbox handlers are not guarded by firstLoad, so setting IsChecked here fires
            ' them and writes the same value back to the object.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Any value other than "NA", "FALSE" or "TRUE" leaves the combo at its current
            ' selection.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so the guarded handlers start writing
            ' from here on.
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' The coefficient is stored as raw text, with no numeric check.
    ''' </summary>
    Private Sub txt_coef_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.coef = txt_coef.Text
        End If
    End Sub
    ''' <summary>
    ''' Pressing Enter in the data box triggers the main window's plot run, as if the run button
    ''' were clicked.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Return Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Picking a dataset copies its name into the data box, reloads both column pickers and
    ''' refreshes the geom panel. Resetting the selection to -1 at the end fires this handler again,
    ''' and the &gt; -1 check skips that call.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                ' If no dataset has the picked name, the column pickers keep their previous lists.
                Dim idx As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            idx.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = idx
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = idx

                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_X_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub
    Private Sub cb_X_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding right Shift appends the picked column instead of replacing the text. For
                ' example, "a" plus a picked "b" gives "ab". The text change then reaches
                ' CurrentObject.x through txt_X_TextChanged.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Resetting lets the same column be picked again. The re-entrant call with index
                ' -1 is ignored.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_y_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    Private Sub cb_y_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                ' Same append-or-replace rule as the x picker; the result reaches CurrentObject.y
                ' through txt_y_TextChanged.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unguarded, so this also runs while Loaded sets the checkbox.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Maps index 0, 1, 2 to "NA", "FALSE", "TRUE", the reverse of the mapping in Loaded. Index -1
    ''' leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub
    ''' <summary>
    ''' Like na_rm, this is unguarded and writes straight to the object on every check change.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

End Class
