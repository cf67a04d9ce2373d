' Edits one stat_cor layer object, held in CurrentObject, through a WPF property panel. On the
' first Loaded event it copies the object's fields into the controls and hands the object to the
' two child editors. It also fills the dataset and column pick lists from the application-wide
' lst_DataSets, then clears firstLoad. After that, the text boxes, combo boxes and check boxes
' write their values straight back into CurrentObject. The dataset and column combo boxes act as
' one-shot pickers: the chosen item is copied into a text box and the selection is reset to -1.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_cor
    ''' <summary>
    ''' Must be assigned before the panel raises Loaded, since the load routine and every change
    ''' handler dereference it, including its parent.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_cor
    ''' <summary>
    ''' Stays True until the first load finishes, so the text and selection handlers that check it
    ''' skip write-back while the controls are being filled. The check box, legend and label
    ''' handlers do not check it, so during loading they write the values just read back into the
    ''' object.
    ''' </summary>
    Public firstLoad As Boolean = True
    ''' <summary>
    ''' WPF can raise Loaded again when the panel is re-attached to the visual tree, and the
    ''' firstLoad test keeps the fill from running twice.
    ''' </summary>
    Private Sub prop_stat_cor_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' Each child editor gets the object before its RefreshGUI call, so the refresh reads
            ' the current layer.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' Only dataset names go into cb_Data. The matching columns are looked up by name
            ' later, when one is picked.
            Dim lst As List(Of String) = New List(Of String)
            For i As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets.Count - 1
                lst.Add(My.MyWpfExtension.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            ' Setting these texts raises the TextChanged handlers, but firstLoad is still True
            ' here, so x and y are not rewritten.
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            ' Both column lists are first filled from the parent's dataset. The block below then
            ' replaces both lists when the layer has its own Data. These two blocks must stay in
            ' this order.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets.Count - 1
                    If My.MyWpfExtension.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset with no Columns ends the search and leaves both
                        ' column lists as they were.
                        If IsNothing(My.MyWpfExtension.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_data As List(Of String) = New List(Of String)
                        For j As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets(i).Columns.Count - 1
                            lst_data.Add(My.MyWpfExtension.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' The combo box is unbound before the new list is bound, so it drops its
                        ' old items first. Both combo boxes then share one list instance.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_data
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_data

                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets.Count - 1
                    If My.MyWpfExtension.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.MyWpfExtension.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_data_y As List(Of String) = New List(Of String)
                        For j As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets(i).Columns.Count - 1
                            lst_data_y.Add(My.MyWpfExtension.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_data_y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_data_y
                        Exit For
                    End If
                Next
            End If
            ' The stored method text includes its own double-quote characters. For example, the
            ' Kendall choice is stored as "kendall" with the quotes as part of the string. Any
            ' other value leaves the selection untouched. The index order here must match
            ' txt_method_SelectionChanged and the item order of the combo box.
            If CurrentObject.method = """pearson""" Then
                txt_method.SelectedIndex = 0
            ElseIf CurrentObject.method = """kendall""" Then
                txt_method.SelectedIndex = 1
            ElseIf CurrentObject.method = """spearman""" Then
                txt_method.SelectedIndex = 2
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
            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            ' NA, FALSE and TRUE map to indices 0, 1 and 2, the same mapping
            ' cb_ShowLegend_SelectionChanged uses. That handler does not test firstLoad, so this
            ' assignment writes the same word back.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Enter in the data box runs the plot through the main window's plot definition, passing
    ''' Nothing for both the sender and the event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.MyWpfExtension.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' Resetting SelectedIndex to -1 at the end raises this handler again. That second call
            ' is ignored here.
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                For i As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets.Count - 1
                    ' Items are compared as strings by name, so with duplicate dataset names only
                    ' the first match supplies the columns.
                    If My.MyWpfExtension.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.MyWpfExtension.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_data As List(Of String) = New List(Of String)
                        For j As Integer = 0 To My.MyWpfExtension.Application.lst_DataSets(i).Columns.Count - 1
                            lst_data.Add(My.MyWpfExtension.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_data
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_data
                        ' The geom editor is refreshed after a new dataset is picked, so it
                        ' reflects the changed choice.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub


    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Typed text goes straight into x with no checking.
            CurrentObject.x = txt_X.Text
        End If
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the picked column instead of replacing the text. For
                ' example, text "a+" plus pick "b" gives "a+b". Left Shift does not count.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked again. The re-raised event
                ' is ignored by the index test.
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
    ''' This mirrors the x picker, including the Right Shift append and the reset to -1.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex > -1 Then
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
    ''' Check-box events write immediately, even during the first load.
    ''' </summary>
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

    ''' <summary>
    ''' This is the reverse of the mapping in the load routine. An index outside 0 to 2 leaves
    ''' method unchanged.
    ''' </summary>
    Private Sub txt_method_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If txt_method.SelectedIndex = 0 Then
                CurrentObject.method = """pearson"""
            ElseIf txt_method.SelectedIndex = 1 Then
                CurrentObject.method = """kendall"""
            ElseIf txt_method.SelectedIndex = 2 Then
                CurrentObject.method = """spearman"""
            End If

        End If
    End Sub
    ''' <summary>
    ''' The label handlers copy the raw text, with no check or firstLoad guard.
    ''' </summary>
    Private Sub txt_label_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_sep = txt_label_sep.Text
    End Sub
    Private Sub txt_label_x_npc_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_x_npc = txt_label_x_npc.Text
    End Sub
    ''' <summary>
    ''' The menu item's Tag is wrapped in literal double quotes. For example, Tag right becomes the
    ''' text "right" with the quotes included. Setting the text then raises
    ''' txt_label_x_npc_TextChanged, which stores it in label_x_npc.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_label_x_npc.Text = """" & sender.Tag & """"
    End Sub
    Private Sub txt_label_y_npc_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_y_npc = txt_label_y_npc.Text
    End Sub
    ''' <summary>
    ''' The same quoting applies here, with the result stored in label_y_npc through
    ''' txt_label_y_npc_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_label_y_npc.Text = """" & sender.Tag & """"
    End Sub
    Private Sub txt_label_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_x = txt_label_x.Text
    End Sub
    Private Sub txt_label_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_y = txt_label_y.Text
    End Sub
End Class
