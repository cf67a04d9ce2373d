' A WPF property panel shows the settings of one DataClass.stat_density_ridges object and writes
' the user's edits back to it. CurrentObject must be assigned before the Loaded event fires. On
' the first load, the controls are filled from the object, the data-set combo gets every name in
' My.Application.lst_DataSets, and the x and y column combos get the columns of the matching data
' set. After that, the change handlers copy control values into CurrentObject as text or booleans.
' The firstLoad flag stops some of those handlers from writing while the controls are being
' filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_joy
    Private _CurrentObject As DataClass.stat_density_ridges
    Public Property CurrentObject As DataClass.stat_density_ridges
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.stat_density_ridges)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Stays True until the first Loaded run finishes, so any later Loaded event skips the whole
    ''' initialisation and leaves the current control contents alone.
    ''' </summary>
    Public firstLoad As Boolean = True
    Private Sub prop_stat_joy_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            ' The child editors receive the shared object reference before RefreshGUI, so their
            ' refresh reads this same object.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            ' txt_stat_geom needs both the geom and the owning object set before it refreshes.
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim li As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                li.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = li

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            '#########################################################
            'init the combo box with the content of the data-parent table
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The parent's data set fills the column combos first, then the object's own Data
            ' block runs and replaces them. For example, with parent Data "df1" and own Data
            ' "df2", both found, the combos end up listing df2's columns. A matching data set
            ' whose Columns is Nothing exits the loop and leaves the combos as they were.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    'search for the used data frame
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim li_stringx As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            li_stringx.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = li_stringx

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = li_stringx

                        Exit For
                    End If
                Next
            End If
            'init the combo box with the content of the data table
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    'search for the used data frame
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim li_stringx As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            li_stringx.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = li_stringx

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = li_stringx

                        Exit For
                    End If
                Next
            End If

            ' These assignments raise TextChanged, and those handlers do not check firstLoad.
            ' During loading they therefore write back the value just read from the object.
            txt_bandwidth.Text = CurrentObject.bandwidth
            txt_from.Text = CurrentObject.from
            txt_to.Text = CurrentObject._to
            txt_quantiles.Text = CurrentObject.quantiles

            ' Setting IsChecked raises Checked or Unchecked. The calc_ecdf handlers ignore that
            ' while firstLoad is True, but the na_rm and inherit_aes handlers store the same value
            ' again.
            If CurrentObject.calc_ecdf = True Then
                chb_calc_ecdf.IsChecked = True
            Else
                chb_calc_ecdf.IsChecked = False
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

            ' Only the strings "NA", "FALSE" and "TRUE" map to indexes 0, 1 and 2; any other value
            ' leaves the combo with no selection.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only at the end, so every guarded handler triggered above stays silent
            ' during initialisation.
            firstLoad = False
        End If
    End Sub
    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = txt_bandwidth.Text
    End Sub
    ''' <summary>
    ''' Pressing Enter in the data box starts a plot run through the main window's plot definition,
    ''' passing Nothing for sender and event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                ' The chosen data-set name goes into the data text box; the loop below loads that
                ' set's columns into both column pickers.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim li_string As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    'search for the used data frame
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            li_string.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        'init the combo box with the content of the data table
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = li_string

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = li_string

                        ' The geom editor is refreshed after a new data set is chosen.
                        txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next
                ' Resetting to -1 lets the same entry be picked again. It raises SelectionChanged
                ' once more, but the SelectedIndex > -1 test makes that second call do nothing.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' x is stored exactly as typed, so column names combined by the picker below reach the
            ' object unchanged.
            CurrentObject.x = txt_X.Text

        End If
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the picked column instead of replacing the text. For
                ' example, with txt_X holding "a", picking "b" with Right Shift held gives "ab".
                If Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Clearing the selection turns the combo into a one-shot picker; the re-raised
                ' event fails the > -1 test and does nothing.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If Me.cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    ' Same Right Shift append rule as for x; the resulting text change is saved to
                    ' y by txt_y_TextChanged.
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    ''' <summary>
    ''' Reverses the mapping used at load: index 0, 1 and 2 store "NA", "FALSE" and "TRUE". Any
    ''' other index leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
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
        ' The clicked menu item's Tag holds a preset value, read late-bound through sender.
        ' Assigning it to the text box fires txt_bandwidth_TextChanged, which stores it in the
        ' object.
        txt_bandwidth.Text = sender.Tag
    End Sub

    Private Sub txt_from_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' from and _to are kept as raw text, with no parsing or range check here.
        CurrentObject.from = txt_from.Text
    End Sub

    Private Sub txt_to_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject._to = txt_to.Text
    End Sub

    Private Sub chb_calc_ecdf_Checked(sender As Object, e As RoutedEventArgs)
        ' Guarded so the IsChecked assignment during the first load does not write back.
        If firstLoad = False Then
            CurrentObject.calc_ecdf = True
        End If
    End Sub

    Private Sub chb_calc_ecdf_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.calc_ecdf = False
        End If
    End Sub

    Private Sub txt_quantiles_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' quantiles is stored as the raw text of the box, in whatever form the user types.
        CurrentObject.quantiles = txt_quantiles.Text
    End Sub
End Class
