' Property panel for a date-component step. On first load it shows the output column name and
' offers a fixed list of component names as the format, selecting the saved one. It lists source
' columns from the nearest earlier enabled step that has final columns. Once loading ends, both
' combo boxes and the text box write their values straight back to the step. firstLoad blocks the
' write-backs that the initial fill would trigger and stops a repeat Loaded event from rebuilding
' the lists.
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class prop_date_component
    Public CurrentObject As DataProcClass.date_component

    Dim firstLoad As Boolean = True
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' As in the date-ceiling panel, Enter reruns the plot through the main window's run
            ' handler with no sender or event arguments.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_date_component_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_col_name.Text = CurrentObject.colNAme

            Dim optionsList As New List(Of String)
            ' The chosen string is stored unchanged in CurrentObject.format, so renaming an entry
            ' here changes the value the step receives.
            optionsList.Add("year")
            optionsList.Add("quarter")
            optionsList.Add("semester")
            optionsList.Add("month")
            optionsList.Add("week")
            optionsList.Add("day")
            optionsList.Add("mday")
            optionsList.Add("wday")
            optionsList.Add("qday")
            optionsList.Add("yday")
            optionsList.Add("hour")
            optionsList.Add("minute")
            optionsList.Add("second")
            optionsList.Add("tz")
            optionsList.Add("am")
            optionsList.Add("pm")
            optionsList.Add("decimal_date")
            optionsList.Add("days_in_month")
            optionsList.Add("leap_year")


            cb_format.ItemsSource = optionsList

            cb_format.SelectedItem = CurrentObject.format

            Dim optionsListCol As New List(Of String)
            Dim currentIndex As Integer = 0
            ' IndexOf gives this step's position among its parent's steps; at position 0, or -1 if
            ' absent, there is no predecessor and the column list is never filled.
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If currentIndex > 0 Then
                Dim foundIndex As Integer
                For i As Integer = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects.Item(i).IsEnabled And CurrentObject.parent.Objects.Item(i).Info.Final_Columns.Count > 0 Then
                        foundIndex = i
                        Exit For
                    End If
                Next


                ' When no earlier step qualifies, foundIndex is still 0, so the first step's
                ' columns are offered.
                For i = 0 To CurrentObject.parent.Objects.Item(foundIndex).Info.Final_Columns.count - 1
                    optionsListCol.Add(CurrentObject.parent.Objects.Item(foundIndex).Info.Final_Columns(i))
                Next

                cb_variable.ItemsSource = optionsListCol
                ' Unlike the ceiling panel, an empty saved column is left alone; only a non-empty
                ' name missing from the upstream columns is cleared.
                If CurrentObject.col <> "" Then
                    If optionsListCol.Contains(CurrentObject.col) Then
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
        ' The guard skips the selection events raised while Loaded assigns ItemsSource and
        ' SelectedItem, so initialization cannot overwrite the stored column.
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

End Class
