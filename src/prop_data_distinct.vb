' Lets the user choose which columns a distinct step uses, and set its keep-all flag, from the
' columns produced by the nearest earlier enabled step in the same parent list. On first load the
' column list is built from that step's Final_Columns and Final_ColumnsDef, and earlier choices
' are restored by matching names. After that, every checkbox or menu change rewrites
' CurrentObject.cols from the local list. The firstLoad flag gates both the one-time build and the
' keep_all write-back.
Imports Norvetix.NORVETIX
Imports Norvetix.DataProcClass
Imports System.Windows
Imports System.Windows.Input

Public Class prop_data_distinct

    Public CurrentObject As Norvetix.DataProcClass.data_distinct

    Dim firstLoad As Boolean = True

    Dim Cols As New List(Of DataProcClass.CheckedColumn)


    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter reruns the plot through the main window's plot definition, as if its run
        ' button had been clicked.
        If e.Key = Key.Enter Then
            Dim MW As MainWindow = My.Application.MainWindow
            MW.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_distinct_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        If firstLoad = True Then


            ' This runs while firstLoad is still True, so the keep_all Checked and Unchecked
            ' handlers it triggers do not write the value back.
            If CurrentObject.keep_all Then keep_all.IsChecked = True Else keep_all.IsChecked = False


            Dim currentIndex = 0
            'miesto pre nastavenie enabled 
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim updateFromIndex As Integer
            If currentIndex > 0 Then
                ' Walks backwards to the closest earlier step that is enabled and has output
                ' columns. For example, at index 3 with step 2 disabled and step 1 enabled with
                ' columns, updateFromIndex becomes 1.
                For i = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        updateFromIndex = i
                        Exit For
                    End If
                Next

                For i2 = 0 To CurrentObject.parent.Objects(updateFromIndex).Info.Final_Columns.count - 1

                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(updateFromIndex).Info.Final_Columns(i2), CurrentObject.parent.Objects(updateFromIndex).Info.Final_ColumnsDef(i2)))

                Next

                ' Restores saved choices by matching names, so a column absent from
                ' CurrentObject.cols keeps the Checked state CheckedColumn starts with.
                For Each column As DataProcClass.CheckedColumn In cols
                    For item As Integer = 0 To CurrentObject.cols.Count - 1
                        If column.Name = CurrentObject.cols(item).Name Then
                            column.Checked = CurrentObject.cols(item).Checked
                            Exit For
                        End If
                    Next
                Next

                cb_gather2.ItemsSource = cols
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' The new state goes to every selected row, so ticking one box in a multi-selection ticks
        ' them all.
        For Each item As DataProcClass.CheckedColumn In cb_Gather2.SelectedItems
            item.Checked = True
        Next

        ' Clearing and then reassigning the source makes the list rebuild its rows, so the changed
        ' Checked values appear.
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = cols
        NacitajGatherCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each item As DataProcClass.CheckedColumn In cb_Gather2.SelectedItems
            item.Checked = False
        Next

        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = cols
        NacitajGatherCols()
    End Sub

    ''' <summary>
    ''' Replaces CurrentObject.cols with the checked CheckedColumn objects themselves, in list
    ''' order.
    ''' </summary>
    Private Sub NacitajGatherCols()
        CurrentObject.cols.clear()

        For i = 0 To cols.Count - 1
            If cols(i).Checked = True Then
                CurrentObject.cols.Add(cols(i))
            End If

        Next
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts every row in the list, whether or not it is selected.
        For Each item2 As DataProcClass.CheckedColumn In cb_Gather2.Items

            If item2.Checked = True Then
                item2.Checked = False
            Else
                item2.Checked = True
            End If

        Next

        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = cols
        NacitajGatherCols()
    End Sub

    Private Sub keep_all_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.keep_all = True
    End Sub

    Private Sub keep_all_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.keep_all = False
    End Sub
End Class
