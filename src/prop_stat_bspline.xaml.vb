' Fills a property panel from a stat_bspline object when the panel first loads, then writes each
' edit made in its controls back onto that object. The Loaded handler copies the object's values
' into the controls, lists the names from the application-wide lst_DataSets in cb_Data, and offers
' column names in cb_X and cb_y. Most handlers share the firstLoad flag: it stays True while
' loading, so the change events raised by filling the controls do not write back, and it is
' cleared at the end of the first load. The column combos and cb_Data act as one-shot pickers that
' push a name into a text box and then clear their own selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

Public Class prop_stat_bspline

    ''' <summary>
    ''' The object being edited; it must be set before the panel loads, since the Loaded handler
    ''' reads its members directly.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_bspline
    ''' <summary>
    ''' True until the first Loaded run finishes; the guarded handlers ignore changes while it is
    ''' True.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' The body runs only once, so a later Loaded event leaves the controls as they are.
    ''' </summary>
    Private Sub prop_stat_bspline_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If (firstLoad = True) Then

            'txt_StatPos
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            'txt_stat_geom
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            'datasets
            Dim lst_Names_Datasets As New List(Of String)
            ' Collects the name of each known dataset so one can be picked in cb_Data.
            For cntDataSets As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst_Names_Datasets.Add(My.Application.lst_DataSets.Item(cntDataSets).Name)
            Next
            cb_Data.ItemsSource = lst_Names_Datasets

            'setting data
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            'x and y values
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            'if the current object has a parentplot, then fill the combboxes with the data columns
            If CurrentObject.parent.Data <> "" Then
                'if the data value is set in the current object, then fill the combboxes with the columns of that dataset
                For cntDataSets As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    'search for the choosen var
                    If My.Application.lst_DataSets.Item(cntDataSets).Name = CurrentObject.parent.Data Then
                        'is there a columns content?
                        If IsNothing(My.Application.lst_DataSets.Item(cntDataSets).Columns) Then
                            Exit For
                        End If

                        ' The columns of the parent plot's dataset are offered first. The next
                        ' block repeats this for the object's own Data, and when that name matches
                        ' a dataset with columns, it replaces these lists, so the object's own
                        ' dataset wins.
                        Dim lst_ColumnSource As New List(Of String)
                        For cntColumns As Integer = 0 To My.Application.lst_DataSets.Item(cntDataSets).Columns.Count - 1
                            lst_ColumnSource.Add(My.Application.lst_DataSets.Item(cntDataSets).Columns(cntColumns))
                        Next
                        'clear the comboboxes
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_ColumnSource
                        'clear the comboboxes
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_ColumnSource

                        ' The first dataset whose name matches is used.
                        Exit For
                    End If
                Next
            End If

            'if the current object has a data value, then fill the combboxes with the data columns
            If CurrentObject.Data <> "" Then
                'if the data value is set in the current object, then fill the combboxes with the columns of that dataset
                For cntDataSets As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    'search for the choosen var
                    If My.Application.lst_DataSets.Item(cntDataSets).Name = CurrentObject.Data Then
                        'is there a columns content?
                        If IsNothing(My.Application.lst_DataSets.Item(cntDataSets).Columns) Then
                            ' If the object's dataset has no column list, the parent's columns
                            ' filled above stay in place.
                            Exit For
                        End If

                        Dim lst_ColumnSource As New List(Of String)
                        For cntColumns As Integer = 0 To My.Application.lst_DataSets.Item(cntDataSets).Columns.Count - 1
                            lst_ColumnSource.Add(My.Application.lst_DataSets.Item(cntDataSets).Columns(cntColumns))
                        Next
                        'clear the comboboxes
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_ColumnSource
                        'clear the comboboxes
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_ColumnSource

                        Exit For
                    End If
                Next
            End If

            ' n is copied as text, and neither here nor in txt_n_TextChanged is it checked as a
            ' number.
            txt_n.Text = CurrentObject.n

            'type
            If CurrentObject.type = """clamped""" Then
                ' type is stored with literal double quotes around the word. Any other value
                ' leaves cb_type's selection as it was.
                cb_type.SelectedIndex = 0
            ElseIf CurrentObject.type = """open""" Then
                cb_type.SelectedIndex = 1
            End If

            'na_rm
            If CurrentObject.na_rm = True Then
                ' Setting IsChecked can raise chb_na_rm_Checked or Unchecked, which are not
                ' guarded by firstLoad, so they write the same value back onto the object.
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            'inherit.aes
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            'Showlegend
            If CurrentObject.show_legend = "NA" Then
                ' NA, FALSE and TRUE map to indexes 0 to 2; any other text leaves the combo
                ' unchanged.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If


            ' Cleared only after all controls are filled, so the guarded handlers write to
            ' CurrentObject only from here on.
            firstLoad = False
        End If

    End Sub

    ''' <summary>
    ''' The inverse of the mapping in the Loaded handler: index 0 gives clamped and index 1 gives
    ''' open, both with quotes.
    ''' </summary>
    Private Sub cb_type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_type.SelectedIndex = 0 Then
                CurrentObject.type = """clamped"""
            ElseIf cb_type.SelectedIndex = 1 Then
                CurrentObject.type = """open"""
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Each text change is stored on y, so the object follows the box as the user types.
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' Resetting the selection to -1 below raises this event again, and this check skips
            ' that second call.
            If cb_y.SelectedIndex > -1 Then
                ' Holding right Shift appends the column to the existing text, e.g. txt_y "a+" and
                ' column b give "a+b"; otherwise the column replaces it. Either way,
                ' txt_y_TextChanged then stores the result on the object.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked twice in a row.
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter in the data box runs the plot through the main window's plot definition, passing
        ' no sender or arguments.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picks a dataset: its name goes into txt_Data's inner text box, its columns fill cb_X and
    ''' cb_y, and the combo then clears itself.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                '1.set txt_data
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                'fill the comboboxes
                'build a list of one data set
                Dim lst_ColumnSource As New List(Of String)
                ' If no dataset matches, or the match has no columns, cb_X and cb_y keep their old
                ' lists and txt_stat_geom is not refreshed.
                For cntDataSets As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    'search for the choosen var
                    If My.Application.lst_DataSets.Item(cntDataSets).Name = cb_Data.SelectedItem Then
                        'is there a columns content?
                        If IsNothing(My.Application.lst_DataSets.Item(cntDataSets).Columns) Then
                            Exit For
                        End If
                        For cntColumns As Integer = 0 To My.Application.lst_DataSets.Item(cntDataSets).Columns.Count - 1
                            lst_ColumnSource.Add(My.Application.lst_DataSets.Item(cntDataSets).Columns(cntColumns))
                        Next
                        'clear the comboboxes
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_ColumnSource
                        'clear the comboboxes
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_ColumnSource
                        '3.call a refresh for the textbox "txt_stat_geom"
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Resetting here raises this handler once more with index -1, which the check
                ' above ignores.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Each text change in txt_X is stored as x without conversion.
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                ' The same right-Shift append as for y, e.g. "a" plus column b gives "ab".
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
    ''' This handler is not guarded by firstLoad, so it also runs when the Loaded handler sets
    ''' IsChecked.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Not guarded by firstLoad; index -1 or any other index leaves show_legend unchanged.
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
    ''' Same pattern as na_rm: the checkbox state maps directly onto inherit_aes.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
