' Property panel for a stat_compare_means plot layer. On the first Loaded event it copies the
' object's fields into the controls and fills the dataset and column pickers from
' My.Application.lst_DataSets. After that, the event handlers write each edit straight back to
' CurrentObject. CurrentObject must be assigned before the panel loads. The firstLoad flag stops
' several handlers from acting while the controls are being filled. Text values are kept as R
' source text, so some fields hold embedded quotes or keywords such as NULL, NA and TRUE.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_stat_compare_means

    ''' <summary>
    ''' Must be set before Loaded fires; every handler uses it without a null check.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_compare_means
    ''' <summary>
    ''' Stays True until the first Loaded fill finishes. Handlers that check it ignore the change
    ''' events raised while the controls are being filled.
    ''' </summary>
    Public firstLoad As Boolean = True

    ''' <summary>
    ''' The body runs once per instance because firstLoad is cleared at the end. A later Loaded
    ''' event, such as the panel being shown again, does not overwrite edits with the object's
    ''' values.
    ''' </summary>
    Private Sub prop_stat_compare_means_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' The names are copied into a new list, so cb_Data does not see datasets added later.
            Dim tempList_data As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                tempList_data.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = tempList_data

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            'get parent dataset
            If Not CurrentObject.parent.Data = "" Then
                ' The parent layer's dataset columns are loaded first. The layer's own Data is
                ' checked next and replaces them when it matches. For example, with parent "df1"
                ' and own "df2", the columns of df2 are shown. If df2 is not found or has no
                ' columns, the columns of df1 remain.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        'set cb_X cb_y to the column of that dataset
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                            ' A matched dataset with no Columns leaves the column pickers as they
                            ' were.
                            Exit For
                        End If
                        Dim cb_list As New List(Of String)
                        For y = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            cb_list.Add(My.Application.lst_DataSets(i).Columns(y))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = cb_list
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = cb_list
                        Exit For
                    End If
                Next
            End If

            ' This runs after the parent lookup, so a column list from the layer's own dataset
            ' takes precedence.
            If Not CurrentObject.Data = "" Then
                'get dataset
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        'set cb_X and cb_y to the columns of that dataset
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                            Exit For
                        End If

                        Dim cb_list As New List(Of String)
                        For y = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            cb_list.Add(My.Application.lst_DataSets(i).Columns(y))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = cb_list
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = cb_list

                        Exit For
                    End If
                Next
            End If

            ' method holds the name wrapped in double quotes, so """t.test""" compares against the
            ' text "t.test" with its quotes. A value that matches none of the four leaves the
            ' current selection of txt_method unchanged.
            If CurrentObject.method = """t.test""" Then
                txt_method.SelectedIndex = 0
            ElseIf CurrentObject.method = """wilcox.test""" Then
                txt_method.SelectedIndex = 1
            ElseIf CurrentObject.method = """anova""" Then
                txt_method.SelectedIndex = 2
            ElseIf CurrentObject.method = """kruskal.test""" Then
                txt_method.SelectedIndex = 3
            End If

            If CurrentObject.paired = True Then
                chb_paired.IsChecked = True
            Else
                chb_paired.IsChecked = False
            End If

            txt_ref_group.Text = CurrentObject.ref_group
            txt_comparisons.Text = CurrentObject.comparisons

            If CurrentObject.hide_ns = True Then
                chb_hide_ns.IsChecked = True
            Else
                chb_hide_ns.IsChecked = False
            End If

            txt_label_sep.Text = CurrentObject.label_sep
            txt_label_x_npc.Text = CurrentObject.label_x_npc
            txt_label_y_npc.Text = CurrentObject.label_y_npc
            txt_label_x.Text = CurrentObject.label_x
            txt_label_y.Text = CurrentObject.label_y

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

            ' show_legend holds R's NA, FALSE or TRUE as text. Indices 0 to 2 follow the same
            ' order as the reverse mapping in cb_ShowLegend_SelectionChanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Clearing the flag only after every control is filled turns on the guarded handlers.
            firstLoad = False
        End If
    End Sub


    ''' <summary>
    ''' Pressing Return in the dataset box calls the main window's run-plot click handler with no
    ''' sender or arguments. The CType throws if MainWindow is not of type MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)

        If e.Key = Input.Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub


    ''' <summary>
    ''' Picking a dataset copies its name into txt_Data, reloads both column pickers from that
    ''' dataset and refreshes the geom control.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem


                Dim cb_list As New List(Of String)

                For x = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(x).Name = cb_Data.SelectedItem Then
                        ' A dataset without Columns keeps the old column lists and skips the geom
                        ' refresh.
                        If IsNothing(My.Application.lst_DataSets(x).Columns) = True Then
                            Exit For
                        Else
                            For y = 0 To My.Application.lst_DataSets(x).Columns.Count - 1
                                cb_list.Add(My.Application.lst_DataSets(x).Columns(y))
                            Next
                            cb_X.ItemsSource = Nothing
                            cb_X.ItemsSource = cb_list
                            cb_y.ItemsSource = Nothing
                            cb_y.ItemsSource = cb_list

                            txt_stat_geom.RefreshGUI()
                        End If
                        Exit For
                    End If
                Next
                ' Resetting to -1 lets the same dataset be picked again. The SelectionChanged
                ' event this raises is ignored by the > -1 test.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typing or a column pick both end up here, so CurrentObject.x always follows the box once
    ''' loading is done.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the picked column to the existing text instead of replacing it,
    ''' with no separator. For example, "a" followed by a pick of "b" gives "ab". The picker is then
    ''' reset to -1 so it acts as a one-shot menu.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If

    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as cb_X_SelectionChanged, but for the y box.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' These handlers have no firstLoad check. During the fill, IsChecked is set from the object's
    ''' own value, so they only write that value back.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverse of the mapping in the Loaded fill. Any other index leaves show_legend unchanged.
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
    ''' Stores the test name with surrounding quotes so it matches what the Loaded fill expects to
    ''' read back.
    ''' </summary>
    Private Sub txt_method_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If txt_method.SelectedIndex = 0 Then
                CurrentObject.method = """t.test"""
            ElseIf txt_method.SelectedIndex = 1 Then
                CurrentObject.method = """wilcox.test"""
            ElseIf txt_method.SelectedIndex = 2 Then
                CurrentObject.method = """anova"""
            ElseIf txt_method.SelectedIndex = 3 Then
                CurrentObject.method = """kruskal.test"""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Guarded so that setting IsChecked during the fill does not write to the object.
    ''' </summary>
    Private Sub chb_paired_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.paired = True
        End If
    End Sub

    Private Sub chb_paired_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.paired = False
        End If
    End Sub

    ''' <summary>
    ''' Preset for the reference group: the bare R keyword NULL, written without quotes.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_ref_group.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Preset ".all." is stored as a quoted string, unlike the NULL preset.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_ref_group.Text = """.all."""
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Inserts an example comparison list. The object is updated through
        ' txt_comparisons_TextChanged, not directly.
        txt_comparisons.Text = "list( c(""A"", ""B""), c(""B"", ""C""), c(""B"", ""C"") )"
    End Sub

    ''' <summary>
    ''' Not guarded, so it also fires during the fill and writes back the value that was just read.
    ''' </summary>
    Private Sub txt_ref_group_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ref_group = txt_ref_group.Text
    End Sub

    Private Sub txt_comparisons_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.comparisons = txt_comparisons.Text
    End Sub

    Private Sub chb_hide_ns_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.hide_ns = True
        End If
    End Sub

    Private Sub chb_hide_ns_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.hide_ns = False
        End If
    End Sub

    Private Sub txt_label_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_sep = txt_label_sep.Text
    End Sub

    Private Sub txt_label_x_npc_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_x_npc = txt_label_x_npc.Text
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' Reads the menu item's Tag through late binding and wraps it in double quotes; for
        ' example, a Tag of abc becomes "abc" with its quotes.
        txt_label_x_npc.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_label_y_npc_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_y_npc = txt_label_y_npc.Text
    End Sub

    ''' <summary>
    ''' Same quoting as MenuItem_Click_3, applied to the y position box.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_label_y_npc.Text = """" & sender.Tag & """"
    End Sub

    ''' <summary>
    ''' Stored unquoted, exactly as typed.
    ''' </summary>
    Private Sub txt_label_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_x = txt_label_x.Text
    End Sub

    Private Sub txt_label_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_y = txt_label_y.Text
    End Sub

End Class
