' Edits a stat_qq_line object in a WPF panel: on the first Loaded event it copies the object's
' fields into the controls and fills the dataset and column pickers from the application's dataset
' list, and afterwards each control's change handler writes its value back to the object. The
' firstLoad flag separates that initial population from user edits; only some handlers check it.
' The dataset and column combo boxes act as one-shot inserters that copy the picked name into a
' text box and then clear their selection. Pressing Enter in the data box runs the plot through
' the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_qq_line

    ''' <summary>
    ''' Must be assigned before the panel loads, because the Loaded handler dereferences it and its
    ''' parent without a null check.
    ''' </summary>
    Public Property CurrentObject As Norvetix.DataClass.stat_qq_line
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the guarded handlers ignore the values
    ''' written during population, and later Loaded events do not repopulate the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub prop_stat_qq_line_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.txt_stat_geom.m_geom = Me.CurrentObject.m_geom
            Me.txt_stat_geom.obj = Me.CurrentObject
            Me.txt_stat_geom.RefreshGUI()

            'DATASET
            Dim tempData As New List(Of String)
            ' Dataset names are added in list order; an empty dataset list leaves the combo box
            ' empty.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1 : tempData.Add(My.Application.lst_DataSets(i).Name) : Next
            Me.cb_Data.ItemsSource = tempData

            Me.txt_Data.txt_T.Text = Me.CurrentObject.Data
            Me.txt_Data.Obj = Me.CurrentObject
            Me.txt_sample.Text = CurrentObject.sample

            ' The parent's dataset columns are loaded first. If the object has its own Data, the
            ' block below replaces them, so the object's own dataset wins. A matching dataset
            ' whose Columns is Nothing leaves the current list unchanged.
            If CurrentObject.parent.Data <> "" Then

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim tempArg As New List(Of String)
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1

                            tempArg.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = tempArg
                        Exit For
                    End If
                Next



            End If
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim tempArg As New List(Of String)
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            tempArg.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = tempArg
                        Exit For
                    End If
                Next
            End If
            Me.txt_distributio.Text = CurrentObject.distribution
            Me.txt_dparams.Text = CurrentObject.dparams
            Me.txt_qtype.Text = CurrentObject.qtype
            Me.txt_qprobs.Text = CurrentObject.qprobs
            ' While firstLoad is still True, the detrend handlers ignore these assignments, but
            ' the na_rm and inherit_aes handlers write the same value straight back.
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


            ' Maps "NA" to 0, "FALSE" to 1 and "TRUE" to 2. Any other value leaves the selection
            ' as it is. Setting the index raises cb_ShowLegend_SelectionChanged, which writes the
            ' same string back.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only here, so every handler raised by the assignments above still sees True.
            firstLoad = False
        End If




    End Sub

    ''' <summary>
    ''' This handler has no firstLoad check, so it also runs while Loaded fills the box, storing the
    ''' value it just read.
    ''' </summary>
    Private Sub txt_qtype_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.qtype = Me.txt_qtype.Text
    End Sub

    Private Sub txt_qprobs_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.qprobs = Me.txt_qprobs.Text
    End Sub
    Private Sub txt_sample_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The guard stops the Text assigned during loading from being written back.
        If firstLoad = False Then Me.CurrentObject.sample = Me.txt_sample.Text
    End Sub
    Private Sub cb_sample_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_sample.SelectedIndex > -1 Then
            ' Holding right Shift appends the column name, so text "a" plus a pick of "b" gives
            ' "ab". Otherwise the pick replaces the text.
            If System.Windows.Input.Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_sample.Text &= cb_sample.SelectedItem
            Else
                txt_sample.Text = cb_sample.SelectedItem
            End If

            ' Resetting to -1 raises this handler again, and the SelectedIndex > -1 test ignores
            ' that call. It also lets the same column be picked twice in a row.
            cb_sample.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_distributio_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.distribution = Me.txt_distributio.Text
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Wraps the menu item's Tag in double quotes, so a Tag of qnorm yields "qnorm". The
        ' TextChanged handler then stores that as the distribution.
        Me.txt_distributio.Text = """" & sender.Tag & """"
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Passes Nothing for both sender and arguments to the plot definition's run handler.
        If e.Key = Key.Enter Then CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            ' Writes the name into txt_Data's inner text box, then reloads the column picker with
            ' that dataset's columns and refreshes txt_stat_geom.
            Me.txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim tempArg As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = Me.cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                    For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        tempArg.Add(My.Application.lst_DataSets(i).Columns(c))
                    Next
                    Me.cb_sample.ItemsSource = Nothing
                    Me.cb_sample.ItemsSource = tempArg
                    Me.txt_stat_geom.RefreshGUI()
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
    ''' Inverse of the mapping in Loaded. Any other index, such as -1, leaves show_legend unchanged.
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

    Private Sub txt_dparams_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.dparams = txt_dparams.Text
    End Sub

    Private Sub cb_detrend_Checked(sender As Object, e As RoutedEventArgs)
        ' Guarded like the sample box, so the state copied in during loading is not written back.
        If firstLoad = False Then Me.CurrentObject.detrend = True
    End Sub

    Private Sub cb_detrend_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then Me.CurrentObject.detrend = False
    End Sub
End Class
