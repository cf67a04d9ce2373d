''' <summary>
''' Edits one stat_qq_point, held in CurrentObject, through a WPF panel. CurrentObject must be set
''' before the panel loads. On the first Loaded event the code copies the object's fields into the
''' controls and fills the dataset and column pick lists from My.Application.lst_DataSets. It then
''' clears firstLoad, and after that the change handlers write each edit straight back to the
''' object. Only the sample, dataset and detrend handlers check firstLoad; the rest also write back
''' while Loaded is filling their controls, which stores the same values again.
''' </summary>
Public Class prop_stat_qq_point

    Property CurrentObject As DataClass.stat_qq_point
    ''' <summary>
    ''' Stays True until the first Loaded pass ends. Handlers that test it ignore events raised by
    ''' that initial fill, and a later Loaded event skips the setup, so the controls are not reset.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_qq_point_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            ' Each sub-control is given the object before its RefreshGUI is called, so the refresh
            ' sees the current object.
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.txt_stat_geom.m_geom = Me.CurrentObject.m_geom
            Me.txt_stat_geom.obj = Me.CurrentObject
            Me.txt_stat_geom.RefreshGUI()

            ' Dataset names are collected in list order as the choices for cb_Data.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            Me.cb_Data.ItemsSource = lst
            Me.txt_Data.txt_T.Text = Me.CurrentObject.Data
            Me.txt_Data.Obj = Me.CurrentObject

            Me.txt_sample.Text = Me.CurrentObject.sample

            ' The sample columns are loaded from the parent's dataset first, then from the
            ' object's own Data if that is set. The second block therefore wins. If the matching
            ' dataset has Columns set to Nothing, the loop stops and cb_sample keeps its earlier
            ' list.
            If Not Me.CurrentObject.parent.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = Me.CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst2 As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.count - 1
                            lst2.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        ' Clearing ItemsSource before assigning the new list replaces the combo's
                        ' items outright.
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = lst2
                        Exit For
                    End If
                Next
            End If

            If Not Me.CurrentObject.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = Me.CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst2 As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.count - 1
                            lst2.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = lst2
                        Exit For
                    End If
                Next
            End If

            Me.txt_distributio.Text = Me.CurrentObject.distribution
            Me.txt_dparams.Text = Me.CurrentObject.dparams
            Me.txt_qtype.Text = Me.CurrentObject.qtype
            Me.txt_qprobs.Text = Me.CurrentObject.qprobs

            If Me.CurrentObject.detrend Then
                Me.cb_detrend.IsChecked = True
            Else
                Me.cb_detrend.IsChecked = False
            End If

            If Me.CurrentObject.na_rm Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If Me.CurrentObject.inherit_aes Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            ' show_legend is stored as the text NA, FALSE or TRUE, which maps to combo indices 0,
            ' 1 and 2. Any other text leaves the selection unchanged.
            If Me.CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf Me.CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf Me.CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            ' From here on, the handlers that check firstLoad write edits back to the object.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_qtype_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.qtype = Me.txt_qtype.Text
    End Sub

    Private Sub txt_qprobs_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.qprobs = Me.txt_qprobs.Text
    End Sub

    Private Sub txt_sample_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            Me.CurrentObject.sample = Me.txt_sample.Text
        End If
    End Sub

    ''' <summary>
    ''' The combo works as a picker rather than holding a value. The chosen column replaces
    ''' txt_sample's text, or is appended to it while Right Shift is down: with text "a", picking
    ''' "b" gives "ab". Resetting SelectedIndex to -1 lets the same column be picked again. The
    ''' event that the reset raises is ignored by the &gt; -1 test.
    ''' </summary>
    Private Sub cb_sample_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If Me.cb_sample.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_sample.Text &= Me.cb_sample.SelectedItem
                Else
                    Me.txt_sample.Text = Me.cb_sample.SelectedItem
                End If
                Me.cb_sample.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_distributio_TextChanged(sender As Object, e As TextChangedEventArgs)
        Me.CurrentObject.distribution = Me.txt_distributio.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The menu item's Tag is wrapped in double quotes, so a Tag of abc becomes "abc". Setting
        ' the text then fires txt_distributio_TextChanged, which stores it in distribution.
        Me.txt_distributio.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter in the data box runs the plot through the main window's plot definition
        ' button handler, passing Nothing for both arguments.
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset puts its name into txt_Data, rebuilds the cb_sample column list and
    ''' refreshes txt_stat_geom. The list and refresh happen only when a dataset with that name has
    ''' non-null Columns. The selection is then reset to -1, as in cb_sample, so the same dataset
    ''' can be chosen again.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If Me.cb_Data.SelectedIndex > -1 Then
                Me.txt_Data.txt_T.Text = Me.cb_Data.SelectedItem
                Dim lst As New List(Of String)

                For j = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(j).Name = Me.cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(j).Columns) Then
                            Exit For
                        End If
                        For i = 0 To My.Application.lst_DataSets(j).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(j).Columns(i))
                        Next
                        Me.cb_sample.ItemsSource = Nothing
                        Me.cb_sample.ItemsSource = lst
                        Me.txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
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

    ''' <summary>
    ''' This is the reverse of the mapping used in Loaded; a selection of -1 changes nothing.
    ''' </summary>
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

    Private Sub cb_detrend_Checked(sender As Object, e As RoutedEventArgs)
        ' Setting IsChecked during Loaded raises this event, so the write is skipped until
        ' firstLoad is cleared.
        If Not firstLoad Then
            Me.CurrentObject.detrend = True
        End If
    End Sub

    Private Sub cb_detrend_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            Me.CurrentObject.detrend = False
        End If
    End Sub
End Class
