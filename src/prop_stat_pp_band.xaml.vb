' Edits one stat_pp_band object, held in CurrentObject, through this property panel. On the first
' Loaded event, the object's fields are copied into the controls, and the dataset and column
' pickers are filled from the application's dataset list. After that, control events write each
' edit back to the object. The firstLoad flag separates filling from editing: the sample,
' dataset-picker and detrend handlers ignore events while it is set, but the other handlers don't
' check it and write the loaded values straight back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_pp_band
        ''' <summary>
        ''' Must be set before the panel loads, because Loaded reads it and its parent without a
        ''' null check.
        ''' </summary>
        Public Property CurrentObject As DataClass.stat_pp_band

        ''' <summary>
        ''' Stays true until the first Loaded pass ends, so a later Loaded event does not reload the
        ''' controls over the user's edits.
        ''' </summary>
        Dim firstLoad As Boolean = True
        Private Sub prop_stat_pp_band_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
            If firstLoad Then

                txt_StatPos.objs = CurrentObject
                txt_StatPos.RefreshGUI()

                txt_stat_geom.m_geom = CurrentObject.m_geom
                txt_stat_geom.obj = CurrentObject
                txt_stat_geom.RefreshGUI()

                Dim lst = New List(Of String)
                ' cb_Data lists every dataset name, in the order of the application's list.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    lst.Add(My.Application.lst_DataSets(i).Name)
                Next
                cb_Data.ItemsSource = lst

                txt_Data.txt_T.Text = CurrentObject.Data
                txt_Data.Obj = CurrentObject

                txt_sample.Text = CurrentObject.sample

                ' The parent's dataset fills the column picker first. If the object names its own
                ' dataset, the next block runs afterwards and replaces the list, so with parent
                ' df1 and own df2 the picker shows df2's columns.
                If CurrentObject.parent.Data <> "" Then
                    For i = 0 To My.Application.lst_DataSets.Count - 1
                        If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                            ' A matching dataset with no Columns leaves the picker as it was.
                            If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                            Dim lst2 = New List(Of String)
                            For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                lst2.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next
                            ' The source is cleared before the new list is assigned.
                            cb_sample.ItemsSource = Nothing
                            cb_sample.ItemsSource = lst2
                            Exit For
                        End If
                    Next
                End If

                If CurrentObject.Data <> "" Then
                    For i = 0 To My.Application.lst_DataSets.Count - 1
                        If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                            If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                            Dim lst2 = New List(Of String)
                            For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                lst2.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next
                            cb_sample.ItemsSource = Nothing
                            cb_sample.ItemsSource = lst2
                            Exit For
                        End If
                    Next
                End If

                txt_distributio.Text = CurrentObject.distribution
                txt_dparams.Text = CurrentObject.dparams
                txt_b.Text = CurrentObject.B
                txt_conf.Text = CurrentObject.conf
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


                ' Only "NA", "FALSE" and "TRUE" select an entry (indexes 0, 1 and 2); any other
                ' value leaves the selection untouched.
                If CurrentObject.show_legend = "NA" Then
                    cb_ShowLegend.SelectedIndex = 0
                ElseIf CurrentObject.show_legend = "FALSE" Then
                    cb_ShowLegend.SelectedIndex = 1
                ElseIf CurrentObject.show_legend = "TRUE" Then
                    cb_ShowLegend.SelectedIndex = 2
                End If

                ' Cleared only here, after every control is filled, so the guarded handlers skip
                ' the assignments above.
                firstLoad = False
            End If
        End Sub
        Private Sub txt_sample_TextChanged(sender As Object, e As TextChangedEventArgs)


            If firstLoad Then Exit Sub
            CurrentObject.sample = txt_sample.Text

        End Sub
        Private Sub cb_sample_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)


            If firstLoad = True Then Exit Sub
            ' The picker works as a one-shot insert. Holding right Shift appends the column name
            ' to the sample text, and otherwise it replaces the text. The index is then reset to
            ' -1, so the same column can be picked again, and that reset re-enters this handler,
            ' where the -1 check stops it.
            If cb_sample.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_sample.Text &= cb_sample.SelectedItem
                Else
                    txt_sample.Text = cb_sample.SelectedItem
                End If
                cb_sample.SelectedIndex = -1
            End If

        End Sub
        Private Sub txt_distributio_TextChanged(sender As Object, e As TextChangedEventArgs)

            CurrentObject.distribution = txt_distributio.Text

        End Sub
        Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
            ' The clicked item's Tag is wrapped in double quotes, so a Tag of abc becomes "abc" in
            ' the distribution field.
            txt_distributio.Text = """" & sender.Tag & """"
        End Sub
        Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
            If e.Key = Key.Enter Then
                ' Pressing Enter in the data field runs the main window's plot action, passing
                ' Nothing for sender and event arguments.
                CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
            End If
        End Sub
        Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)


            If firstLoad = True Then Exit Sub
            If cb_Data.SelectedIndex > -1 Then
                ' The chosen dataset name becomes the object's data text. Its columns then replace
                ' the sample picker's list, and the geom field refreshes only when that dataset
                ' has columns.
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim lst = New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_sample.ItemsSource = Nothing
                        cb_sample.ItemsSource = lst
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next

                ' Resetting lets the same dataset be chosen again, and the re-entered handler
                ' ignores -1.
                cb_Data.SelectedIndex = -1
            End If

        End Sub
        ''' <summary>
        ''' The checkbox handlers for na_rm and inherit_aes have no firstLoad guard, so setting
        ''' IsChecked during load writes the same value back.
        ''' </summary>
        Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
            CurrentObject.na_rm = True
        End Sub
        Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
            CurrentObject.na_rm = False
        End Sub
        Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

            ' Maps indexes 0, 1 and 2 back to the strings used at load. This also runs when load
            ' sets SelectedIndex.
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
        Private Sub txt_b_TextChanged(sender As Object, e As TextChangedEventArgs)
            CurrentObject.B = txt_b.Text
        End Sub
        Private Sub txt_conf_TextChanged(sender As Object, e As TextChangedEventArgs)
            CurrentObject.conf = txt_conf.Text
        End Sub
        Private Sub cb_detrend_Checked(sender As Object, e As RoutedEventArgs)
            ' Guarded, unlike the other checkboxes, so the initial IsChecked assignment is not
            ' written back.
            If firstLoad = True Then Exit Sub
            CurrentObject.detrend = True
        End Sub
        Private Sub cb_detrend_Unchecked(sender As Object, e As RoutedEventArgs)
            If firstLoad = True Then Exit Sub
            CurrentObject.detrend = False
        End Sub
    End Class
