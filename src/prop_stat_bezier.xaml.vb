' Code-behind for a property panel that edits one DataClass.stat_bezier object. On the first
' Loaded event it copies the object's values into the controls and fills the dataset and column
' pickers from My.Application.lst_DataSets, then clears firstLoad. After that, the control events
' write edits back into CurrentObject. The combo boxes work as pickers: a choice is copied into a
' text box and the selection is reset to -1. CurrentObject must be set before the panel loads,
' because Loaded dereferences it with no null check.
Imports System.Windows.Input

Class prop_stat_bezier

    Private _CurrentObject As DataClass.stat_bezier
    Public Property CurrentObject As DataClass.stat_bezier
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.stat_bezier)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded finishes. This stops a later Loaded from filling the
    ''' controls again, and it stops the guarded handlers from writing back while the controls are
    ''' being filled.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_bezier_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Insert code required on object creation below this point.
        If firstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            ' The geometry sub-control receives both the object's m_geom and the object itself
            ' before it is refreshed.
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()


            ' Dataset names are listed in the same order as lst_DataSets and are offered in
            ' cb_Data.
            Dim lst_tmp As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst_tmp.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst_tmp

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

           

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The column lists come from the parent's dataset first. Then the object's own Data,
            ' when set and found, replaces them. For example, with parent "d1" and own "d2", the
            ' pickers show d2's columns; if d2 is not found, d1's columns remain. A dataset whose
            ' Columns is Nothing leaves the pickers unchanged.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst_Temp As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Temp.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' cb_X and cb_y are given the same list instance.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_Temp
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_Temp
                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst_Temp As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Temp.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_Temp
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_Temp
                        Exit For
                    End If
                Next
            End If


            txt_n.Text = CurrentObject.n

            ' Setting IsChecked here raises the Checked handler, which is not guarded by
            ' firstLoad, so it writes the same True value back.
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

            ' The strings "NA", "FALSE" and "TRUE" map to indexes 0 to 2. Any other value leaves
            ' the selection untouched.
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
    ''' Writes happen only after loading. The Text assignments made during Loaded, such as the one
    ''' for txt_y, therefore do not write back.
    ''' </summary>
    Private Sub txt_y_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                ' Holding Right Shift appends the column name to the existing expression instead
                ' of replacing it. For example, "log(" plus "price" gives "log(price".
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                ' Resetting to -1 lets the same column be picked again. The SelectionChanged event
                ' that the reset raises is ignored by the > -1 check.
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    
    Private Sub txt_n_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data field runs the plot through the main window's plot-definition
    ''' click handler, passing Nothing for both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset puts its name in txt_Data, rebuilds both column pickers and refreshes the
    ''' geometry sub-control. If the name is not found, or its Columns is Nothing, the pickers and
    ''' the sub-control are left as they were.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                'Update cb_X, cb_y
                Dim lst_tmp As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_tmp.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_tmp
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_tmp
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' The reset lets the same dataset be chosen again. The change event it raises does
                ' nothing, because of the > -1 check.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' This mirrors cb_y_SelectionChanged for the x expression, including the Right Shift append
    ''' and the reset to -1.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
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

    
    ''' <summary>
    ''' The checkbox handlers have no firstLoad guard, so they also run while the panel loads.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' This is the inverse of the mapping used in Loaded. An index of -1, or any index outside 0 to
    ''' 2, writes nothing.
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
    ''' Like the na_rm handlers, this runs during load when Loaded checks the box, and writes back
    ''' the same value.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

End Class
