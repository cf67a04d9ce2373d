' Property panel for a word extraction step that edits the step's start, end, separator, output
' column name and source column. The first Loaded event copies the step's values into the
' controls. It also lists, as source columns, the output columns of the nearest earlier enabled
' step that has any. Later control changes write straight back to the step, gated by firstLoad,
' and Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

Public Class prop_string_word
    Public CurrentObject As DataProcClass.string_word
    ''' <summary>
    ''' True until the first Loaded pass ends, so change events raised while filling the controls
    ''' are ignored and later Loaded events skip the refill.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_string_word_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_end.Text = CurrentObject._end
            txt_start.Text = CurrentObject.start
            txt_sep.Text = CurrentObject.sep

            Dim var_list As New List(Of String)
            Dim globa_index As Integer = 0
            ' For the first step (0) or a step absent from its parent (-1), no column list is
            ' built and cb_variable stays empty.
            globa_index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim lastEnabled As Integer
            If globa_index > 0 Then
                ' Scans backward from the previous step for the closest enabled step with output
                ' columns. If none qualifies, lastEnabled stays 0 and step 0's columns are listed.
                For i = globa_index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        lastEnabled = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To CurrentObject.parent.Objects(lastEnabled).Info.Final_Columns.count - 1
                    var_list.Add(CurrentObject.parent.Objects(lastEnabled).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = var_list

                ' A saved column that upstream no longer produces is reset to empty instead of
                ' being kept.
                If CurrentObject.col <> "" Then
                    If var_list.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If


            End If
            ' Set last so that the SelectedItem assignment above does not trigger a write back to
            ' col.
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

    Private Sub txt_start_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.start = txt_start.Text
        End If
    End Sub

    Private Sub txt_end_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject._end = txt_end.Text
        End If
    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.sep = txt_sep.Text
        End If
    End Sub
End Class
