' Lets the user choose which columns from the nearest earlier enabled step that has output columns
' are kept, and edit a per-column Fun text. The Loaded handler builds the shared Cols list once
' and restores saved choices into it. Each later edit changes Cols and then calls
' NacitajGatherCols, which copies the checked entries into CurrentObject.cols.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_data_rename
    Public CurrentObject As DataProcClass.data_rename
    Private firstLoad As Boolean = True
    Private Cols As New List(Of DataProcClass.CheckedColumn)

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_rename_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again when the panel is shown again, so the flag keeps Cols from being
        ' rebuilt and filled twice.
        If firstLoad Then
            Dim p As Integer = 0
            p = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' At index 0 there is no earlier step, so the list stays empty.
            If p > 0 Then
                Dim predchadzajuca As Integer
                For i = p - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        predchadzajuca = i
                        Exit For
                    End If
                Next
                ' Final_Columns and Final_ColumnsDef are read at the same index j, so the two
                ' lists must line up entry for entry.
                For j = 0 To CurrentObject.parent.Objects(predchadzajuca).Info.Final_Columns.count - 1
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(predchadzajuca).Info.Final_Columns(j), CurrentObject.parent.Objects(predchadzajuca).Info.Final_ColumnsDef(j)))
                Next

                ' Saved settings are matched by column name, and the first match wins. A saved
                ' column that the earlier step no longer outputs is not restored.
                For Each col In Cols
                    For i = 0 To CurrentObject.cols.Count - 1
                        If col.Name = CurrentObject.cols(i).Name Then
                            col.Checked = CurrentObject.cols(i).Checked
                            col.Fun = CurrentObject.cols(i).Fun
                            Exit For
                        End If
                    Next
                Next

                cb_gather.ItemsSource = Cols
            End If


            firstLoad = False
        End If
    End Sub
       
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' Ticking one box applies the tick to every selected row, so several columns can be
        ' checked at once.
        For Each obj As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            obj.Checked = True
        Next
        ' Clearing and reassigning ItemsSource makes the list redraw with the new Checked values.
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each obj As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            obj.Checked = False
        Next
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub NacitajGatherCols()
        ' Rebuilds the list in upstream column order. It adds the same CheckedColumn objects that
        ' are in Cols, so they are shared rather than copied.
        CurrentObject.cols.Clear()
        For i = 0 To Cols.Count - 1
            If Cols(i).Checked Then CurrentObject.cols.Add(Cols(i))
        Next
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts each row's Checked state. For example, with A checked and B unchecked, the
        ' result is A unchecked and B checked.
        For Each obj As DataProcClass.CheckedColumn In cb_gather.Items
            If obj.Checked Then
                obj.Checked = False
            Else
                obj.Checked = True
            End If
        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        For Each col In Cols
            ' The TextBox Tag holds the column name. Tag and Text are read late-bound from sender.
            If col.Name = sender.Tag Then
                col.Fun = sender.Text
                NacitajGatherCols()
                Exit For
            End If
        Next
       
    End Sub
End Class
