' A WPF panel that edits one stat_bin_hex layer object, held in CurrentObject, which must be set
' before the panel loads. On the first Loaded event it copies the object's values into the
' controls. It also fills the dataset list and the x/y column lists from
' My.Application.lst_DataSets, then clears firstLoad. After that, text and selection handlers
' write control values straight back to CurrentObject. The dataset and column combo boxes act as
' one-shot pickers: each choice fills a text box, then the combo box resets its own selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_bin_hex
    Public Property CurrentObject As DataClass.stat_bin_hex
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. Handlers that test it skip writing to
    ''' CurrentObject while the load block assigns control values. A later Loaded event, such as
    ''' when the panel is shown again, does not repopulate the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_stat_bin_hex_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()


            ' The dataset picker lists names only, in the order of lst_DataSets; with no datasets
            ' it is an empty list.
            Dim lst As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject


            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' Column choices start from the parent's dataset. For example, with parent Data "df"
            ' and layer Data "", the x and y lists offer the columns of df.
            If Not CurrentObject.parent.Data = "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then

                        ' A matching dataset without Columns leaves both lists as they were, which
                        ' is unset on first load.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        Dim lstC As New List(Of String)
                        For cc As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstC.Add(My.Application.lst_DataSets(i).Columns(cc))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstC

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstC

                        Exit For
                    End If
                Next


            End If
            ' When the layer has its own dataset, both lists are rebuilt from it.
            If Not CurrentObject.Data = "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then

                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        Dim lstC As New List(Of String)
                        For cc As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstC.Add(My.Application.lst_DataSets(i).Columns(cc))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstC

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstC

                        Exit For
                    End If
                Next
            End If

            txt_binwidth.Text = CurrentObject.binwidth
            txt_bins.Text = CurrentObject.bins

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


            ' Indices 0, 1 and 2 map to "NA", "FALSE" and "TRUE", the same order
            ' cb_ShowLegend_SelectionChanged uses. Any other value leaves the combo box's
            ' selection unchanged.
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

#Region "Events"
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the dataset box runs the plot through the main window's plot
            ' definition. This cast assumes the application's MainWindow is a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a dataset writes its name into txt_Data and rebuilds both column lists from that
    ''' dataset. If no dataset matches, or the match has no Columns, the lists keep their previous
    ''' items.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim lstC As New List(Of String)
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then

                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        For cc As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstC.Add(My.Application.lst_DataSets(i).Columns(cc))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstC

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lstC

                        txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next

                ' Clearing the selection lets the same dataset be chosen again. The
                ' SelectionChanged event this raises is ignored by the SelectedIndex > -1 test.
                cb_Data.SelectedIndex = -1
            End If

        End If

    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the chosen column instead of replacing the text. For
                ' example, text "a" plus pick "b" gives "ab".
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text &= cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If

                ' Resetting to -1 lets the same column be picked twice in a row; the re-entrant
                ' event falls through the > -1 test.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text &= cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' binwidth is stored as the raw text, with no parsing or validation.
    ''' </summary>
    Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub
    ''' <summary>
    ''' bins is also stored as raw text, so an empty box stores an empty string.
    ''' </summary>
    Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.bins = txt_bins.Text
        End If
    End Sub


    ''' <summary>
    ''' The checkbox handlers are not gated by firstLoad. Setting IsChecked during load writes the
    ''' same value back to CurrentObject.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Only indices 0 to 2 change show_legend. Index -1 or any other value leaves it unchanged.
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

#End Region

    ''' <summary>
    ''' Each preset only sets the text box; txt_binwidth_TextChanged then stores it in
    ''' CurrentObject.binwidth once the first load is done.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_binwidth.Text = "10"
    End Sub

    ''' <summary>
    ''' This preset writes a two-element value in the same text form that binwidth is stored in.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_binwidth.Text = "c(10,10)"
    End Sub
End Class
