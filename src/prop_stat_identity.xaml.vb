' Edits a stat_identity layer through a WPF property panel. On its first Loaded event it copies
' CurrentObject's values into the controls and fills the data-set and column pickers from
' My.Application.lst_DataSets. After that, the control handlers write each edit back into
' CurrentObject. CurrentObject must be assigned before the panel loads, since the load handler
' reads it without a check.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DataClass

Public Class prop_stat_identity
    Public Property CurrentObject As stat_identity
    ''' <summary>
    ''' Stays True until the one-time fill finishes. While it is True, the text and picker handlers
    ''' do nothing, so filling txt_X, txt_y and cb_Data during load writes nothing back. It also
    ''' stops a later Loaded event from refilling the panel.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_identity_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()
            Dim temp As New List(Of String)
            ' cb_Data lists every data set name, in lst_DataSets order.
            For I As Integer = 0 To My.Application.lst_DataSets.Count - 1
                temp.Add(My.Application.lst_DataSets(I).Name)
            Next
            cb_Data.ItemsSource = temp
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            ' The parent's data set seeds both column pickers first. The search stops at the first
            ' matching name, and a set whose Columns is Nothing leaves the pickers unfilled.
            If CurrentObject.parent.Data <> "" Then
                For K As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(K).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(K).Columns) Then Exit For
                        Dim temp2 As New List(Of String)
                        For M As Integer = 0 To My.Application.lst_DataSets(K).Columns.Count - 1
                            temp2.Add(My.Application.lst_DataSets(K).Columns(M))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = temp2
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = temp2
                        Exit For
                    End If
                Next
            End If
            ' When the layer names its own data set, its columns replace the parent's in both lists.
            If CurrentObject.Data <> "" Then
                For K As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(K).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(K).Columns) Then Exit For
                        Dim temp2 As New List(Of String)
                        For L As Integer = 0 To My.Application.lst_DataSets(K).Columns.Count - 1
                            temp2.Add(My.Application.lst_DataSets(K).Columns(L))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = temp2
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = temp2
                        Exit For
                    End If
                Next
            End If
            ' Setting IsChecked here fires the Checked or Unchecked handler, which is not gated by
            ' firstLoad, so the same value is written straight back.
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
            ' Maps "NA", "FALSE" and "TRUE" to indexes 0, 1 and 2. Any other string leaves the
            ' selection untouched. The ungated SelectionChanged handler then writes the same
            ' string back.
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
    ''' Pressing Enter in the data box runs the plot as though the main window's run button were
    ''' clicked. This relies on the application's MainWindow being a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim main As MainWindow
            main = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a data set puts its name in txt_Data and swaps both column lists for that set's
    ''' columns. txt_stat_geom is refreshed only when the set is found with non-null Columns.
    ''' Resetting the selection to -1 lets the same set be picked again; the SelectionChanged that
    ''' this reset raises fails the index check and does nothing.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim temp2 As New List(Of String)
                For I As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(I).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(I).Columns) Then Exit For
                        For K As Integer = 0 To My.Application.lst_DataSets(I).Columns.Count - 1
                            temp2.Add(My.Application.lst_DataSets(I).Columns(K))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = temp2
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = temp2
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' The picker works one shot at a time. With Right Shift held, the column name is appended, so
    ''' "a" followed by picking "b" gives "ab"; otherwise the name replaces the text. The new text
    ''' reaches CurrentObject.x through txt_X_TextChanged. Resetting to -1 lets the same column be
    ''' picked again.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    ''' <summary>
    ''' Same append-or-replace rule as cb_X, with the result flowing into CurrentObject.y through
    ''' txt_y_TextChanged.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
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
    ''' This handler and the other check box handlers are not gated by firstLoad, so they also run
    ''' while the panel is being filled.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the load mapping: index 0 gives "NA", 1 gives "FALSE" and 2 gives "TRUE". Index -1
    ''' leaves show_legend unchanged.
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
End Class
