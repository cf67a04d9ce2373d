' Provides a WPF property panel for a stat_summary_hex object: on first load it copies the
' object's values into text boxes, check boxes and combo boxes, and afterwards the change handlers
' write edits straight back to the object. The firstLoad flag gates that flow, so most handlers
' ignore events raised while the controls are being filled. The X, Y and Z column pickers list the
' columns of the dataset named by the object's Data, or by its parent's Data. Choosing a column
' copies its name into the matching text box, whose TextChanged handler then stores it. Pressing
' Enter in the data box runs the main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Class prop_stat_summary_hex

    ''' <summary>
    ''' Backing field for CurrentObject; it must be assigned before the panel's Loaded event fires,
    ''' because the load handler reads it without a null check.
    ''' </summary>
    Private _CurrentObject As DataClass.stat_summary_hex

    Public Property CurrentObject() As DataClass.stat_summary_hex
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.stat_summary_hex)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Stays True until the load handler has filled every control; the guarded handlers skip their
    ''' writes while it is True.
    ''' </summary>
    Public firstLoad As Boolean = True

    ''' <summary>
    ''' Loaded can fire again each time the panel re-enters the visual tree, so the firstLoad test
    ''' makes the filling happen only once.
    ''' </summary>
    Private Sub prop_stat_summary_hex_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lst As New List(Of String)
            ' The dataset combo offers every dataset name held by the application, in list order.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            txt_z.Text = CurrentObject.z

            'data -> koordinaty
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset without columns leaves the column pickers unchanged
                        ' and stops the search.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst_Kord As New List(Of String)
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Kord.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        ' The same list instance feeds all three pickers, so X, Y and Z always
                        ' offer identical column names.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_Kord

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_Kord

                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = lst_Kord
                        Exit For
                    End If
                Next
            End If

            ' This runs after the parent's block, so when the object's own Data names a dataset
            ' with columns, its columns replace the parent's; if no dataset matches, the parent's
            ' columns remain.
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst_Kord As New List(Of String)
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Kord.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_Kord

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_Kord

                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = lst_Kord
                        Exit For
                    End If
                Next
            End If

            txt_fun_args.Text = CurrentObject.fun_args
            txt_fun.Text = CurrentObject.fun

            txt_bins.Text = CurrentObject.bins
            txt_binwidth.Text = CurrentObject.binwidth

            If CurrentObject.drop = True Then
                chb_drop.IsChecked = True
            Else
                chb_drop.IsChecked = False
            End If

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

            ' Maps the stored text to combo positions 0, 1 and 2, matching
            ' cb_ShowLegend_SelectionChanged; any other value leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' From here on the change handlers copy edits back into CurrentObject.
            firstLoad = False
        End If
    End Sub


    Private Sub txt_fun_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.fun = txt_fun.Text
    End Sub

    Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.bins = txt_bins.Text
    End Sub

    Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.binwidth = txt_binwidth.Text
    End Sub

    Private Sub txt_fun_args_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.fun_args = txt_fun_args.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The menu item's Tag holds the preset text; assigning it raises txt_fun_TextChanged,
        ' which stores it in the object.
        txt_fun.Text = sender.Tag
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Casts the application's main window to MainWindow and reuses the plot button's click
            ' handler, passing no sender or arguments.
            Dim w As MainWindow = My.Application.MainWindow
            w.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Filling cb_Data's ItemsSource during load can raise this event; the guard keeps that
        ' from changing the data text.
        If firstLoad Then Exit Sub
        If cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = CStr(cb_Data.SelectedItem)

            'data -> koordinaty
            Dim lst_Kord As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                ' SelectedItem is an Object, so this comparison is late-bound; it matches because
                ' the items are the dataset name strings added on load.
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                    For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        lst_Kord.Add(My.Application.lst_DataSets(i).Columns(c))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = lst_Kord

                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = lst_Kord

                    cb_z.ItemsSource = Nothing
                    cb_z.ItemsSource = lst_Kord
                    ' Refreshes the geom control so it reflects the newly chosen dataset.
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next

            ' Clearing the selection lets the same dataset be picked again; the resulting re-entry
            ' sees index -1 and does nothing.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.x = txt_X.Text
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_X.SelectedIndex > -1 Then
            ' With Right Shift held the column name is appended without a separator, e.g. text "a"
            ' plus column "b" gives "ab"; otherwise it replaces the text.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = CStr(cb_X.SelectedItem)
            End If
            ' Resetting to -1 lets the same column be chosen again and keeps the combo acting as a
            ' picker rather than holding a value.
            cb_X.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.y = txt_y.Text
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_y.SelectedIndex > -1 Then
            ' Same append-or-replace rule as the X picker, applied to the y text box.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_y.Text = txt_y.Text & cb_y.SelectedItem
            Else
                txt_y.Text = CStr(cb_y.SelectedItem)
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_z_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.z = txt_z.Text
    End Sub

    Private Sub cb_z_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_z.SelectedIndex > -1 Then
            ' Same append-or-replace rule as the X picker, applied to the z text box.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_z.Text = txt_z.Text & cb_z.SelectedItem
            Else
                txt_z.Text = CStr(cb_z.SelectedItem)
            End If
            cb_z.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Unlike the drop check box, this handler has no firstLoad guard; during load, setting
    ''' IsChecked raises it and writes back the value just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Inverse of the mapping in the load handler: positions 0, 1 and 2 store "NA", "FALSE" and
    ''' "TRUE"; it is not gated, so the load-time selection writes the same text back.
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

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The menu item's Tag supplies a preset bin width; txt_binwidth_TextChanged stores it once
        ' loading has finished.
        txt_binwidth.Text = sender.Tag
    End Sub

    Private Sub chb_drop_Checked(sender As Object, e As RoutedEventArgs)
        ' Guarded like the text handlers, so setting IsChecked during load does not write to the
        ' object.
        If firstLoad Then Exit Sub
        CurrentObject.drop = True
    End Sub

    Private Sub chb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.drop = False
    End Sub
End Class
