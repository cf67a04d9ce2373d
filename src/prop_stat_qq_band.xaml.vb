' Edits the fields of a DataClass.stat_qq_band object from a WPF panel. On the first Loaded event
' it copies the object's values into the controls and fills the data-set and column combo boxes
' from My.Application.lst_DataSets. After that, each control's change handler writes the edited
' value back to the object. The firstLoad flag is shared by the loader and several handlers, and
' those handlers ignore events raised while the loader is filling the controls. The data and
' sample combo boxes work as pickers: choosing an item copies it into a text box, and the
' selection is then reset to -1.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup

Public Class prop_stat_qq_band

    ''' <summary>
    ''' Every handler dereferences this without a null check, so it must be assigned before the
    ''' Loaded event fires.
    ''' </summary>
    Private _CurrentObject As DataClass.stat_qq_band

    Public Property CurrentObject() As DataClass.stat_qq_band
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.stat_qq_band)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes and is never set back, so a later Loaded
    ''' event does not re-read the object into the controls.
    ''' </summary>
    Private firstLoad As Boolean = True

#Region " Events "


    Private Sub prop_stat_qq_band_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        If firstLoad Then

            ' txt_StatPos and txt_stat_geom are handed the object itself, and then their
            ' RefreshGUI is called so they show its current values.
            txt_StatPos.objs = CurrentObject : txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' Built only on first load, so data sets added later do not appear in cb_Data while
            ' this panel instance lives.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_sample.Text = CurrentObject.sample
            ' The column list is taken from the parent's data set first, and the block below
            ' replaces it when this layer names its own Data. For example, with parent Data "df1"
            ' and layer Data "df2", cb_sample lists df2's columns; with layer Data "", it lists
            ' df1's. If the matching set has Columns = Nothing, the loop exits and cb_sample keeps
            ' its previous list.
            If CurrentObject.parent.Data <> "" Then


                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim Columns = New List(Of String)

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            Columns.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_sample.ItemsSource = Nothing
                        cb_sample.ItemsSource = Columns

                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then


                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim Columns = New List(Of String)

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            Columns.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_sample.ItemsSource = Nothing
                        cb_sample.ItemsSource = Columns

                        Exit For
                    End If
                Next
            End If

            txt_distributio.Text = CurrentObject.distribution
            txt_dparams.Text = CurrentObject.dparams
            txt_qtype.Text = CurrentObject.qtype
            txt_qprobs.Text = CurrentObject.qprobs

            ' bandType holds a quoted literal, such as the eight-character string "normal"
            ' including its quotes. A value that matches none of the three leaves cb_bandType at
            ' its default selection.
            If CurrentObject.bandType = """normal""" Then
                cb_bandType.SelectedIndex = 0
            ElseIf CurrentObject.bandType = """bs""" Then
                cb_bandType.SelectedIndex = 1
            ElseIf CurrentObject.bandType = """ts""" Then
                cb_bandType.SelectedIndex = 2
            End If
            ' The mu and sigma rows are shown only for index 2 ("ts"). The same rule is repeated
            ' in cb_bandType_SelectionChanged, so both places must change together.
            If cb_bandType.SelectedIndex = 2 Then
                lbl_mu.Visibility = Windows.Visibility.Visible
                txt_mu.Visibility = Windows.Visibility.Visible
                img_mu.Visibility = Windows.Visibility.Visible
                lbl_sigma.Visibility = Windows.Visibility.Visible
                txt_sigma.Visibility = Windows.Visibility.Visible
                img_sigma.Visibility = Windows.Visibility.Visible
            Else
                lbl_mu.Visibility = Windows.Visibility.Collapsed
                txt_mu.Visibility = Windows.Visibility.Collapsed
                img_mu.Visibility = Windows.Visibility.Collapsed
                lbl_sigma.Visibility = Windows.Visibility.Collapsed
                txt_sigma.Visibility = Windows.Visibility.Collapsed
                img_sigma.Visibility = Windows.Visibility.Collapsed
            End If

            txt_b.Text = CurrentObject.B
            txt_conf.Text = CurrentObject.conf
            txt_mu.Text = CurrentObject.mu
            txt_sigma.Text = CurrentObject.sigma

            If CurrentObject.detrend Then
                cb_detrend.IsChecked = True
            Else
                cb_detrend.IsChecked = False
            End If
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

            ' Index 0 maps to NA, 1 to FALSE and 2 to TRUE. cb_ShowLegend_SelectionChanged uses
            ' the reverse mapping, and the two must stay in step.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' Cleared last, so the guarded handlers skip the change events raised by the
            ' assignments above.
            firstLoad = False
        End If

    End Sub
  
    Private Sub txt_qtype_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.qtype = txt_qtype.Text
    End Sub
    Private Sub txt_qprobs_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.qprobs = txt_qprobs.Text
    End Sub
    ''' <summary>
    ''' Guarded, so the loader's own SelectedIndex assignment does not rewrite bandType. The
    ''' index-to-literal mapping must match the loader's.
    ''' </summary>
    Private Sub cb_bandType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_bandType.SelectedIndex = 0 Then
                CurrentObject.bandType = """normal"""
            ElseIf cb_bandType.SelectedIndex = 1 Then
                CurrentObject.bandType = """bs"""
            ElseIf cb_bandType.SelectedIndex = 2 Then
                CurrentObject.bandType = """ts"""
            End If
            If cb_bandType.SelectedIndex = 2 Then
                lbl_mu.Visibility = Windows.Visibility.Visible
                txt_mu.Visibility = Windows.Visibility.Visible
                img_mu.Visibility = Windows.Visibility.Visible
                lbl_sigma.Visibility = Windows.Visibility.Visible
                txt_sigma.Visibility = Windows.Visibility.Visible
                img_sigma.Visibility = Windows.Visibility.Visible
            Else
                lbl_mu.Visibility = Windows.Visibility.Collapsed
                txt_mu.Visibility = Windows.Visibility.Collapsed
                img_mu.Visibility = Windows.Visibility.Collapsed
                lbl_sigma.Visibility = Windows.Visibility.Collapsed
                txt_sigma.Visibility = Windows.Visibility.Collapsed
                img_sigma.Visibility = Windows.Visibility.Collapsed
            End If
        End If
    End Sub
    Private Sub txt_mu_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.mu = txt_mu.Text
    End Sub
    Private Sub txt_sigma_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.sigma = txt_sigma.Text
    End Sub
    ''' <summary>
    ''' Guarded, so filling txt_sample at load does not write back to the object, and neither does
    ''' any change made while firstLoad is still set.
    ''' </summary>
    Private Sub txt_sample_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.sample = txt_sample.Text
        End If
    End Sub
    ''' <summary>
    ''' While Right Shift is held, the picked column is appended with no separator. For example,
    ''' text "x" plus a picked "y" gives "xy". Without Right Shift, the text is replaced by the
    ''' picked column.
    ''' </summary>
    Private Sub cb_sample_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then

            If cb_sample.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_sample.Text = txt_sample.Text & cb_sample.SelectedItem
                Else
                    txt_sample.Text = cb_sample.SelectedItem
                End If
                ' Resetting the selection raises SelectionChanged again, which the > -1 test
                ' ignores. The reset also lets the same column be picked twice in a row.
                cb_sample.SelectedIndex = -1
            End If
        End If

    End Sub

    Private Sub txt_distributio_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.distribution = txt_distributio.Text
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Wraps the menu item's Tag in double quotes, so a Tag of X becomes the text "X". The
        ' TextChanged handler of txt_distributio then stores it as the distribution.
        txt_distributio.Text = """" & sender.Tag & """"
    End Sub

    ''' <summary>
    ''' Pressing Enter runs the main window's plot command with Nothing arguments. The cast requires
    ''' the application's MainWindow to be of type MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen name into txt_Data and rebuilds the sample column list. CurrentObject.Data
    ''' is not assigned here; txt_Data received the object in the loader. If the name matches no
    ''' data set, or that set has Columns = Nothing, cb_sample keeps its old list and txt_stat_geom
    ''' is not refreshed.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then

            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim Columns = New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            Columns.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_sample.ItemsSource = Nothing
                        cb_sample.ItemsSource = Columns

                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next

                ' Reset so the same data set can be chosen again. The SelectionChanged event this
                ' raises is ignored by the > -1 test.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unguarded, unlike the detrend handlers. A Checked event raised while the loader sets
    ''' IsChecked stores the value the loader just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' An index of -1, meaning nothing selected, leaves show_legend unchanged.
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
    ''' dparams, B and conf are stored as raw text exactly as typed. No parsing or range check
    ''' happens here.
    ''' </summary>
    Private Sub txt_dparams_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.dparams = txt_dparams.Text
    End Sub

    Private Sub txt_b_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.B = txt_b.Text
    End Sub

    Private Sub txt_conf_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.conf = txt_conf.Text
    End Sub

    ''' <summary>
    ''' Guarded, so setting IsChecked in the loader does not write detrend back during loading.
    ''' </summary>
    Private Sub cb_detrend_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.detrend = True
        End If
    End Sub

    Private Sub cb_detrend_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.detrend = False
        End If
    End Sub

#End Region

End Class
