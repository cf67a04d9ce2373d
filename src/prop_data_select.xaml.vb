' Edits a column-selection step: the user ticks columns in a checklist or types a selection
' expression, and both are stored on CurrentObject. On first load, the checklist Cols is built
' from the final columns and definitions of the nearest earlier enabled step. Entries start ticked
' when their name already appears in CurrentObject.cols. Each tick change or inversion ends by
' rebuilding CurrentObject.cols from the ticked entries of Cols, which serves as the working
' state.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_data_select
    Public CurrentObject As DataProcClass.data_select
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Holds one CheckedColumn per offered column, in the earlier step's column order; the
    ''' firstLoad guard means it is filled only once.
    ''' </summary>
    Dim Cols As New List(Of DataProcClass.CheckedColumn)
    Private Sub prop_data_select_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_replaceList.Text = CurrentObject.colsFun


            Dim index As Integer = 0

                index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
                If index > 0 Then
                    Dim lastenabled As Integer
                    ' This uses the same backward search as the sampling step: the closest earlier
                    ' enabled step with columns, falling back to index 0 when none qualifies.
                    For i As Integer = index - 1 To 0 Step -1
                        If (CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0) Then
                            lastenabled = i
                            Exit For
                        End If
                    Next

                For i As Integer = 0 To CurrentObject.parent.Objects(lastenabled).Info.Final_Columns.count - 1 Step +1
                    ' Final_Columns and Final_ColumnsDef are read at the same index, so the two
                    ' lists are paired by position.
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(lastenabled).Info.Final_Columns(i), CurrentObject.parent.Objects(lastenabled).Info.Final_ColumnsDef(i)))

                    For k As Integer = 0 To CurrentObject.cols.Count - 1
                        If CurrentObject.cols(k).Name = CurrentObject.parent.Objects(lastenabled).Info.Final_Columns(i) Then
                            Cols(Cols.Count - 1).Checked = True
                        End If
                    Next
                Next

                    cb_gather2.ItemsSource = Cols
                End If
            firstLoad = False


        End If
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' The change applies to every selected row, not just the clicked one. Setting ItemsSource
        ' to Nothing and back afterwards makes the list redraw the new Checked values.
        For Each col As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
            col.Checked = True
        Next
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each col As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
            col.Checked = False
        Next
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols
        NacitajGatherCols()
    End Sub
    ''' <summary>
    ''' Clears CurrentObject.cols and refills it with the ticked entries of Cols, keeping the order
    ''' of Cols.
    ''' </summary>
    Private Sub NacitajGatherCols()
        CurrentObject.cols.Clear()
        For i As Integer = 0 To Cols.Count - 1 Step +1
            If Cols(i).Checked Then
                CurrentObject.cols.Add(Cols(i))
            End If
        Next
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts every entry's tick, so a ticked A and an unticked B become an unticked A and a
        ' ticked B.
        For Each col As DataProcClass.CheckedColumn In cb_gather2.Items
            If col.Checked Then
                col.Checked = False
            Else
                col.Checked = True
            End If
        Next
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim tag = sender.Tag
        ' Fills in an example expression for the chosen menu tag, and any other tag leaves the
        ' text unchanged. The resulting TextChanged stores the text in colsFun.
        If tag = "contains" Then
            txt_replaceList.Text = "contains(""etal"")"
        ElseIf tag = "starts_with" Then
            txt_replaceList.Text = "starts_with(""Petal"")"
        ElseIf tag = "ends_with" Then
            txt_replaceList.Text = "ends_with(""Width"")"
        ElseIf tag = "matches" Then
            txt_replaceList.Text = "matches("".t."")"
        ElseIf tag = "B:F" Then
            txt_replaceList.Text = "B:F"
        End If
    End Sub

    Private Sub txt_replaceList_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colsFun = txt_replaceList.Text
        End If
    End Sub
End Class
