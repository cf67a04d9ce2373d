' Edits one join step of a data-processing pipeline, held in CurrentObject. On the first Loaded
' event it copies the step's join type, key texts, suffix, copy flag and chosen y dataset into the
' controls. It lists every other dataset as a possible y source and lists the x key columns from
' the nearest usable earlier step in the same pipeline. Once loading is done, each control's
' change handler writes its value straight back to CurrentObject. The firstLoad flag stops those
' handlers from writing back while Loaded is still filling the controls.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_data_join
    ''' <summary>
    ''' Stays True until the first Loaded pass ends. Every handler checks it, and it also stops the
    ''' panel from filling itself again when WPF raises Loaded a second time.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Public CurrentObject As DataProcClass.data_join

    ''' <summary>
    ''' Enter reruns the plot by calling the main window's run-button handler directly, passing
    ''' Nothing for both sender and event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mainwnd As MainWindow = CType(My.Application.MainWindow, MainWindow)
            mainwnd.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_data_join_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' The order of the join types here must match the index order in
            ' comboBox_SelectionChanged. The suffix controls are hidden only for semi_join and
            ' anti_join. An unknown Join_Type matches no case, so the selection and the visibility
            ' stay as the XAML set them.
            Select Case CurrentObject.Join_Type
                Case "left_join"
                    comboBox.SelectedIndex = 0
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case "right_join"
                    comboBox.SelectedIndex = 1
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case "inner_join"
                    comboBox.SelectedIndex = 2
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case "semi_join"
                    comboBox.SelectedIndex = 3
                    txt_suffix.Visibility = Windows.Visibility.Hidden
                    img_suffix.Visibility = Windows.Visibility.Hidden
                    lbl_suffix.Visibility = Windows.Visibility.Hidden
                Case "full_join"
                    comboBox.SelectedIndex = 4
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case "anti_join"
                    comboBox.SelectedIndex = 5
                    txt_suffix.Visibility = Windows.Visibility.Hidden
                    img_suffix.Visibility = Windows.Visibility.Hidden
                    lbl_suffix.Visibility = Windows.Visibility.Hidden
            End Select
            txt_suffix.Text = CurrentObject.suffix
            txt_x_id.Text = CurrentObject.xid
            txt_y_id.Text = CurrentObject.yid

            ' The parent is the dataset whose Objects list holds this step, so the x side of the
            ' join is that pipeline's own data.
            lbl_x.Content = CurrentObject.parent.Name
            If CurrentObject.copy Then
                chb_copy.IsChecked = True
            Else
                chb_copy.IsChecked = False
            End If

            ' Datasets are compared by Name, so the parent dataset, and any other dataset with the
            ' same name, is never offered as the y source.
            Dim lst_source As New List(Of String)
            For Each _ds As DataProcClass.DataSet2 In My.Application.lst_DataSets
                If _ds.Name <> CurrentObject.parent.Name Then
                    lst_source.Add(_ds.Name)
                Else
                End If
            Next
            txt_y.ItemsSource = lst_source
            ' A stored y that is not among the candidates, for example a dataset that was removed,
            ' is cleared to an empty string. The model then no longer names a missing source.
            ' Selecting an item here raises txt_y_SelectionChanged, but firstLoad is still True,
            ' so that handler does not write y back.
            If lst_source.Contains(CurrentObject.y) Then
                txt_y.SelectedItem = CurrentObject.y
            Else
                CurrentObject.y = ""
            End If
            ' Fills cb_y_id from the selected y dataset. If nothing is selected, it does nothing.
            LoadYvariables()
            'y variables
            '--Find x datasource
            Dim lst_xvariables As New List(Of String)
            Dim currentIndex As Integer = 0

            ' IndexOf returns 0 for the first step and -1 if the step is not in the list. In both
            ' cases no x column list is built.
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If currentIndex > 0 Then
                Dim xSourceIndex As Integer = 0
                ' If no earlier step qualifies, xSourceIndex stays 0 and step 0's columns are
                ' listed.
                For y = currentIndex - 1 To 0 Step -1
                    ' Example: the current step is at index 3, step 2 is disabled and step 1 has
                    ' columns, so xSourceIndex becomes 1. The step's own output is never used,
                    ' because the search starts one below it.
                    If CurrentObject.parent.Objects(y).IsEnabled And CurrentObject.parent.Objects(y).Info.Final_Columns.Count > 0 Then
                        xSourceIndex = y
                        Exit For
                    Else
                    End If
                Next
                For i As Integer = 0 To CurrentObject.parent.Objects(xSourceIndex).Info.Final_Columns.count - 1
                    lst_xvariables.Add(CurrentObject.parent.Objects(xSourceIndex).Info.Final_Columns(i))
                Next
                cb_x_id.ItemsSource = lst_xvariables
            End If
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the first dataset whose name matches the selected y item and copies its Final_Columns
    ''' into cb_y_id. If no name matches, cb_y_id keeps its previous list.
    ''' </summary>
    Private Sub LoadYvariables()
        'y variables
        If txt_y.SelectedIndex >= 0 Then
            Dim _ysourcename As String = txt_y.SelectedItem.ToString
            Dim _ysource_index As Integer = -1
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = _ysourcename Then
                    _ysource_index = i
                    Exit For
                End If
            Next
            If _ysource_index > -1 Then
                'make the y variables
                Dim _ySource As DataProcClass.DataSet2 = My.Application.lst_DataSets(_ysource_index)
                Dim lst_id As New List(Of String)
                For i As Integer = 0 To _ySource.Info.Final_Columns.Count - 1
                    lst_id.Add(_ySource.Info.Final_Columns(i))
                Next
                cb_y_id.ItemsSource = lst_id
            End If
        End If
    End Sub
    ''' <summary>
    ''' The copy flag is stored only after loading, so setting IsChecked in Loaded does not write
    ''' back to the model.
    ''' </summary>
    Private Sub chb_copy_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then
        Else
            CurrentObject.copy = True
        End If
    End Sub

    Private Sub chb_copy_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad Then
        Else
            CurrentObject.copy = False
        End If
    End Sub

    ''' <summary>
    ''' Maps the index back to the join-type string using the same order as the Loaded table. An
    ''' index of -1 or above 5 leaves Join_Type unchanged.
    ''' </summary>
    Private Sub comboBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then
        Else
            Select Case comboBox.SelectedIndex
                Case 0
                    CurrentObject.Join_Type = "left_join"
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case 1
                    CurrentObject.Join_Type = "right_join"
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case 2
                    CurrentObject.Join_Type = "inner_join"
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case 3
                    CurrentObject.Join_Type = "semi_join"
                    txt_suffix.Visibility = Windows.Visibility.Hidden
                    img_suffix.Visibility = Windows.Visibility.Hidden
                    lbl_suffix.Visibility = Windows.Visibility.Hidden
                Case 4
                    CurrentObject.Join_Type = "full_join"
                    txt_suffix.Visibility = Windows.Visibility.Visible
                    img_suffix.Visibility = Windows.Visibility.Visible
                    lbl_suffix.Visibility = Windows.Visibility.Visible
                Case 5
                    CurrentObject.Join_Type = "anti_join"
                    txt_suffix.Visibility = Windows.Visibility.Hidden
                    img_suffix.Visibility = Windows.Visibility.Hidden
                    lbl_suffix.Visibility = Windows.Visibility.Hidden
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The y columns are reloaded on every selection change, including during the first load. The
    ''' model's y is written only after loading.
    ''' </summary>
    Private Sub txt_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then
        Else
            CurrentObject.y = txt_y.SelectedItem
        End If
        LoadYvariables()
    End Sub

    ''' <summary>
    ''' TextChanged fires on every keystroke, so xid follows the text as it is typed. The pickers
    ''' below update xid through this handler too.
    ''' </summary>
    Private Sub txt_x_id_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad Then
        Else
            CurrentObject.xid = txt_x_id.Text
        End If
    End Sub

    Private Sub cb_x_id_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then
        Else
            If cb_x_id.SelectedIndex > -1 Then
                ' Holding Right Shift appends the column name to the key text after a comma.
                ' Otherwise the name replaces the text. Either way TextChanged then writes xid.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    ' Example: with the text "id", picking "date" while holding Right Shift gives
                    ' "id,date". If the text is empty, the result is just "date".
                    txt_x_id.Text &= If(txt_x_id.Text = "", "", ",") & cb_x_id.SelectedItem
                Else
                    txt_x_id.Text = cb_x_id.SelectedItem
                End If
                ' Resetting the selection lets the same column be picked again. It also raises
                ' this handler once more with index -1, which the check above ignores.
                cb_x_id.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does for the y key text what cb_x_id_SelectionChanged does for the x key text, including the
    ''' Right Shift append and the reset to -1.
    ''' </summary>
    Private Sub cb_y_id_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then
        Else
            If cb_y_id.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y_id.Text &= If(txt_y_id.Text = "", "", ",") & cb_y_id.SelectedItem
                Else
                    txt_y_id.Text = cb_y_id.SelectedItem
                End If
                cb_y_id.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the y key text into yid on every change after loading, whether it was typed or set by
    ''' the cb_y_id picker.
    ''' </summary>
    Private Sub txt_y_id_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad Then
        Else
            CurrentObject.yid = txt_y_id.Text
        End If
    End Sub

    ''' <summary>
    ''' Copies the suffix to the model after loading. The text is stored even while the suffix
    ''' controls are hidden for semi_join or anti_join.
    ''' </summary>
    Private Sub txt_suffix_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad Then
        Else
            CurrentObject.suffix = txt_suffix.Text
        End If
    End Sub

End Class
