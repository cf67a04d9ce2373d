' A WPF property panel that edits the stat_waterfall object held in CurrentObject, which must be
' set before the panel loads. On the first Loaded event it copies the object's fields into the
' controls and fills the dataset and column combo boxes from My.Application.lst_DataSets.
' Afterwards, change handlers write control values back into the object. The firstLoad flag
' separates the two phases: the x, y, column and dataset handlers ignore events until loading
' finishes, so filling the controls cannot overwrite the object.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_stat_waterfall
    Property CurrentObject As DataClass.stat_waterfall
    ''' <summary>
    ''' Cleared at the end of the first Loaded run. Loaded can fire again when the panel is shown
    ''' again, and this flag stops the controls from being refilled then.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_waterfall_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' The child editors receive references to the same object, so their edits land on it
            ' directly.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject

            txt_stat_geom.RefreshGUI()

            ' ادراج نام لایه ها در لیست
            Dim values As New List(Of String)
            ' Every loaded dataset name is offered in cb_Data, in list order.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                values.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = values

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            ' جهت قرار دادن ستون ها در لیست
            If Not CurrentObject.parent.Data = "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' If the matched dataset has Nothing for Columns, the search stops and the
                        ' combo sources stay as they were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst_X As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_X.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        ' Both column combos share one list instance.
                        cb_X.ItemsSource = lst_X
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_X
                        Exit For
                    End If
                Next
            End If
            If Not CurrentObject.Data = "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lstX As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstX.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstX
                        Exit For
                    End If
                Next
            End If

            ' txt_bandwidth_TextChanged has no firstLoad guard, so this assignment writes the same
            ' value straight back to the object.
            txt_bandwidth.Text = CurrentObject.bandwidth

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

            'Show Legend
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' From here on, every handler writes user edits into CurrentObject.
            firstLoad = False
        End If
    End Sub
    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = txt_bandwidth.Text
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Picking a column replaces txt_X, or appends to it while Right Shift is held. For example,
    ''' with text "a", picking "b" under Right Shift gives "ab". The TextChanged handler then stores
    ''' the result in CurrentObject.x.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_X.Text &= cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Resetting to -1 lets the same column be picked again. The SelectionChanged event
                ' this raises is skipped by the index check.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cb_X_SelectionChanged for the y field.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_y.Text &= cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Return Then
            ' Pressing Enter in the data box runs the plot through the main window's plot
            ' definition. The cast requires the application's main window to be a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                ' Only the textbox text changes here; the column lists below are rebuilt from the
                ' chosen dataset's columns.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                ' جهت قرار دادن ستون ها در لیست
                Dim lst_X As New List(Of String)
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_X.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_X
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_X
                        ' The geom panel is refreshed only when a matching dataset with columns is
                        ' found.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Clearing the selection lets the same dataset be chosen again. The event this
                ' raises fails the index check.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The checkbox handlers have no firstLoad guard. Setting IsChecked during load can fire them,
    ''' but they only store the value just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True

    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False

    End Sub

    ''' <summary>
    ''' The inverse of the mapping in Loaded. A SelectedIndex of -1 or any other index leaves
    ''' show_legend unchanged.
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
