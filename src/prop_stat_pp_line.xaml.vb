' A WPF property panel that edits one stat_pp_line object held in CurrentObject. On the first
' Loaded event it connects child editor controls to that object, fills the data-set and column
' pick lists from My.Application.lst_DataSets, and copies the object's fields into the controls.
' After that, the change handlers write control values back into the object. The firstLoad flag
' stops several handlers from writing back while the controls are being filled, and it is cleared
' only at the end of the load routine. Pressing Enter in the data box runs the plot through the
' main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Xceed.Wpf.AvalonDock.Controls
Imports Xceed.Wpf.AvalonDock.Layout
''' <summary>
''' Interaction logic for prop_stat_pp_line.xaml
''' </summary>
Partial Class prop_stat_pp_line
    ''' <summary>
    ''' Must be set before the control loads, because the Loaded handler reads this object and its
    ''' parent directly.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_pp_line
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Loaded can fire again when the control is re-attached to the visual tree, so this flag
    ''' limits initialization to one run. Handlers that test it ignore events raised while the
    ''' controls are being filled.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_pp_line_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            'geom connect
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_sample.Text = CurrentObject.sample
            ' Columns are listed first from the parent's data set and then replaced if the object
            ' names its own data set, so the object's own Data wins. For example, parent Data
            ' "df1" and own Data "df2" leaves df2's columns in cb_sample. A matching set with no
            ' Columns exits the loop and leaves the list as it was.
            If CurrentObject.parent.Data <> "" Then
                For ic = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(ic).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(ic).Columns) Then Exit For
                        Dim lstColumns As New List(Of String)
                        For ix As Integer = 0 To My.Application.lst_DataSets(ic).Columns.Count - 1
                            lstColumns.Add(My.Application.lst_DataSets(ic).Columns(ix))
                        Next
                        cb_sample.ItemsSource = Nothing
                        cb_sample.ItemsSource = lstColumns
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For ic = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(ic).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(ic).Columns) Then Exit For
                        Dim lstColumns As New List(Of String)
                        For ix As Integer = 0 To My.Application.lst_DataSets(ic).Columns.Count - 1
                            lstColumns.Add(My.Application.lst_DataSets(ic).Columns(ix))
                        Next
                        cb_sample.ItemsSource = Nothing
                        cb_sample.ItemsSource = lstColumns
                        Exit For
                    End If
                Next
            End If

            txt_ab.Text = CurrentObject.ab

            If CurrentObject.detrend = True Then
                cb_detrend.IsChecked = True
            Else
                cb_detrend.IsChecked = False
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

            ' Index 0, 1 and 2 map to "NA", "FALSE" and "TRUE", the same mapping used in
            ' cb_ShowLegend_SelectionChanged; any other stored value leaves the selection
            ' untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared last, so the guarded handlers ignore events raised by the assignments above.
            ' The unguarded ones only write back the value just read.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' No firstLoad check here, so during load this writes back the same ab value that was just
    ''' read.
    ''' </summary>
    Private Sub txt_ab_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ab = txt_ab.Text
    End Sub

    Private Sub txt_sample_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.sample = txt_sample.Text
    End Sub

    ''' <summary>
    ''' The combo box works as a picker. Choosing a column puts its name into txt_sample, or appends
    ''' it while Right Shift is held (text "x" plus column "y" gives "xy"). That text change then
    ''' reaches CurrentObject.sample through txt_sample_TextChanged.
    ''' </summary>
    Private Sub cb_sample_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_sample.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_sample.Text = txt_sample.Text & cb_sample.SelectedItem
            Else
                txt_sample.Text = cb_sample.SelectedItem
            End If
            ' Resetting to -1 lets the same column be picked again. The SelectionChanged event
            ' this raises has index -1 and is ignored by the check above.
            cb_sample.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Sender and event args are passed as Nothing, so the run-plot handler must not rely
            ' on them.
            CType(My.Application.MainWindow, Norvetix.MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a data set writes its name into txt_Data's inner text box and reloads cb_sample
    ''' with that set's columns. The selection is then reset to -1 so the list keeps acting as a
    ''' picker.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem

            'combobox sample
            Dim lst As New List(Of String)
            For ic = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(ic).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(ic).Columns) Then Exit For
                    For ix As Integer = 0 To My.Application.lst_DataSets(ic).Columns.Count - 1
                        lst.Add(My.Application.lst_DataSets(ic).Columns(ix))
                    Next
                    cb_sample.ItemsSource = Nothing
                    cb_sample.ItemsSource = lst
                    ' The geometry editor is refreshed only when a matching data set with Columns
                    ' is found.
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next

            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Any other index, such as -1, leaves show_legend unchanged.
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

    ''' <summary>
    ''' Unlike the na_rm and inherit_aes handlers, this one is guarded, so setting IsChecked during
    ''' load does not write detrend back.
    ''' </summary>
    Private Sub cb_detrend_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.detrend = True
    End Sub

    Private Sub cb_detrend_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.detrend = False
    End Sub

End Class
