' Edits the settings of a DataProcClass.factor object in a property panel. On first load it copies
' the object's column name, exclude, levels and labels into text boxes. It also offers, as column
' choices, the final columns of the nearest earlier enabled step in the parent's Objects list.
' After that load, each text box and the combo box write their value straight back to
' CurrentObject. The firstLoad flag keeps the filling done by the loader from being written back,
' and pressing Enter in a bound text box runs the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_factor
    ''' <summary>
    ''' Must be set before the panel loads, since the Loaded handler reads it at once.
    ''' </summary>
    Public CurrentObject As DataProcClass.factor
    ''' <summary>
    ''' Stays True until the first Loaded run ends; it stops the change handlers from writing back
    ''' while the controls are filled, and it keeps a later reload from refilling them.
    ''' </summary>
    Dim firstLoad As Boolean =
            True

    ''' <summary>
    ''' Enter runs the plot with the current settings; other keys do nothing.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_factor_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            Me.txt_col_name.Text = CurrentObject.colNAme
            Me.txt_exclude.Text = CurrentObject.exclude
            Me.txt_levels.Text = CurrentObject.levels
            Me.txt_labels.Text = CurrentObject.labels

            Dim FinalColumns As New List(Of String)

            Dim myIndex As Integer = 0
            ' Position of this step in its parent's list; only a step after the first gets a
            ' column list, so at index 0 the combo box stays empty.
            myIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If myIndex > 0 Then
                Dim ii_lastRead As Integer
                ' Walks back toward the start to the nearest enabled step that has final columns.
                ' For example, at index 3 with step 2 disabled and step 1 enabled with columns,
                ' step 1 supplies the list.
                For i = myIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects.Item(i).IsEnabled _
                        And CurrentObject.parent.Objects.Item(i).Info.Final_Columns.Count > 0 Then
                        ii_lastRead = i
                        Exit For
                    End If
                Next
                For i = 0 To CurrentObject.parent.Objects.Item(ii_lastRead).Info.Final_Columns.count - 1
                    FinalColumns.Add(CurrentObject.parent.Objects.Item(ii_lastRead).Info.Final_Columns(i))
                Next
                Me.cb_variable.ItemsSource = FinalColumns

                ' A saved column that is no longer offered is cleared, so the object does not keep
                ' a choice the list lacks.
                If CurrentObject.col <> "" Then
                    If FinalColumns.Contains(CurrentObject.col) Then
                        Me.cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The selection set during loading is skipped here; later changes store the chosen column
        ' name.
        If firstLoad = False Then
            CurrentObject.col = Me.cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = Me.txt_col_name.Text
        End If
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.labels = Me.txt_labels.Text
        End If

    End Sub

    Private Sub txt_levels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.levels = Me.txt_levels.Text
        End If
    End Sub

    Private Sub txt_exclude_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.exclude = Me.txt_exclude.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        ' Fills in an example value; once loading is done, the TextChanged handler stores it on
        ' the object.
        Me.txt_labels.Text = "c(""Lab_A"",""Lab_B"",""Lab_C"")"

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Me.txt_exclude.Text = "c(""c"",""d"")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Me.txt_levels.Text = "c(""a"",""b"",""c"")"
    End Sub
End Class
