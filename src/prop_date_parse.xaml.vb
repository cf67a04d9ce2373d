' Binds a property panel to a date-parsing step object, CurrentObject, which must be assigned
' before the panel loads. On first load, the controls are filled from the object's fields. The
' format box gets a sorted list of format codes, and the column box gets the output columns of the
' nearest earlier enabled step in the parent's list. After that, each change handler writes its
' control's value straight back to CurrentObject. Pressing Enter in a bound text box reruns the
' plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation

Public Class prop_date_parse
    Public CurrentObject As DataProcClass.date_parse
    ''' <summary>
    ''' Stays True until Loaded has filled every control, so change handlers raised by that filling
    ''' do not write back into CurrentObject; it also stops a later Loaded from refilling the panel.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Calls the main window's plot-run handler directly with empty arguments, as if its run
        ' button had been clicked.
        If (e.Key = Key.Return) Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_date_parse_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_tz.Text = CurrentObject.tz
            If CurrentObject.quiet = True Then
                chb_quiet.IsChecked = True
            Else
                chb_quiet.IsChecked = False
            End If
            txt_locale.Text = CurrentObject.locale
            txt_truncated.Text = CurrentObject.truncated

            Dim lstCol As New List(Of String)
            lstCol.Add("ymd")
            lstCol.Add("ydm")
            lstCol.Add("mdy")
            lstCol.Add("myd")
            lstCol.Add("dmy")
            lstCol.Add("dym")
            lstCol.Add("yq")
            lstCol.Add("ymd_hms")
            lstCol.Add("ymd_hm")
            lstCol.Add("ymd_h")
            lstCol.Add("dmy_hms")
            lstCol.Add("dmy_hm")
            lstCol.Add("dmy_h")
            lstCol.Add("mdy_hms")
            lstCol.Add("mdy_hm")
            lstCol.Add("mdy_h")
            lstCol.Add("ydm_hms")
            lstCol.Add("ydm_hm")
            lstCol.Add("ydm_h")
            lstCol.Add("ms")
            lstCol.Add("hm")
            lstCol.Add("hms")
            lstCol.Sort()

            cb_format.ItemsSource = lstCol
            ' ItemsSource is set first because SelectedItem can only match a value already among
            ' the items.
            cb_format.SelectedItem = CurrentObject.format

            Dim lstColumns As New List(Of String)
            Dim index As Integer = 0
            Dim preIndex As Integer = 0
            ' Position of this step among its parent's steps; when it is 0 (the first step) or -1
            ' (not found), no columns are offered and col is left as it is.
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            If index > 0 Then
                ' Walks back from the immediately preceding step to the nearest step that is
                ' enabled and yields columns. For example, at index 3 with step 2 disabled and
                ' step 1 enabled with columns, preIndex becomes 1. If no step qualifies, preIndex
                ' stays 0 and step 0's columns are used.
                For i As Integer = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        preIndex = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To CurrentObject.parent.Objects(preIndex).Info.Final_Columns.count - 1
                    lstColumns.Add(CurrentObject.parent.Objects(preIndex).Info.Final_Columns(i))
                Next

                cb_variable.ItemsSource = lstColumns

                ' A saved column that is no longer offered upstream is cleared, while an empty one
                ' is left untouched.
                If CurrentObject.col <> "" Then
                    If lstColumns.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub cb_format_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.format = cb_format.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    ''' <summary>
    ''' Checked and Unchecked together keep quiet equal to the box state once loading is done.
    ''' </summary>
    Private Sub chb_quiet_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.quiet = True
        End If
    End Sub

    Private Sub chb_quiet_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.quiet = False
        End If
    End Sub

    Private Sub txt_tz_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.tz = txt_tz.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_TimeZone()
        win.ShowDialog()
        ' Assigning txt_tz.Text raises txt_tz_TextChanged, which is what stores the chosen code in
        ' CurrentObject.tz.
        If win.isApply Then
            txt_tz.Text = win.getCode()
        End If
    End Sub

    Private Sub txt_locale_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.locale = txt_locale.Text
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Opens a reference page on locale settings through the shell's default handler.
        Process.Start("https://cran.r-project.org/web/packages/readr/vignettes/locales.html")
    End Sub

    Private Sub txt_truncated_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.truncated = txt_truncated.Text
        End If
    End Sub
End Class
