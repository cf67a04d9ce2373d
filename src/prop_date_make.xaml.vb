' Edits the settings of a date-building step by mirroring eight string properties of CurrentObject
' in text boxes: column name, year, month, day, hour, minute, second and time zone. On the first
' Loaded event the boxes are filled from CurrentObject. The combo boxes then get column names from
' the nearest earlier enabled step in the parent's Objects list. Choosing a column writes a
' parentName$column reference into the matching text box, and that box's TextChanged handler
' stores the text back on CurrentObject. CurrentObject must be assigned before the control loads.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Windows.Controls

Public Class prop_date_make
    ''' <summary>
    ''' Must be set before Loaded fires. Its parent supplies both the Objects list searched for
    ''' source columns and the Name used as the prefix of inserted column references.
    ''' </summary>
    Public CurrentObject As DataProcClass.date_make
    ''' <summary>
    ''' Stays True until the first Loaded pass ends. While it is True, every TextChanged and
    ''' SelectionChanged handler does nothing, so filling the boxes from CurrentObject does not
    ''' write the same values back.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's run button handler, passing Nothing
    ''' for both sender and event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If (e.Key = Key.Enter) Then
            Dim main As MainWindow = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Loaded can fire again when the control is shown again. The firstLoad check keeps later loads
    ''' from overwriting edited boxes or rebuilding the lists.
    ''' </summary>
    Private Sub prop_date_make_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_year.Text = CurrentObject.year
            txt_month.Text = CurrentObject.month
            txt_day.Text = CurrentObject.day
            txt_hour.Text = CurrentObject.hour
            txt_min.Text = CurrentObject.min
            txt_sec.Text = CurrentObject.sec
            txt_tz.Text = CurrentObject.tz
            Dim NamList As New List(Of String)
            Dim curInd As Integer = 0
            ' IndexOf returns 0 for the first step and -1 when the step is absent. In both cases
            ' the curInd > 0 test skips the column lists, leaving them empty.
            curInd = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim srcInd As Integer
            If curInd > 0 Then
                ' Walks backward to the closest earlier step that is enabled and has at least one
                ' final column. For example, with curInd = 3, step 2 disabled and step 1 enabled
                ' with 4 columns, srcInd becomes 1.
                For i As Integer = curInd - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        srcInd = i
                        Exit For
                    End If
                Next

                ' If no earlier step matched, srcInd keeps its default of 0, so the columns of the
                ' first step are listed.
                For i As Integer = 0 To CurrentObject.parent.Objects(srcInd).Info.Final_Columns.count - 1
                    NamList.Add(CurrentObject.parent.Objects(srcInd).Info.Final_Columns(i))
                Next

                ' All seven combo boxes share this single list instance.
                cb_year.ItemsSource = NamList
                cb_month.ItemsSource = NamList
                cb_day.ItemsSource = NamList
                cb_hour.ItemsSource = NamList
                cb_min.ItemsSource = NamList
                cb_sec.ItemsSource = NamList
                cb_tz.ItemsSource = NamList
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub txt_year_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.year = txt_year.Text
        End If
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the reference to the existing text; otherwise the reference
    ''' replaces the text. For example, parent name "P" and column "Yr" give "P$Yr". Setting Text
    ''' raises txt_year_TextChanged, which stores the value in CurrentObject.year.
    ''' </summary>
    Private Sub cb_year_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_year.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_year.Text = txt_year.Text + CurrentObject.parent.Name + "$" & cb_year.SelectedItem
                Else
                    txt_year.Text = CurrentObject.parent.Name + "$" & cb_year.SelectedItem
                End If
                ' Clearing the selection raises SelectionChanged again, and the > -1 test ignores
                ' that second event. Clearing also lets the same column be picked again later.
                cb_year.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_month_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.month = txt_month.Text
        End If
    End Sub

    ''' <summary>
    ''' Follows the same append-or-replace rule as the year combo box, targeting txt_month.
    ''' </summary>
    Private Sub cb_month_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_month.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_month.Text = txt_month.Text + CurrentObject.parent.Name + "$" & cb_month.SelectedItem
                Else
                    txt_month.Text = CurrentObject.parent.Name + "$" & cb_month.SelectedItem
                End If
                cb_month.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_day_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.day = txt_day.Text
        End If
    End Sub

    ''' <summary>
    ''' Follows the same append-or-replace rule, targeting txt_day and, through its handler,
    ''' CurrentObject.day.
    ''' </summary>
    Private Sub cb_day_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_day.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_day.Text = txt_day.Text + CurrentObject.parent.Name + "$" & cb_day.SelectedItem
                Else
                    txt_day.Text = CurrentObject.parent.Name + "$" & cb_day.SelectedItem
                End If
                cb_day.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_hour_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.hour = txt_hour.Text
        End If
    End Sub

    ''' <summary>
    ''' Follows the same append-or-replace rule, targeting txt_hour.
    ''' </summary>
    Private Sub cb_hour_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_hour.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_hour.Text = txt_hour.Text + CurrentObject.parent.Name + "$" & cb_hour.SelectedItem
                Else
                    txt_hour.Text = CurrentObject.parent.Name + "$" & cb_hour.SelectedItem
                End If
                cb_hour.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.min = txt_min.Text
        End If
    End Sub

    ''' <summary>
    ''' Follows the same append-or-replace rule, targeting txt_min.
    ''' </summary>
    Private Sub cb_min_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_min.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_min.Text = txt_min.Text + CurrentObject.parent.Name + "$" & cb_min.SelectedItem
                Else
                    txt_min.Text = CurrentObject.parent.Name + "$" & cb_min.SelectedItem
                End If
                cb_min.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_sec_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.sec = txt_sec.Text
        End If
    End Sub

    ''' <summary>
    ''' Follows the same append-or-replace rule, targeting txt_sec.
    ''' </summary>
    Private Sub cb_sec_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_sec.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_sec.Text = txt_sec.Text + CurrentObject.parent.Name + "$" & cb_sec.SelectedItem
                Else
                    txt_sec.Text = CurrentObject.parent.Name + "$" & cb_sec.SelectedItem
                End If
                cb_sec.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_tz_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.tz = txt_tz.Text
        End If
    End Sub

    ''' <summary>
    ''' Follows the same append-or-replace rule, targeting txt_tz.
    ''' </summary>
    Private Sub cb_tz_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_tz.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_tz.Text = txt_tz.Text + CurrentObject.parent.Name + "$" & cb_tz.SelectedItem
                Else
                    txt_tz.Text = CurrentObject.parent.Name + "$" & cb_tz.SelectedItem
                End If
                cb_tz.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the time zone picker as a modal dialog. Only when the picker reports isApply is txt_tz
    ''' replaced with its code, and txt_tz_TextChanged then stores that code in CurrentObject.tz.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        Dim win_TimeZone As New win_TimeZone
        win_TimeZone.ShowDialog()

        If win_TimeZone.isApply = True Then
            txt_tz.Text = win_TimeZone.getCode()
        End If


    End Sub

    ''' <summary>
    ''' Writes the output column name through to CurrentObject. Like the other boxes, it is ignored
    ''' until the first load finishes.
    ''' </summary>
    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub
End Class
