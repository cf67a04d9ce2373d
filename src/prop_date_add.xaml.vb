' A WPF property panel for a date_add processing step. On its first load it copies the step's
' stored fields into text boxes. It also fills the column combo boxes from the nearest earlier
' enabled step in the same parent that has final columns. After that, each text box edit writes
' straight back to the matching field of CurrentObject. Picking a column in one of the six
' date-part combo boxes writes a parent name, "$", column reference into the matching text box.
' The firstLoad flag keeps the change handlers from writing back while the panel is being filled.
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_date_add
    Public CurrentObject As DataProcClass.date_add
    ''' <summary>
    ''' Stays True until Loaded has filled the controls; every change handler checks it so that
    ''' populating the panel does not push values back into CurrentObject.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Enter runs the same routine as the main window's run-plot button, passing Nothing for sender
    ''' and arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs)
        If e.Key = Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_date_add_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded again when the panel is re-added to the visual tree, so the flag
        ' limits population to one pass and later loads cannot overwrite user edits.
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_year.Text = CurrentObject.year
            txt_month.Text = CurrentObject.month
            txt_day.Text = CurrentObject.day
            txt_hour.Text = CurrentObject.hour
            txt_min.Text = CurrentObject.min
            txt_sec.Text = CurrentObject.sec


            Dim tmp_col As New List(Of String)
            Dim index As Integer = 0
            ' For the first step (0), or a step missing from the list (-1), this block is skipped
            ' and every combo box stays empty.
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If index > 0 Then
                Dim ref_data As Integer
                ' Walks backward to the closest enabled step with columns; for index 3 with step 2
                ' disabled and step 1 having columns, ref_data becomes 1. If none qualifies,
                ' ref_data keeps its default 0.
                For i = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        ref_data = i
                        Exit For
                    End If
                Next
                For i = 0 To CurrentObject.parent.Objects(ref_data).Info.Final_Columns.count - 1
                    tmp_col.Add(CurrentObject.parent.Objects(ref_data).Info.Final_Columns(i))
                Next
                cb_col.ItemsSource = tmp_col
                ' A saved column survives only if the upstream step still offers it; otherwise it
                ' is cleared.
                If tmp_col.Contains(CurrentObject.col) Then
                    cb_col.SelectedItem = CurrentObject.col
                Else
                    CurrentObject.col = ""
                End If
                ' All six date-part pickers share the same list instance as cb_col.
                cb_year.ItemsSource = tmp_col
                cb_month.ItemsSource = tmp_col
                cb_day.ItemsSource = tmp_col
                cb_hour.ItemsSource = tmp_col
                cb_min.ItemsSource = tmp_col
                cb_sec.ItemsSource = tmp_col
            End If
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the selected item directly as the source column name.
    ''' </summary>
    Private Sub cb_col_name_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.col = cb_col.SelectedItem
        End If
    End Sub
    Private Sub txt_year_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.year = txt_year.Text
        End If
    End Sub
    Private Sub cb_year_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The SelectedIndex check skips the extra SelectionChanged raised by the reset to -1
        ' below.
        If Not firstLoad AndAlso cb_year.SelectedIndex > -1 Then
            ' With right Shift held the reference is appended. For parent "tbl", column "Y" and
            ' text "2000+", the result is "2000+tbl$Y"; without Shift the text becomes "tbl$Y".
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_year.Text = txt_year.Text + CurrentObject.parent.Name & "$" & cb_year.SelectedItem
            Else
                txt_year.Text = CurrentObject.parent.Name & "$" & cb_year.SelectedItem
            End If
            ' Clearing the selection lets the same column be picked again; the new text has
            ' already reached CurrentObject.year through txt_year_TextChanged.
            cb_year.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_month_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.month = txt_month.Text
        End If

    End Sub
    ''' <summary>
    ''' The month picker writes into txt_month the same way, so its TextChanged handler stores the
    ''' reference in CurrentObject.month.
    ''' </summary>
    Private Sub cb_month_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_month.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_month.Text = txt_month.Text + CurrentObject.parent.Name & "$" & cb_month.SelectedItem
            Else
                txt_month.Text = CurrentObject.parent.Name & "$" & cb_month.SelectedItem
            End If
            cb_month.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_day_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.day = txt_day.Text
        End If
    End Sub
    Private Sub cb_day_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_day.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_day.Text = txt_day.Text + CurrentObject.parent.Name & "$" & cb_day.SelectedItem
            Else
                txt_day.Text = CurrentObject.parent.Name & "$" & cb_day.SelectedItem
            End If
            cb_day.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_hour_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.hour = txt_hour.Text
        End If
    End Sub
    Private Sub cb_hour_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_hour.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_hour.Text = txt_hour.Text + CurrentObject.parent.Name & "$" & cb_hour.SelectedItem
            Else
                txt_hour.Text = CurrentObject.parent.Name & "$" & cb_hour.SelectedItem
            End If
            cb_hour.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.min = txt_min.Text
        End If
    End Sub
    Private Sub cb_min_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_min.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_min.Text = txt_min.Text + CurrentObject.parent.Name & "$" & cb_min.SelectedItem
            Else
                txt_min.Text = CurrentObject.parent.Name & "$" & cb_min.SelectedItem
            End If
            cb_min.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_sec_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.sec = txt_sec.Text
        End If
    End Sub
    ''' <summary>
    ''' Last of the six pickers; the reset to -1 keeps it ready for repeated picks.
    ''' </summary>
    Private Sub cb_sec_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad AndAlso cb_sec.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_sec.Text = txt_sec.Text + CurrentObject.parent.Name & "$" & cb_sec.SelectedItem
            Else
                txt_sec.Text = CurrentObject.parent.Name & "$" & cb_sec.SelectedItem
            End If
            cb_sec.SelectedIndex = -1
        End If

    End Sub
    ''' <summary>
    ''' The result column name is stored as typed, with no check for duplicates or an empty name.
    ''' </summary>
    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.colNAme = txt_col_name.Text
        End If

    End Sub
End Class
