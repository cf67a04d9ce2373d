Imports System.Windows
Imports System.Windows.Controls

Public Class prop_data_intersect
    Public CurrentObject
    Private firstLoad As Boolean = True

    Private Sub prop_data_intersect_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Dim lst2sel As New List(Of String)
            For Each ds As DataProcClass.DataSet2 In My.Application.lst_DataSets
                ' The parent's own name is left out, so y can never name the set it belongs to.
                If ds.Name <> CurrentObject.parent.Name Then
                    lst2sel.Add(ds.Name)
                End If
            Next
            txt_y.ItemsSource = lst2sel
            If lst2sel.Contains(CurrentObject.y) Then
                txt_y.SelectedItem = CurrentObject.y
            Else
                ' A y that is not in the list is cleared, so a stale name is dropped.
                CurrentObject.y = ""
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub txt_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.SelectedItem
        End If
    End Sub

End Class
