' A WPF property panel that edits a fill-missing-values step: its fill direction and the columns
' it applies to. On first load it sets the direction box from the step's stored direction. It then
' lists the columns of the nearest earlier enabled step that has output columns, ticking those
' already in the step's cols. The checkbox and menu handlers change the ticks, rebind the list and
' rewrite cols from the ticked entries.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_data_fill_na

    ''' <summary>
    ''' Must be set before Loaded fires, since the load handler reads it at once.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_fill_na

    ''' <summary>
    ''' Stays True until the first load finishes, so a later Loaded does not rebuild Cols. It also
    ''' keeps the SelectionChanged fired by setting SelectedIndex during load from writing the
    ''' direction back.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Cols As List(Of DataProcClass.CheckedColumn) = New List(Of DataProcClass.CheckedColumn)

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        ' Enter in the data box reruns the plot through the main window's plot definition.
        If e.Key = Key.Return Then CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Private Sub prop_data_fill_na_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then

            ' Contains is used because the stored value carries its own quotes, as written by the
            ' selection handler below.
            If CurrentObject.direction.Contains("down") Then
                txt_direction.SelectedIndex = 0
            ElseIf CurrentObject.direction.Contains("up") Then
                txt_direction.SelectedIndex = 1
            End If

            Dim Index As Integer = 0
            Index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            If Index > 0 Then
                Dim prdata_index As Integer
                ' Walks backward from the step just before this one and stops at the first enabled
                ' step with columns.
                For i = Index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        prdata_index = i
                        Exit For
                    End If
                Next

                For i = 0 To CInt(CurrentObject.parent.Objects(prdata_index).Info.Final_Columns.count - 1)
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(prdata_index).Info.Final_Columns(i), CurrentObject.parent.Objects(prdata_index).Info.Final_ColumnsDef(i)))

                    ' If "x" is in cols and this column is named "x", the entry just added is
                    ' ticked.
                    For kk = 0 To CurrentObject.cols.Count - 1
                        If CStr(CurrentObject.cols(kk)) = CurrentObject.parent.Objects(prdata_index).Info.Final_Columns(i) Then Cols.Item(Cols.Count - 1).Checked = True
                    Next

                Next
                cb_gather.ItemsSource = Cols
            End If


            firstLoad = False
        End If
    End Sub

    Private Sub txt_direction_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then
            If txt_direction.SelectedIndex = 0 Then
                ' The quotes are part of the stored string.
                CurrentObject.direction = """down"""
            ElseIf txt_direction.SelectedIndex = 1 Then
                CurrentObject.direction = """up"""
            End If
        End If
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)

        For Each col As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            col.checked = True
        Next

        ' Clearing and reassigning ItemsSource makes the list redraw with the changed ticks.
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols

        NacitajGatherCols()

    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)

        For Each col As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            col.checked = False
        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols

        NacitajGatherCols()
    End Sub

    Private Sub NacitajGatherCols()
        ' cols is rebuilt from scratch in the order of Cols.
        CurrentObject.cols.Clear()
        For i = 0 To Cols.count - 1
            If Cols(i).checked = True Then CurrentObject.cols.Add(Cols(i).Name)
        Next
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts the tick on every listed column, not only the selected ones.
        For Each col As DataProcClass.CheckedColumn In cb_gather.Items
            If col.checked = True Then
                col.checked = False
            Else
                col.checked = True
            End If
        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols

        NacitajGatherCols()
    End Sub
End Class
