' A WPF property panel that edits one date_update object, made up of a column name, a source
' column and year, month, day, hour, minute, second and time-zone texts. On its first Loaded event
' it copies the object's fields into the text boxes. It then fills every column combo from the
' nearest earlier step in the parent's Objects list that is enabled and has final columns. After
' that, each TextChanged handler writes its box straight back to the object. Picking an entry in a
' part combo writes a reference of the form parent Name, "$", column into the matching text box,
' and that write reaches the object through the box's TextChanged handler.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_date_update
    ''' <summary>
    ''' Must be set before the panel's Loaded event fires, since Loaded reads its fields and its
    ''' parent's Objects list.
    ''' </summary>
    Public CurrentObject As DataProcClass.date_update
    ''' <summary>
    ''' Stays True while Loaded fills the controls, so every handler skips the change events that
    ''' filling raises. It also keeps a later Loaded from filling the controls again.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Enter runs the plot through the main window's plot definition. No value needs saving first,
    ''' because each keystroke already reached CurrentObject through TextChanged.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_date_update_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_year.Text = CurrentObject.year
            txt_month.Text = CurrentObject.month
            txt_day.Text = CurrentObject.day
            txt_hour.Text = CurrentObject.hour
            txt_min.Text = CurrentObject.min
            txt_sec.Text = CurrentObject.sec
            txt_tz.Text = CurrentObject.tz

            Dim allCols As New List(Of String)
            Dim myObjIndex As Integer = 0
            ' If no earlier step qualifies, this stays 0 and step 0's columns are listed whatever
            ' its state.
            Dim lastOK As Integer
            ' Locates this object in its parent's step list, so only the steps before it are
            ' searched for columns.
            myObjIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' An index of 0 (first step) or -1 (not in the list) skips the search, so the combos
            ' get no items and col is left as stored.
            If myObjIndex > 0 Then
                ' Walks backward to the nearest step that is enabled and has at least one final
                ' column. For example, from index 3 with step 2 disabled and step 1 enabled with
                ' columns, lastOK becomes 1.
                For i As Integer = myObjIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        lastOK = i
                        Exit For
                    End If
                Next
                ' Copies the chosen step's columns into a new list, and all eight combos share
                ' that list as their ItemsSource.
                For i As Integer = 0 To CurrentObject.parent.Objects(lastOK).Info.Final_Columns.count - 1
                    allCols.Add(CurrentObject.parent.Objects(lastOK).Info.Final_Columns(i))
                Next
                cb_col.ItemsSource = allCols
                ' A stored col is kept only if that column is still offered; otherwise it is
                ' cleared. Setting SelectedItem raises SelectionChanged, but firstLoad is still
                ' True here, so nothing is written back.
                If allCols.Contains(CurrentObject.col) Then
                    Me.cb_col.SelectedItem = CurrentObject.col
                Else
                    CurrentObject.col = ""
                End If
                ' These combos keep no selection of their own. They only serve as pickers that
                ' insert references into their text boxes.
                cb_year.ItemsSource = allCols
                cb_month.ItemsSource = allCols
                cb_day.ItemsSource = allCols
                cb_hour.ItemsSource = allCols
                cb_min.ItemsSource = allCols
                cb_sec.ItemsSource = allCols
                cb_tz.ItemsSource = allCols
            End If
            ' From here on, edits in the controls flow into CurrentObject.
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Only cb_col sets col; the part combos below set text instead.
    ''' </summary>
    Private Sub cb_col_name_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.col = cb_col.SelectedItem
        End If
    End Sub
    Private Sub txt_year_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.year = txt_year.Text
        End If
    End Sub
    ''' <summary>
    ''' Builds a reference from the parent's Name and the chosen column. With Name "P" and column
    ''' "Y" the box becomes "P$Y"; if right Shift is held and the box already reads "A", it becomes
    ''' "AP$Y". Setting the text fires txt_year_TextChanged, which stores the result in year.
    ''' </summary>
    Private Sub cb_year_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_year.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_year.Text = txt_year.Text & CurrentObject.parent.Name & "$" & cb_year.SelectedItem
                Else
                    txt_year.Text = CurrentObject.parent.Name & "$" & cb_year.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked again. The
                ' SelectionChanged this raises is stopped by the index check above.
                cb_year.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_month_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.month = txt_month.Text
        End If
    End Sub
    ''' <summary>
    ''' Same reference insertion as the year combo, feeding txt_month and so month.
    ''' </summary>
    Private Sub cb_month_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_month.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_month.Text = txt_month.Text & CurrentObject.parent.Name & "$" & cb_month.SelectedItem
                Else
                    txt_month.Text = CurrentObject.parent.Name & "$" & cb_month.SelectedItem
                End If
                cb_month.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_day_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.day = txt_day.Text
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the day part.
    ''' </summary>
    Private Sub cb_day_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_day.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_day.Text = txt_day.Text & CurrentObject.parent.Name & "$" & cb_day.SelectedItem
                Else
                    txt_day.Text = CurrentObject.parent.Name & "$" & cb_day.SelectedItem
                End If
                cb_day.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_hour_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.hour = txt_hour.Text
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the hour part.
    ''' </summary>
    Private Sub cb_hour_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_hour.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_hour.Text = txt_hour.Text & CurrentObject.parent.Name & "$" & cb_hour.SelectedItem
                Else
                    txt_hour.Text = CurrentObject.parent.Name & "$" & cb_hour.SelectedItem
                End If
                cb_hour.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_min_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.min = txt_min.Text
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the minute part.
    ''' </summary>
    Private Sub cb_min_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_min.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_min.Text = txt_min.Text & CurrentObject.parent.Name & "$" & cb_min.SelectedItem
                Else
                    txt_min.Text = CurrentObject.parent.Name & "$" & cb_min.SelectedItem
                End If
                cb_min.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_sec_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.sec = txt_sec.Text
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the second part.
    ''' </summary>
    Private Sub cb_sec_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_sec.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_sec.Text = txt_sec.Text & CurrentObject.parent.Name & "$" & cb_sec.SelectedItem
                Else
                    txt_sec.Text = CurrentObject.parent.Name & "$" & cb_sec.SelectedItem
                End If
                cb_sec.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_tz_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.tz = txt_tz.Text
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the time-zone part.
    ''' </summary>
    Private Sub cb_tz_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_tz.SelectedIndex > -1 Then
                If System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.RightShift) Then
                    txt_tz.Text = txt_tz.Text & CurrentObject.parent.Name & "$" & cb_tz.SelectedItem
                Else
                    txt_tz.Text = CurrentObject.parent.Name & "$" & cb_tz.SelectedItem
                End If
                cb_tz.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the time-zone dialog modally. Only when it reports isApply does its code replace the
    ''' tz text, which then reaches CurrentObject.tz through txt_tz_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim win = New win_TimeZone
        win.ShowDialog()
        If win.isApply Then
            txt_tz.Text = win.getCode
        End If
    End Sub
    ''' <summary>
    ''' Writes colNAme, which is separate from col; col is set only from the cb_col selection.
    ''' </summary>
    Private Sub txt_col_name_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub
End Class
