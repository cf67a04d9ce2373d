' A WPF property panel that edits one stat_sum plot layer. On its first Loaded event it copies the
' layer's values into the controls: the position and geom sub-editors, the data set names, both
' column lists, the check boxes and the legend combo. After that, each control handler writes the
' user's edits straight back to CurrentObject. The firstLoad flag makes the load run once and
' keeps the guarded handlers from reacting while the controls are being filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_sum
    ''' <summary>
    ''' Must be set before the panel loads, because Loaded reads it and its parent without any null
    ''' check.
    ''' </summary>
    Property CurrentObject As DataClass.stat_sum
    ''' <summary>
    ''' While True, the text and combo handlers ignore events. Loaded clears it after filling the
    ''' controls, so a later Loaded event does not reset the user's edits.
    ''' </summary>
    Public firstLoad As Boolean = True
    Private Sub prop_stat_sum_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' Each sub-editor gets its object before RefreshGUI, so the refresh draws from the
            ' current layer.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' Lists every data set name in the application's order, for the cb_Data picker.
            Dim data_list As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                data_list.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = data_list

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y


            ' The parent's data set fills both column lists first. If the layer has its own data
            ' set, both lists are replaced below with that data set's columns.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching data set without a Columns list stops the search and leaves
                        ' both column lists as they were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim data_list_ As New List(Of String)
                        For j As Integer = 0 To (My.Application.lst_DataSets(i).Columns.Count - 1)
                            data_list_.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = data_list_
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = data_list_
                        Exit For
                    End If
                Next
            End If
            ' This runs after the parent block, so when both names match a data set, the layer's
            ' own columns win.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim data_list_ As New List(Of String)
                        For j As Integer = 0 To (My.Application.lst_DataSets(i).Columns.Count - 1)
                            data_list_.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = data_list_
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = data_list_
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If


            ' Any value other than these three strings leaves the legend combo's selection
            ' untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' From here on, control events write back to CurrentObject.
            firstLoad = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter runs the whole plot through the main window's plot definition, passing Nothing
            ' for both the sender and the event arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' cb_Data works as a one-shot picker. The chosen name fills the text box and loads that
        ' data set's columns into both column lists. The selection is then reset to -1 so the same
        ' name can be picked again. The reset raises this event once more, and the SelectedIndex
        ' check ignores it.
        If Not firstLoad AndAlso cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim data_list_ As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                    For j As Integer = 0 To (My.Application.lst_DataSets(i).Columns.Count - 1)
                        data_list_.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = data_list_
                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = data_list_
                    ' Redraws the geom editor after the column lists change.
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            ' Runs even when no data set matched the name, so the picker always clears.
            cb_Data.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            ' Every keystroke writes the whole text box to x.
            CurrentObject.x = txt_X.Text
        End If
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_X.SelectedIndex > -1 Then
            ' Holding right Shift appends the column name, so picking "a" and then Shift-picking
            ' "b" gives "ab". Otherwise the pick replaces the text. Either way, TextChanged then
            ' stores the result in x.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text &= cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            cb_X.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            ' Same write-back as for x, on every text change.
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    ''' <summary>
    ''' The same append-or-replace picker as cb_X, feeding txt_y.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_y.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_y.Text &= cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Not guarded by firstLoad, so setting IsChecked during load writes back the value that was
    ''' just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The index order NA, FALSE, TRUE must match the combo's items and the mapping in Loaded.
        ' Index -1 leaves show_legend unchanged.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub
    ''' <summary>
    ''' Like na_rm, this runs during load too and stores the same value back.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
