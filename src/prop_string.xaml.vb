' Property panel that lets the user choose one column for the bound step object and give it a
' name. The column list comes from the nearest earlier enabled step that has output columns.
' Loaded fills the controls once from CurrentObject, and the change handlers then write edits back
' to it. The firstLoad flag keeps those handlers from writing while the controls are being filled.
' Pressing Enter reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_string
    Public CurrentObject As Object
    Private firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Private Sub prop_string_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            Dim nSeries = New List(Of String)
            Dim ID As Integer = 0
            ' Only an object with a step before it (index above 0) gets a column list; index 0, or
            ' -1 if it is not in the list, leaves the combo box empty.
            ID = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If ID > 0 Then
                Dim ID_good As Integer
                ' Searches backwards for the closest usable step; if none qualifies, ID_good keeps
                ' its default of 0 and step 0's columns are listed.
                For i As Integer = ID - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        ID_good = i : Exit For
                    End If
                Next

                For i As Integer = 0 To CurrentObject.parent.Objects(ID_good).Info.Final_Columns.count - 1
                    nSeries.Add(CurrentObject.parent.Objects(ID_good).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = nSeries
                If CurrentObject.col <> "" Then
                    If nSeries.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        ' A saved column that the upstream step no longer outputs is cleared.
                        CurrentObject.col = ""
                    End If
                End If
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.col = cb_variable.SelectedItem
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.colNAme = txt_col_name.Text
    End Sub
End Class
