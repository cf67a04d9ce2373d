' A WPF property panel that edits the single stat_pp_point held in CurrentObject, which must be
' set before the panel loads. On its first Loaded event it copies the object's fields into the
' controls and fills the two pickers from My.Application.lst_DataSets, matching data sets by name.
' Afterwards each control's change handler writes its value back into the object. The firstLoad
' flag separates the two phases, but only the sample, sample-picker, data-picker and detrend
' handlers check it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DataClass

Public Class prop_stat_pp_point
    Property CurrentObject As stat_pp_point

    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the guarded handlers ignore the changes the
    ''' fill itself makes to the controls.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_pp_point_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded again when the element re-enters the visual tree, so the flag keeps
        ' the fill to one pass and user edits are not overwritten.
        If Me.firstLoad Then
            txt_StatPos.objs = Me.CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = Me.CurrentObject.m_geom
            txt_stat_geom.obj = Me.CurrentObject
            txt_stat_geom.RefreshGUI()
            ' The data-set names feed cb_Data in lst_DataSets order.
            Dim lst_Data As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst_Data.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst_Data
            Me.txt_Data.txt_T.Text = Me.CurrentObject.Data
            Me.txt_Data.Obj = Me.CurrentObject
            Me.txt_sample.Text = Me.CurrentObject.sample
            ' The parent's data set fills cb_sample first. If the object names its own data set,
            ' the block below replaces that list. For example, parent Data "a" and own Data "b"
            ' leave cb_sample listing b's columns. If no name matches, or the match has Columns
            ' Nothing, the list is left as it was.
            If Not Me.CurrentObject.parent.Data = "" Then
                For j As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(j).Name = Me.CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(j).Columns) Then
                            Exit For
                        End If
                        Dim lst_Columns As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(j).Columns.Count - 1
                            lst_Columns.Add(My.Application.lst_DataSets(j).Columns(k))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = lst_Columns
                        Exit For
                    End If
                Next
            End If
            If Not Me.CurrentObject.Data = "" Then
                For j As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(j).Name = Me.CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(j).Columns) Then
                            Exit For
                        End If
                        Dim lst_Columns As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(j).Columns.Count - 1
                            lst_Columns.Add(My.Application.lst_DataSets(j).Columns(k))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = lst_Columns
                        Exit For
                    End If
                Next
            End If
            Me.txt_distributio.Text = Me.CurrentObject.distribution
            Me.txt_dparams.Text = Me.CurrentObject.dparams
            If Me.CurrentObject.detrend = True Then
                Me.cb_detrend.IsChecked = True
            Else
                Me.cb_detrend.IsChecked = False
            End If
            If Me.CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If
            If Me.CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If
            ' show_legend is a string mapped to the combo index as 0 NA, 1 FALSE and 2 TRUE, the
            ' same mapping that cb_ShowLegend_SelectionChanged writes back. Any other value leaves
            ' the selection untouched.
            If Me.CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf Me.CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf Me.CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If
            Me.firstLoad = False
        End If
    End Sub

    Private Sub txt_sample_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.sample = Me.txt_sample.Text
        End If
    End Sub

    Private Sub cb_sample_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If Me.firstLoad = False Then
            ' cb_sample works as a picker, not a stored choice. The picked column goes into
            ' txt_sample, whose handler saves it to the object. The selection is then reset to -1
            ' so the same column can be picked again, and the SelectionChanged event that reset
            ' raises is skipped by this check.
            If Me.cb_sample.SelectedIndex > -1 Then
                ' Holding Right Shift appends instead of replacing. For example, text "x" plus
                ' picked "y" gives "xy".
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_sample.Text = Me.txt_sample.Text & Me.cb_sample.SelectedItem
                Else
                    Me.txt_sample.Text = Me.cb_sample.SelectedItem
                End If
                Me.cb_sample.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_distributio_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        Me.CurrentObject.distribution = txt_distributio.Text
    End Sub

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The clicked menu item's Tag is wrapped in double quotes, so Tag norm becomes "norm"
        ' including the quote characters. This then flows to the object through
        ' txt_distributio_TextChanged.
        Me.txt_distributio.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter in the data box starts the main window's plot run directly, passing Nothing
            ' for both handler arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not Me.firstLoad Then
            If Me.cb_Data.SelectedIndex > -1 Then
                ' Picking a data-set name writes it into txt_Data and reloads cb_sample with that
                ' set's columns. txt_stat_geom is refreshed only when a match with non-Nothing
                ' Columns is found.
                Me.txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim lst_Columns As New List(Of String)
                For j As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(j).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(j).Columns) Then
                            Exit For
                        End If
                        For k As Integer = 0 To My.Application.lst_DataSets(j).Columns.Count - 1
                            lst_Columns.Add(My.Application.lst_DataSets(j).Columns(k))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = lst_Columns
                        Me.txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Resetting the selection raises this handler again with index -1, which the check
                ' above ignores.
                Me.cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            Me.CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            Me.CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            Me.CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_dparams_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.dparams = Me.txt_dparams.Text
    End Sub

    ''' <summary>
    ''' Unlike na_rm and inherit_aes, detrend is written only after the first load, so setting the
    ''' box during the fill does not touch the object.
    ''' </summary>
    Private Sub cb_detrend_Checked(sender As Object, e As RoutedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.detrend = True
        End If
    End Sub

    Private Sub cb_detrend_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.detrend = False
        End If
    End Sub
End Class
