' Property panel that connects a factor_relevel step to its editor controls. On the first Loaded
' event it copies the step's stored values into the text boxes and fills the column picker from an
' earlier step. After that, each change handler writes the edited value straight back into
' CurrentObject, and the firstLoad flag keeps these two phases apart.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_factor_relevel
    Public CurrentObject As DataProcClass.factor_relevel
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the change handlers ignore the events raised
    ''' when Loaded itself sets Text and SelectedItem.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        ' Pressing Enter reruns the plot through the main window, so edits take effect without
        ' clicking the run button.
        If e.Key = Input.Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_factor_relevel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again when the panel is shown again; the flag keeps the controls from
        ' being reset each time.
        If firstLoad Then

            txt_col_name.Text = CurrentObject.colNAme
            txt_levels.Text = CurrentObject.code
            txt_after.Text = CurrentObject.after


            Dim lst As New List(Of String)
            Dim currentIndex As Integer = 0

            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' A step at index 0, or one not found (IndexOf gives -1), gets no column list, and its
            ' col is left unchanged.
            If currentIndex > 0 Then
                Dim sourceIndex As Integer
                ' Uses the nearest earlier step that is enabled and has columns; if none matches,
                ' sourceIndex stays 0.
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
                    ' A saved column that the earlier step no longer offers is cleared. For
                    ' example, col "age" against columns {"x","y"} becomes "".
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
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    Private Sub txt_levels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.code = txt_levels.Text
        End If
    End Sub

    Private Sub txt_after_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.after = txt_after.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inserts a sample levels expression; the TextChanged it raises stores the text in code
        ' once loading is done.
        txt_levels.Text = "c(""Cat_B"", ""Cat_A"")"
    End Sub
End Class
