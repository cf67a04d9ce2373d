' Code-behind for a WPF property panel that edits one plot layer object, held late-bound in
' CurrentObject. On the first Loaded event it copies the object's values into the controls, fills
' the dataset picker from My.Application.lst_DataSets, and fills the X and Y column pickers from
' the matching dataset's columns. After that, each change handler writes its control's value back
' to CurrentObject. The firstLoad flag separates these phases: handlers that check it ignore the
' events raised while the controls are being filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Xceed.Wpf.AvalonDock.Layout
Public Class prop_stat_peaks
    ''' <summary>
    ''' Declared without a type, so its members are resolved at run time. It must be assigned before
    ''' the control loads, because the Loaded handler reads it straight away.
    ''' </summary>
    Public Property CurrentObject
    ''' <summary>
    ''' Stays True until the first Loaded pass ends. A WPF Loaded event can fire again when the
    ''' control is re-parented, and this flag stops the fields from being repopulated. Several
    ''' handlers also check it so that filling the fields does not count as a user edit.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_peaks_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim MenuItems As New List(Of String)
            For index = 0 To My.Application.lst_DataSets.Count - 1
                MenuItems.Add(My.Application.lst_DataSets.Item(index).Name)
            Next
            cb_Data.ItemsSource = MenuItems

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The column pickers are filled first from the parent's dataset and then, if the
            ' object names its own dataset, refilled from that one. For example, with parent Data
            ' "df1" and object Data "df2", both found, the pickers end up listing df2's columns.
            If CurrentObject.parent.Data <> "" Then
                For index = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(index).Name = CurrentObject.parent.Data Then
                        ' A matching dataset with no Columns list leaves the pickers unchanged.
                        If IsNothing(My.Application.lst_DataSets.Item(index).Columns) Then Exit For
                        Dim MenuItems_Tab As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets.Item(index).Columns.Count - 1
                            'Same data sets can apear in many tabs, so it is necesary to check the parent.
                            MenuItems_Tab.Add(My.Application.lst_DataSets.Item(index).Columns(k))
                        Next
                        ' Clearing ItemsSource before assigning the new list makes the combo box
                        ' rebind even when it receives an equivalent list.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = MenuItems_Tab
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = MenuItems_Tab
                        Exit For
                    End If
                Next

            End If
            If CurrentObject.Data <> "" Then
                For index = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(index).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(index).Columns) Then Exit For
                        Dim MenuItems_Tab As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets.Item(index).Columns.Count - 1
                            MenuItems_Tab.Add(My.Application.lst_DataSets.Item(index).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = MenuItems_Tab
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = MenuItems_Tab
                        Exit For
                    End If
                Next
            End If
            txt_span.Text = CurrentObject.span

            txt_ignore_threshold.Text = CurrentObject.ignore_threshold

            ' This is a plain copy of the Boolean. Changing IsChecked here raises Checked or
            ' Unchecked, but those handlers are gated by firstLoad.
            If CurrentObject.strict = True Then
                chb_strict.IsChecked = True
            Else
                chb_strict.IsChecked = False
            End If

            txt_label_fmt.Text = CurrentObject.label_fmt

            txt_xlabel_fmt.Text = CurrentObject.x_label_fmt

            txt_ylabel_fmt.Text = CurrentObject.y_label_fmt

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

            ' Maps the stored string to the combo position: "NA" is 0, "FALSE" is 1 and "TRUE" is
            ' 2. Any other value leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' From here on the gated handlers write their changes back to CurrentObject.
            firstLoad = False
        End If
    End Sub


    ''' <summary>
    ''' Not gated by firstLoad, so setting txt_y during load writes the same value straight back.
    ''' </summary>
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y = txt_y.Text
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                ' Holding Right Shift appends the chosen column name instead of replacing the
                ' text. For example, text "a" plus a pick of "b" gives "ab".
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                ' Resetting to -1 lets the same column be picked again. The SelectionChanged event
                ' this raises is ignored by the SelectedIndex > -1 test.
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_span_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.span = txt_span.Text
    End Sub
    Private Sub txt_ignore_threshold_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ignore_threshold = txt_ignore_threshold.Text
    End Sub

    Private Sub chb_strict_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.strict = True
        End If
    End Sub

    Private Sub chb_strict_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.strict = False
        End If
    End Sub

    Private Sub txt_label_fmt_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_fmt = txt_label_fmt.Text
    End Sub

    Private Sub txt_xlabel_fmt_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.x_label_fmt = txt_xlabel_fmt.Text
    End Sub

    Private Sub txt_ylabel_fmt_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y_label_fmt = txt_ylabel_fmt.Text
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data field runs the plot through the main window's plot definition,
    ''' passing Nothing for sender and args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset writes its name into the data text field and rebuilds both column pickers
    ''' from that dataset's columns. It then refreshes the geometry sub-panel and clears the
    ''' selection so the combo acts as a one-shot menu.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim MenuItems As New List(Of String)
                For index = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(index).Name = cb_Data.SelectedItem Then
                        ' If the chosen dataset has no Columns, the pickers and the geometry panel
                        ' stay as they were. The name is still written to the data field.
                        If IsNothing(My.Application.lst_DataSets.Item(index).Columns) Then Exit For
                        For k As Integer = 0 To My.Application.lst_DataSets.Item(index).Columns.Count - 1
                            MenuItems.Add(My.Application.lst_DataSets.Item(index).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = MenuItems
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = MenuItems

                        txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the Y field, X is written back only after the first load has finished.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Behaves like the Y picker: Right Shift appends, otherwise the text is replaced,
                ' and the selection is then reset.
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
    ''' Not gated, so the IsChecked assignment during load stores the same value again.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' The reverse of the load-time mapping: index 0, 1 and 2 store "NA", "FALSE" and "TRUE". Any
    ''' other index, such as -1, leaves show_legend unchanged.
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
