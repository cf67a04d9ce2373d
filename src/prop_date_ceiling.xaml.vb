' Property panel for a date-ceiling step. On first load it copies the step's column name and unit
' into the text boxes. It fills the column combo with the final columns of the nearest earlier
' enabled step that has any. After that, edits in the text boxes and combo write straight back to
' the step. firstLoad stops the initial fill from echoing back and stops a later Loaded event from
' refilling the panel.
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class prop_date_ceiling
    Public CurrentObject
    Dim firstLoad As Boolean = True
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Enter reruns the whole plot by calling the main window's run handler directly, with
            ' no sender or event arguments.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_date_ceiling_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_unit.Text = CurrentObject.unit
          
            Dim optionsList As New List(Of String)
            Dim currentIndex As Integer = 0
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If currentIndex > 0 Then
                Dim foundIndex As Integer
                ' Scans backwards from the step just before this one and takes the first enabled
                ' step with at least one final column; e.g. at index 3 with step 2 disabled and
                ' step 1 enabled with columns, foundIndex becomes 1.
                For i As Integer = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        foundIndex = i
                        Exit For
                    End If
                Next
             

                ' If no earlier step qualifies, foundIndex keeps its default of 0, so the first
                ' step's columns are listed.
                For i = 0 To CurrentObject.parent.Objects(foundIndex).Info.Final_Columns.count - 1
                    optionsList.Add(CurrentObject.parent.Objects(foundIndex).Info.Final_Columns(i))
                Next

                cb_col.ItemsSource = optionsList
                If optionsList.Contains(CurrentObject.col) Then
                    cb_col.SelectedItem = CurrentObject.col
                Else
                    ' A saved column that the upstream step no longer produces is cleared rather
                    ' than kept.
                    CurrentObject.col = ""
                End If

            End If
            firstLoad = False

        End If

    End Sub

    Private Sub cb_col_name_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = cb_col.SelectedItem
        End If

    End Sub


    Private Sub txt_unit_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.unit = txt_unit.Text
        End If

    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Wraps the menu item's Tag in double quotes; the resulting text change stores it as the
        ' unit once loading is done.
        txt_unit.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If

    End Sub
End Class
