' Property panel for a factor_shift step that edits the step's column name, its n value and its
' source column. On the first Loaded event it copies the step's fields into the controls and lists
' the columns of the nearest earlier enabled step that has any. Each change handler then writes
' its control back into CurrentObject, which firstLoad holds off until loading ends.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_factor_shift
    Public CurrentObject As DataProcClass.factor_shift
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_factor_shift_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            txt_col_name.Text = CurrentObject.colNAme
            ' Text boxes are filled before firstLoad is cleared, so the TextChanged events they
            ' raise do not write back.
            txt_n.Text = CurrentObject.n


            Dim lst As New List(Of String)
            Dim currentIndex As Integer = 0

            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' Only a step with something before it in the list gets a column list; index 0 or -1
            ' skips this block.
            If currentIndex > 0 Then
                Dim sourceIndex As Integer
                ' Uses the nearest earlier enabled step with columns; if none matches, sourceIndex
                ' stays 0.
                For u As Integer = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(u).IsEnabled And CurrentObject.parent.Objects(u).Info.Final_Columns.Count > 0 Then
                        sourceIndex = u
                        Exit For
                    End If
                Next

                For u As Integer = 0 To CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns.count - 1
                    lst.Add(CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns(u))
                Next

                cb_variable.ItemsSource = lst

                If CurrentObject.col <> "" Then
                    ' Keeps the saved column selected if it is still offered; otherwise col is
                    ' reset to "".
                    If lst.Contains(CurrentObject.col) Then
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
            ' Active only after loading, so setting SelectedItem in Loaded does not write back.
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    Private Sub txt_n_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Stores the text box contents as n each time they change after loading.
            CurrentObject.n = txt_n.Text
        End If
    End Sub

End Class
