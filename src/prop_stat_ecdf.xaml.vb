' Property panel that edits a stat_ecdf layer held in CurrentObject, which must be set before the
' control loads. On the first Loaded event the panel fills its controls from CurrentObject and
' from the application's data set list, then clears firstLoad. After that, the control event
' handlers write edits back to CurrentObject. The data set and column combo boxes act as pickers:
' choosing an item copies its name into a text box and then resets the selection.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_stat_ecdf
    Public Property CurrentObject As DataClass.stat_ecdf
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so handlers fired while that pass sets control
    ''' values do not write back into CurrentObject.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Loaded can fire again when the panel is re-added to the visual tree, but the whole body runs
    ''' only once.
    ''' </summary>
    Private Sub prop_stat_ecdf_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If firstLoad Then
            Me.txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            Me.txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' The data set picker lists names in the order of My.Application.lst_DataSets, so an
            ' empty list leaves cb_Data empty.
            Dim data_sets As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                data_sets.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = data_sets

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x

            ' The x column choices come from the parent's data set, unless this layer has its own
            ' Data, which replaces them below.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim x_values As New List(Of String)
                        For v = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            x_values.Add(My.Application.lst_DataSets(i).Columns(v))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = x_values
                        Exit For
                    End If
                Next
            End If

            ' If no data set matches the name, or the matching one has Nothing for Columns, cb_X
            ' keeps whatever the parent pass gave it.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim v_values As New List(Of String)
                        For v = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            v_values.Add(My.Application.lst_DataSets(i).Columns(v))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = v_values
                        Exit For
                    End If
                Next
            End If

            txt_n.Text = CurrentObject.n
            
            If CurrentObject.pad Then
                cb_pad.IsChecked = True
            Else
                cb_pad.IsChecked = False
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

            ' A value other than the three known strings leaves cb_ShowLegend at its default
            ' selection.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
        
            ' Handlers guarded by firstLoad start writing to CurrentObject only from here on.
            firstLoad = False
        End If
    End Sub

    Private Sub cb_pad_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.pad = True
        End If
    End Sub

    Private Sub cb_pad_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.pad = False
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot through the main window's plot definition.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a data set names it in txt_Data and swaps the x column choices for that set's
    ''' columns.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim x_values As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        For v = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            x_values.Add(My.Application.lst_DataSets(i).Columns(v))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = x_values

                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Resetting to -1 lets the same data set be picked again. The SelectionChanged
                ' event this raises does nothing because the index check fails.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Any change in txt_X below reaches CurrentObject.x through txt_X_TextChanged.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the column instead of replacing the text. For
                ' example, with txt_X showing "a", picking "b" gives "ab".
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_X.Text &= cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike pad and n, this handler and those below have no firstLoad guard. During the first
    ''' load they store the same value that was just read from CurrentObject.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Index 0, 1 and 2 map to "NA", "FALSE" and "TRUE", the same mapping the load pass uses in
    ''' reverse.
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

    ''' <summary>
    ''' Checking the box sets inherit_aes on the layer directly, with no firstLoad check.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

End Class
