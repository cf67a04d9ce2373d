' Property panel that connects a factor_shuffle step's settings to its editor controls. On first
' load it copies colNAme into the text box. It also fills the variable combo box with column names
' taken from an earlier step in the parent's Objects list. It then clears firstLoad, so later
' edits in either control are written straight back to the step. Pressing Enter in the data box
' re-runs the plot through the main window.
Imports System.Windows.Input

Partial Public Class prop_factor_shuffle

    Public CurrentObject As DataProcClass.factor_shuffle
    ''' <summary>
    ''' Stays True while Loaded fills the controls, so the change handlers ignore those programmatic
    ''' edits; it is set False only once, so later Loaded events do not refill the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim parentWindow As MainWindow = CType(My.Application.MainWindow, MainWindow)
            parentWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_factor_shuffle_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            Dim myList As New List(Of String)
            Dim myIndex As Integer = 0
            Dim sourceIndex As Integer

            ' Columns come from the nearest earlier enabled step that has final columns. If no
            ' such step exists, sourceIndex stays 0 and the first step's columns are used. A first
            ' step (index 0) or an absent one gets an empty list.
            myIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If myIndex > 0 Then
                For k As Integer = myIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(k).IsEnabled And CurrentObject.parent.Objects(k).Info.Final_Columns.Count > 0 Then
                        sourceIndex = k
                        Exit For
                    End If
                Next
                For j As Integer = 0 To CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns.count - 1
                    myList.Add(CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns(j))
                Next

                cb_variable.ItemsSource = myList


                ' A saved col that is no longer among the offered columns is cleared rather than
                ' selected, so the step never keeps a column the combo box cannot show.
                If CurrentObject.col <> "" Then
                    If myList.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub


End Class
