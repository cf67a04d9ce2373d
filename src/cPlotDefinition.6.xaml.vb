' Event handlers for the plot definition control's object list: copying a selected object into the
' current dataset, copying its RCode text to the clipboard, moving the selected object up or down
' one place, removing it after confirmation, saving the dataset through an R write.table command,
' and adding a procedure named by a menu item's Tag. Edits are allowed only when
' DataProcClass.CanBeEdited accepts the selected item's Text. Handlers that change
' currentDataSet.Objects set Updated to True and call RefreshPanel, and the shift and remove
' handlers also call LoadPlot. Exceptions are swallowed silently, except in the save handler,
' which reports them in a message box.
Imports System.IO
Imports System.Windows
Imports System.Windows.Input

Partial Public Class cPlotDefinition
    Inherits System.Windows.Controls.UserControl

#Region "Plots menu"
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        Try
            If IsNothing(lst_DataObjects.SelectedItem) = False Then

                Dim objAux As Object
                objAux = lst_DataObjects.SelectedItem
                Dim dataProc As New DataProcClass
                ' Items that fail CanBeEdited get an error box instead of being copied.
                If dataProc.CanBeEdited(objAux.Text) Then

                    Dim tmpDataSetObject As New Object

                    ' The result of Functions.DeepClone is appended, not objAux itself, so the
                    ' list gains a separate entry after the existing objects.
                    tmpDataSetObject = Functions.DeepClone(objAux)
                    currentDataSet.Objects.Add(tmpDataSetObject)
                    currentDataSet.Updated = True
                    RefreshPanel()
                Else

                    System.Windows.MessageBox.Show("Selected object can not be copied inside one dataset object.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        Try
            If IsNothing(lst_DataObjects.SelectedItem) = False Then
                ' RCode is read late-bound from the selected item, so an item without it throws,
                ' and the empty Catch leaves the clipboard unchanged.
                System.Windows.Clipboard.SetText(lst_DataObjects.SelectedItem.RCode.ToString.Trim)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Try
            ' Exactly one selection is required because only SelectedItem is moved.
            If lst_DataObjects.SelectedItems.Count = 1 Then
                Dim dataProc As New DataProcClass
                If dataProc.CanBeEdited(lst_DataObjects.SelectedItem.Text) Then
                    Dim nobjectIndex As Integer

                    nobjectIndex = currentDataSet.Objects.IndexOf(lst_DataObjects.SelectedItem)
                    ' Index 0 is already the top, so nothing moves. For example, with A,B,C and B
                    ' selected, the index is 1: B is removed and reinserted at 0, giving B,A,C.
                    If nobjectIndex > 0 Then

                        Dim tmpDataSetObject As New Object
                        tmpDataSetObject = lst_DataObjects.SelectedItem
                        currentDataSet.Objects.Remove(tmpDataSetObject)
                        currentDataSet.Objects.Insert(nobjectIndex - 1, tmpDataSetObject)
                        currentDataSet.Updated = True
                        LoadPlot(currentDataSet)
                        RefreshPanel()
                        ' The moved object is selected again after the panel is rebuilt, so
                        ' repeated clicks keep moving the same item.
                        lst_DataObjects.SelectedItem = tmpDataSetObject
                    End If
                Else
                    System.Windows.MessageBox.Show("Selected object can not be shifted inside one dataset object.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseDown_1(sender As Object, e As MouseButtonEventArgs)
        Try
            If lst_DataObjects.SelectedItems.Count = 1 Then
                Dim dataProc As New DataProcClass
                If dataProc.CanBeEdited(lst_DataObjects.SelectedItem.Text) Then
                    Dim nobjectIndex As Integer

                    nobjectIndex = currentDataSet.Objects.IndexOf(lst_DataObjects.SelectedItem)
                    ' The last item sits at Count - 1 and stays put. For example, with A,B,C and A
                    ' selected, the index is 0: removing A leaves B,C, and inserting at 1 gives
                    ' B,A,C.
                    If nobjectIndex < currentDataSet.Objects.Count - 1 Then

                        Dim tmpDataSetObject As New Object
                        tmpDataSetObject = lst_DataObjects.SelectedItem
                        currentDataSet.Objects.Remove(tmpDataSetObject)
                        currentDataSet.Objects.Insert(nobjectIndex + 1, tmpDataSetObject)
                        currentDataSet.Updated = True
                        LoadPlot(currentDataSet)
                        RefreshPanel()
                        lst_DataObjects.SelectedItem = tmpDataSetObject
                    End If
                Else
                    System.Windows.MessageBox.Show("Selected object can not be shifted inside one dataset object.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseDown_2(sender As Object, e As MouseButtonEventArgs)
        Try
            ' Although the loop below walks SelectedItems, this test means only a single selected
            ' item is ever removed.
            If lst_DataObjects.SelectedItems.Count = 1 Then
                Dim dataProc As New DataProcClass
                If dataProc.CanBeEdited(lst_DataObjects.SelectedItem.Text) Then
                    If System.Windows.MessageBox.Show("Can you really remove selected plot objects?", "Remove plot object", MessageBoxButton.YesNo, MessageBoxImage.Question) = System.Windows.MessageBoxResult.Yes Then

                        For Each tmpDataSetObject As Object In lst_DataObjects.SelectedItems
                            currentDataSet.Objects.Remove(tmpDataSetObject)
                        Next

                        LoadPlot(currentDataSet)
                        currentDataSet.Updated = True
                        RefreshPanel()
                    End If

                Else
                    System.Windows.MessageBox.Show("Selected object can not be removed.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            If Not IsNothing(currentDataSet) Then
                Dim SaveFileDialog As New System.Windows.Forms.SaveFileDialog
                SaveFileDialog.Title = "Save Dataset Locally"
                SaveFileDialog.Filter = "CSV File (*.csv)|*.csv|Text File (*.txt)|*.txt"
                SaveFileDialog.DefaultExt = ".txt"

                If SaveFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' The file is written by R through Functions.StreamInput, with the dataset's
                    ' Name used as the R object name.
                    If File.Exists(SaveFileDialog.FileName) Then File.Delete(SaveFileDialog.FileName)

                    ' Backslashes become forward slashes because a backslash is an escape
                    ' character inside R string literals, so C:\data\out.txt becomes
                    ' C:/data/out.txt. The output is tab-separated with "." decimals, NA for
                    ' missing values and no row names, whichever extension was chosen.
                    Dim tmppath As String = SaveFileDialog.FileName.ToString.Replace("\", "/")
                    Functions.StreamInput("write.table(" & currentDataSet.Name & ", file=""" & tmppath & """, sep=""\t"", dec=""."", na=""NA"", row.names=FALSE)" & vbCrLf)

                End If

            End If

        Catch ex As Exception
            System.Windows.MessageBox.Show("The dataset could not be saved: " & ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        Dim tmp_sender As Object
        tmp_sender = sender
        ' The procedure to add comes from the clicked item's Tag, so one handler serves every menu
        ' item that carries a Tag.
        Functions.AddProcToDataset(CStr(tmp_sender.Tag))
    End Sub
#End Region

End Class
