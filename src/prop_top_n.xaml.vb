' Property panel for a top-n step that edits the count n and an optional weight column. The weight
' column is chosen from the nearest earlier enabled step that has output columns. Loaded fills the
' controls once, after which text and selection changes write straight back to CurrentObject. The
' firstLoad flag suppresses those writes during filling. Enter reruns the plot, and menu items set
' n from their Tag.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_top_n
    Public CurrentObject As DataProcClass.data_top_n
    Private firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Private Sub prop_top_n_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_n.Text = CurrentObject.n
            Dim nSeries = New List(Of String)
            ' The leading empty entry lets the user select no weight column.
            nSeries.Add("")
            Dim ID As Integer = 0
            ID = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If ID > 0 Then
                Dim ID_good As Integer
                ' Same backward search as prop_string: if no earlier step qualifies, ID_good stays
                ' 0.
                For i As Integer = ID - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        ID_good = i : Exit For
                    End If
                Next

                For i As Integer = 0 To CurrentObject.parent.Objects(ID_good).Info.Final_Columns.count - 1
                    nSeries.Add(CurrentObject.parent.Objects(ID_good).Info.Final_Columns(i))
                Next
                cb_wt.ItemsSource = nSeries
                ' A saved weight missing from the list is kept, not cleared; the combo box simply
                ' shows no selection.
                If CurrentObject.wt <> "" Then
                    If nSeries.Contains(CurrentObject.wt) Then
                        cb_wt.SelectedItem = CurrentObject.wt
                    End If
                End If
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub cb_wt_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentObject.wt = cb_wt.SelectedItem
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting Text raises txt_n_TextChanged, which stores the value in n once loading has
        ' finished.
        txt_n.Text = sender.Tag
    End Sub
End Class
