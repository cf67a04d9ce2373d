' Property panel for a rounding step. On first load it fills the column name and digits boxes. It
' offers as column choices the final columns of the nearest earlier step that is enabled and has
' columns. After that, each edit is written straight back to the object, and pressing Enter in the
' data box reruns the plot.
Imports System.Windows
Imports System.Windows.Forms
Imports Xceed.Wpf.AvalonDock.Controls
Imports System.Windows.Controls

Public Class prop_numeric_round
    Public CurrentObject As DataProcClass.numeric_round
    Private firstLoad As Boolean = True 'flag to initialise only once

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Calls the main window's run-plot handler directly, passing no sender or event args.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_numeric_round_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_digits.Text = CurrentObject.digits

            'update the numeric variables from the previous tabs
            Dim ColList As New List(Of String)
            Dim currentIndex = 0
            ' IndexOf gives -1 when the object is absent, so neither the first step nor a missing
            ' one gets a column list.
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If currentIndex > 0 Then
                ' Stays 0 when no earlier step qualifies, so step 0's columns are then used
                ' whatever its state.
                Dim lastboxtoread As Integer
                ' Walks backwards so the nearest step wins. For example, at index 3 with step 2
                ' disabled and step 1 enabled with columns, step 1 is chosen.
                For i = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        lastboxtoread = i
                        Exit For
                    End If
                Next
                'now loop through the col variables of the last valid dta transform
                For i = 0 To CurrentObject.parent.Objects(lastboxtoread).Info.Final_Columns.count - 1
                    ColList.Add(CurrentObject.parent.Objects(lastboxtoread).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = ColList
                'try to assign the variable value
                If CurrentObject.col <> "" Then
                    If ColList.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If
            ' Until this point the change handlers skip writing back, including the SelectedItem
            ' assignment above.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_digits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.digits = txt_digits.Text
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
End Class
