' A WPF property panel for a DataClass.stat_summary_2d object, which fills its controls from
' CurrentObject once on first load and then writes each edit back to that object. The firstLoad
' flag ties the two phases together: while it is True, most change handlers ignore the events
' raised by filling the controls. Column combo boxes are filled from the datasets in
' My.Application.lst_DataSets. Picking a column copies its name into the X, y or z text box, and
' that box's TextChanged handler stores it on the object.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Partial Public Class prop_stat_summary_2d
    Inherits UserControl
    ''' <summary>
    ''' Backing field for CurrentObject; it must be assigned before the control raises Loaded,
    ''' because the Loaded handler dereferences it without a null check.
    ''' </summary>
    Private _CurrentObject As DataClass.stat_summary_2d
    ''' <summary>
    ''' Stays True until the Loaded handler has copied every value into the controls. Change
    ''' handlers that test it will not write the control values back during that fill.
    ''' </summary>
    Public firstLoad As Boolean = True
    Property CurrentObject As DataClass.stat_summary_2d
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.stat_summary_2d)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' WPF can raise Loaded again each time the control re-enters the visual tree. The firstLoad
    ''' test makes this fill run only the first time, so later reloads keep whatever the user has
    ''' edited.
    ''' </summary>
    Private Sub prop_stat_summary_2d_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' The dataset combo lists every dataset name in the order of
            ' My.Application.lst_DataSets. An empty list leaves it with no items.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst


            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            txt_z.Text = CurrentObject.z

            ' Column lists come from the parent's dataset first, then from the object's own
            ' dataset, so a match on the object's own name replaces the parent's lists. For
            ' example, with parent Data "df1" and own Data "df2", the combos end up with df2's
            ' columns. If "df2" matches no dataset or its Columns is Nothing, the df1 columns
            ' stay.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim ls As New List(Of String)
                        For y As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            ls.Add(My.Application.lst_DataSets(i).Columns(y))
                        Next
                        ' ItemsSource is cleared before it is reassigned, so a list is always
                        ' rebound, even when the same object is set again.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = ls
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = ls
                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = ls
                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim ls As New List(Of String)
                        For y As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            ls.Add(My.Application.lst_DataSets(i).Columns(y))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = ls
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = ls
                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = ls
                        Exit For
                    End If
                Next
            End If
            txt_fun_args.Text = CurrentObject.fun_args
            txt_fun.Text = CurrentObject.fun
            txt_bins.Text = CurrentObject.bins
            txt_binwidth.Text = CurrentObject.binwidth
            ' The drop handlers test firstLoad, so setting the box here is not written back.
            If CurrentObject.drop Then
                chb_drop.IsChecked = True
            Else
                chb_drop.IsChecked = False
            End If
            ' The na_rm and inherit_aes handlers do not test firstLoad. Setting these boxes here
            ' may raise them, but they only store the value that was just read.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If


            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Only the strings "NA", "FALSE" and "TRUE" map to indexes 0 to 2. Any other value
            ' leaves the combo's selection as it was.
            If CurrentObject.show_legend = "NA" Then cb_ShowLegend.SelectedIndex = 0
            If CurrentObject.show_legend = "FALSE" Then cb_ShowLegend.SelectedIndex = 1
            If CurrentObject.show_legend = "TRUE" Then cb_ShowLegend.SelectedIndex = 2

            ' Cleared last, so every assignment above runs with write-back suppressed.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_fun_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun = txt_fun.Text
        End If

    End Sub


    Private Sub txt_bins_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.bins = txt_bins.Text
        End If

    End Sub
    Private Sub txt_binwidth_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.binwidth = txt_binwidth.Text
        End If

    End Sub
    Private Sub txt_fun_args_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun_args = txt_fun_args.Text
        End If
    End Sub
    ''' <summary>
    ''' Tag is read through late binding and copied into txt_fun. The resulting TextChanged event
    ''' stores it in CurrentObject.fun once loading is done.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_fun.Text = sender.Tag
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the data box runs the plot through the main window's plot
            ' definition, passing Nothing for sender and args.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The combo works as a one-shot picker rather than a held selection. The chosen name is copied
    ''' into the data box, the column lists are rebuilt from that dataset, and the selection is then
    ''' reset.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                ' The list is built before the search. If no dataset matches, or its Columns is
                ' Nothing, the column combos keep their previous lists.
                Dim ls As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For y As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            ls.Add(My.Application.lst_DataSets(i).Columns(y))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = ls
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = ls
                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = ls

                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Resetting to -1 raises SelectionChanged again, and the SelectedIndex > -1 test
                ' makes that second call do nothing. It also lets the same dataset be picked twice
                ' in a row.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the column name instead of replacing the text. For example,
    ''' txt_X "a" plus the column "b" gives "ab". Either way, txt_X_TextChanged then stores the new
    ''' text in CurrentObject.x.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                If (System.Windows.Input.Keyboard.IsKeyDown(Key.RightShift)) Then
                    txt_X.Text &= cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Clearing the selection lets the same column be chosen again, and the re-raised
                ' event is ignored by the index test.
                cb_X.SelectedIndex = -1


            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Same append-or-replace rule as the X picker, here feeding txt_y and then CurrentObject.y.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex > -1 Then

                If (System.Windows.Input.Keyboard.IsKeyDown(Key.RightShift)) Then
                    txt_y.Text &= cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_z_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.z = txt_z.Text
        End If
    End Sub

    ''' <summary>
    ''' Same append-or-replace rule as the X picker, here feeding txt_z and then CurrentObject.z.
    ''' </summary>
    Private Sub cb_z_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_z.SelectedIndex > -1 Then
                If (System.Windows.Input.Keyboard.IsKeyDown(Key.RightShift)) Then
                    txt_z.Text &= cb_z.SelectedItem
                Else
                    txt_z.Text = cb_z.SelectedItem
                End If
                cb_z.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' Inverse of the mapping in the Loaded handler: index 0, 1 and 2 become "NA", "FALSE" and
    ''' "TRUE". A SelectedIndex of -1 leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then CurrentObject.show_legend = "NA"
        If cb_ShowLegend.SelectedIndex = 1 Then CurrentObject.show_legend = "FALSE"
        If cb_ShowLegend.SelectedIndex = 2 Then CurrentObject.show_legend = "TRUE"
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Sets the binwidth text from the clicked item's Tag. txt_binwidth_TextChanged then stores it
    ''' in CurrentObject.binwidth.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_binwidth.Text = sender.Tag
    End Sub

    Private Sub chb_drop_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = True
        End If
    End Sub

    Private Sub chb_drop_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = False
        End If
    End Sub

End Class
