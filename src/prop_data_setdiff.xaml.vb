Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Settings panel bound to one setdiff step: the other dataset y and the direction Mode, "xy"
''' or "yx".
''' </summary>
Public Class prop_data_setdiff
    Public CurrentObject As DataProcClass.data_setdiff
    Private firstLoad As Boolean = True

    Private Sub prop_data_setdiff_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Dim lst2sel As New List(Of String)
            For Each ds As DataProcClass.DataSet2 In My.Application.lst_DataSets
                ' The parent table is left out, so a table is never compared with itself.
                If ds.Name <> CurrentObject.parent.Name Then
                    lst2sel.Add(ds.Name)
                End If
            Next
            txt_y.ItemsSource = lst2sel
            If lst2sel.Contains(CurrentObject.y) Then
                txt_y.SelectedItem = CurrentObject.y
            Else
                ' A stored y that is no longer among the choices is cleared rather than kept.
                CurrentObject.y = ""
            End If

            ' Indexes follow the order of the items in the XAML.
            If CurrentObject.Mode = "yx" Then
                cb_Mode.SelectedIndex = 1
            Else
                cb_Mode.SelectedIndex = 0
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub txt_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.SelectedItem
        End If
    End Sub

    Private Sub cb_Mode_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Mode.SelectedIndex = 0 Then CurrentObject.Mode = "xy"
            If cb_Mode.SelectedIndex = 1 Then CurrentObject.Mode = "yx"
        End If
    End Sub

End Class
