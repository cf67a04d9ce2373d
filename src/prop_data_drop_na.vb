' Lets the user choose which columns a drop-NA step acts on, from the columns produced by the
' nearest earlier enabled step in the same parent list. On first load the column list is built
' once from that step's Final_Columns and Final_ColumnsDef, and a column is ticked when its name
' appears among the saved names. Each checkbox or menu change then rebuilds CurrentObject.cols as
' a list of the checked names.
Imports Norvetix.NORVETIX
Imports Norvetix.DataProcClass
Imports System.Windows
Imports System.Windows.Input

Public Class prop_data_drop_na

    Public CurrentObject As Norvetix.DataProcClass.data_drop_na

    Dim firstLoad As Boolean = True

    Dim Cols As New List(Of DataProcClass.CheckedColumn)

    Private Sub prop_data_drop_na_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        If firstLoad = True Then
            Dim currentIndex = 0
            'miesto pre nastavenie enabled 
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim updateFromIndex As Integer
            If currentIndex > 0 Then
                ' Searches backwards for the closest earlier step that is enabled and has output
                ' columns, and uses its columns as the source.
                For i = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        updateFromIndex = i
                        Exit For
                    End If
                Next


                For i2 = 0 To CurrentObject.parent.Objects(updateFromIndex).Info.Final_Columns.count - 1

                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(updateFromIndex).Info.Final_Columns(i2), CurrentObject.parent.Objects(updateFromIndex).Info.Final_ColumnsDef(i2)))


                    ' Here the saved selection holds plain column names, so any name equal to the
                    ' column just added marks that newly added entry as checked.
                    For i3 = 0 To CurrentObject.cols.Count - 1
                        If CurrentObject.cols(i3) = CurrentObject.parent.Objects(updateFromIndex).Info.Final_Columns(i2) Then
                            cols(cols.Count - 1).Checked = True

                        End If

                    Next

                Next


                cb_gather.ItemsSource = cols

            End If
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter reruns the plot through the main window's plot definition, just like its run
    ''' button.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim MW As MainWindow = My.Application.MainWindow
            MW.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)

        ' The new state goes to every selected row, not only the clicked one.
        For Each item As DataProcClass.CheckedColumn In cb_Gather.SelectedItems
            item.Checked = True
        Next

        ' Resetting the source makes the list redraw its rows with the changed Checked values.
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = cols
        NacitajGatherCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)

        For Each item As DataProcClass.CheckedColumn In cb_Gather.SelectedItems
            item.Checked = False
        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = cols
        NacitajGatherCols()
    End Sub

    ''' <summary>
    ''' Keeps only the names of checked columns, unlike the distinct step, which stores the column
    ''' objects.
    ''' </summary>
    Private Sub NacitajGatherCols()
        CurrentObject.cols.clear()

        For i = 0 To cols.Count - 1
            If cols(i).Checked = True Then
                CurrentObject.cols.Add(cols(i).Name)
            End If

        Next
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        ' Inverts the check on every row, selected or not, then saves the result.
        For Each item2 As DataProcClass.CheckedColumn In cb_Gather.Items

            If item2.Checked = True Then
                item2.Checked = False
            Else
                item2.Checked = True
            End If

        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = cols
        NacitajGatherCols()
    End Sub

End Class
