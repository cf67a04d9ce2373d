' A WPF property panel that edits one stat_qq object. On its first Loaded event it copies the
' object's fields into the controls and fills the dataset and column pickers from
' My.Application.lst_DataSets. After that, control events write edits straight back to
' CurrentObject. The firstLoad flag keeps the text and selection handlers from writing back while
' the controls are being filled. CurrentObject must be set before the panel loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Partial Public Class prop_stat_qq
    ''' <summary>
    ''' Must be assigned before Loaded fires, since the load handler reads its fields and its parent
    ''' without a null check.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_qq
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so setup runs once even if Loaded fires again,
    ''' and guarded handlers skip writes while controls are filled.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_stat_qq_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()
            ' Offers every dataset name, in list order, as a choice in cb_Data.
            Dim Names As New List(Of String)
            'Lägg till alla datamängder
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                Names.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = Names
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_sample.Text = CurrentObject.sample
            ' The parent's dataset fills the sample column list first. If the object has its own
            ' Data, the next block runs afterwards and replaces the list, so the object's own
            ' dataset wins. A matching dataset with no Columns leaves the list unchanged.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim _TempList As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            _TempList.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = _TempList
                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim _TempList As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            _TempList.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = _TempList
                        Exit For
                    End If
                Next
            End If
            txt_distribution.Text = CurrentObject.distribution
            txt_dparams.Text = CurrentObject.dparams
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
            ' The index order 0 NA, 1 FALSE, 2 TRUE must match cb_ShowLegend_SelectionChanged. Any
            ' other stored value leaves the selection as it is.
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
    Private Sub txt_sample_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Column picks from cb_sample also reach CurrentObject through this handler, because
            ' they only change txt_sample.Text.
            CurrentObject.sample = txt_sample.Text
        End If
    End Sub
    Private Sub cb_sample_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The combo acts as a one-shot picker. With right Shift held, the column is appended, so
        ' sample "x" plus pick "y" gives "xy". Otherwise the column replaces the text. Resetting
        ' to -1 fires this handler again, which the > -1 check ignores, and lets the same column
        ' be picked twice.
        If firstLoad = False AndAlso cb_sample.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_sample.Text = txt_sample.Text & cb_sample.SelectedItem
            Else
                txt_sample.Text = cb_sample.SelectedItem
            End If
            cb_sample.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_distribution_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.distribution = txt_distribution.Text
        End If
    End Sub
    Private Sub txt_dparams_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.dparams = txt_dparams.Text
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the data box reruns the plot through the main window's button
            ' handler, passing Nothing for both arguments.
            Dim MainWin As MainWindow = My.Application.MainWindow
            MainWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The menu item's Tag holds the distribution text. Setting the box fires
        ' txt_distribution_TextChanged, which stores it once loading is done.
        txt_distribution.Text = sender.Tag
    End Sub
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            ' The chosen name is written into the data box. The column list and the geom panel
            ' refresh only if a dataset of that name with Columns is found.
            txt_Data.txt_T.Text = cb_Data.SelectedItem
            Dim _TempList As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                        Exit For
                    End If
                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1

                        _TempList.Add(My.Application.lst_DataSets(i).Columns(j))

                    Next
                    Me.cb_sample.ItemsSource = Nothing
                    Me.cb_sample.ItemsSource = _TempList
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            cb_Data.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Not guarded by firstLoad, so setting IsChecked during load fires this and stores the value
    ''' just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Also runs during load, when SelectedIndex is set from show_legend, writing back the same
        ' string.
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
