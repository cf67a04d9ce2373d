' Edits a data_group_by step held in CurrentObject. On first load it builds a checklist of columns
' from the nearest earlier enabled step that has output columns, marking those already in the
' step's cols list. Each check, uncheck or inversion then rebinds the list and rebuilds cols from
' the checked entries. Unlike the gather editor, cols receives the CheckedColumn objects
' themselves rather than their names.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_data_group_by
    Public CurrentObject As DataProcClass.data_group_by
    ''' <summary>
    ''' Set to False after the first Loaded run, so the column list is built only once.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Cols As New List(Of DataProcClass.CheckedColumn)


    Private Sub prop_data_group_by_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim pIndex, aIndex As Integer
        If firstLoad = True Then
            ''''''''''''''''''''''''''''''
            'vsetky parent data alebo analyzy
            '''''''''''''''''''''''''''''
            pIndex = 0
            ' If this step is first (0) or absent (-1), no list is built and cb_gather2 stays
            ' empty.
            pIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If pIndex > 0 Then
                ' Uses the same backward search as the gather editor: the nearest earlier enabled
                ' step with output columns, or step 0 if none qualifies.
                For a = pIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(a).IsEnabled = True And CurrentObject.parent.Objects(a).Info.Final_Columns.Count > 0 Then
                        aIndex = a
                        Exit For
                    End If
                Next
                For a = 0 To CurrentObject.parent.Objects(aIndex).Info.Final_Columns.count - 1
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(aIndex).Info.Final_Columns(a), CurrentObject.parent.Objects(aIndex).Info.Final_ColumnsDef(a)))

                    'naplnit zoznam zaskrtnutych prediktorov
                    For b = 0 To CurrentObject.cols.Count - 1
                        ' Matching is by Name, so a saved selection is restored onto the freshly
                        ' built CheckedColumn objects.
                        If CurrentObject.cols(b).Name = CurrentObject.parent.Objects(aIndex).Info.Final_Columns(a) Then
                            Cols(Cols.Count - 1).Checked = True
                        End If
                    Next
                Next
                cb_gather2.ItemsSource = Cols


            End If
            firstLoad = False

        End If
    End Sub


    Private Sub CheckBox_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Checks every selected row, then rebinds so the list re-reads each item's Checked value.
        For Each item As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
            item.Checked = True
        Next

        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols
        NacitajGatherCols()

    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        For Each item As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
            item.Checked = False
        Next

        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols
        NacitajGatherCols()

    End Sub

    Private Sub NacitajGatherCols()

        CurrentObject.cols.Clear()
        For i = 0 To Cols.Count - 1
            If Cols(i).Checked Then

                ' The step keeps the same CheckedColumn instances that Cols holds, in source
                ' column order.
                CurrentObject.cols.Add(Cols(i))
            End If
        Next


    End Sub

    ''' <summary>
    ''' Inverts every column's check, then rebinds and rebuilds cols.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        For Each item As DataProcClass.CheckedColumn In cb_gather2.Items
            If item.Checked = True Then
                item.Checked = False
            Else
                item.Checked = True
            End If
        Next

        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols
        NacitajGatherCols()


    End Sub


End Class
