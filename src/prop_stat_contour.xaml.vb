' A WPF property panel that edits a stat_contour object held in CurrentObject, which must be set
' before the control loads. On its first Loaded event it copies the object's fields into text
' boxes, checkboxes and combo boxes, and fills the x, y and z column pickers from the named
' dataset in My.Application.lst_DataSets. After that, edits flow back: text changes write x, y, z,
' binwidth and bins into the object, and picking a column or dataset writes its name into the
' matching text box. The firstLoad flag keeps the text handlers from writing back while the
' controls are being filled.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_stat_contour
    Public Property CurrentObject As DataClass.stat_contour
    ''' <summary>
    ''' True until the first Loaded pass completes; later Loaded events, which WPF raises again when
    ''' the panel is re-shown, then skip repopulation.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_stat_contour_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()
            Dim clstNames As New List(Of String)
            ' The dataset picker lists every loaded dataset by name, in list order.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                clstNames.Add(My.Application.lst_DataSets.Item(i).Name)

            Next
            cb_Data.ItemsSource = clstNames

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            txt_z.Text = CurrentObject.z

            ' Columns come from the parent's dataset first; the block below then replaces them
            ' when the object names its own dataset. For example, parent "df1" and own "df2" shows
            ' df2's columns, while an own name matching no dataset leaves df1's columns in place.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset with no Columns stops the search and leaves the
                        ' pickers with whatever they held before.
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim clst As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            clst.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = clst
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = clst
                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = clst
                        Exit For
                    End If
                Next

            End If
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim clst As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            clst.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = clst
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = clst
                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = clst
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
            ' Only the strings "NA", "FALSE" and "TRUE" select an entry (indices 0, 1, 2); any
            ' other value leaves the combo's selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2

            End If
            ' Cleared only after every field is filled, so the TextChanged events raised by the
            ' assignments above do not write back into CurrentObject.
            firstLoad = False
        End If

    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot through the main window's plot definition,
    ''' passing Nothing for both sender and event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            Dim w As MainWindow = My.Application.MainWindow

            w.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Choosing a dataset puts its name in the data box and reloads the three column pickers with
    ''' that dataset's columns.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim clstNames As New List(Of String)
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = cb_Data.SelectedItem Then
                        ' When the chosen dataset has no Columns, the pickers keep their old lists
                        ' and the geom panel is not refreshed, but the name is still written to
                        ' the data box.
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        For j As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            clstNames.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = clstNames
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = clstNames
                        cb_z.ItemsSource = Nothing
                        cb_z.ItemsSource = clstNames
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Resetting to -1 lets the same dataset be picked again; the SelectionChanged this
                ' raises is ignored by the index check.
                cb_Data.SelectedIndex = -1

            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding right Shift appends the column name to the existing text, so "log(" plus
                ' "price" gives "log(price"; otherwise the name replaces the text. Either way
                ' txt_X_TextChanged then stores the result in CurrentObject.x.
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Clearing the selection lets the same column be chosen again; the resulting event
                ' falls through the index check.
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
            If cb_y.SelectedIndex > -1 Then
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The checkbox and legend handlers are not gated by firstLoad, so setting their controls
    ''' during load writes the just-loaded value straight back to the object.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' The inverse of the mapping used on load; index -1 or any index above 2 leaves show_legend
    ''' unchanged.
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

    Private Sub txt_z_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.z = txt_z.Text
        End If
    End Sub

    ''' <summary>
    ''' Same append-or-replace rule as the x picker, feeding txt_z and through it CurrentObject.z.
    ''' </summary>
    Private Sub cb_z_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_z.SelectedIndex > -1 Then
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_z.Text = txt_z.Text & cb_z.SelectedItem
                Else
                    txt_z.Text = cb_z.SelectedItem
                End If
                cb_z.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The box text is assigned as typed, with no validation in this handler; bins below follows
    ''' the same rule.
    ''' </summary>
    Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub

    Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.bins = txt_bins.Text
        End If
    End Sub
End Class
