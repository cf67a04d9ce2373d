' Property panel for a numeric_recsale object, editing its column name, min, max and source
' column. Loaded fills the controls once and lists the output columns of the nearest earlier
' enabled step that has any. After that, each change handler writes its control back to
' CurrentObject, gated by firstLoad so the events raised while filling do not write back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_numeric_recsale
    Public CurrentObject As DataProcClass.numeric_recsale
    Dim firstLoad As Boolean = True
    'CONTROLL SUL TESTO SCRITTO
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim c_MainWindow As MainWindow = My.Application.MainWindow
            c_MainWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_numeric_recsale_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_min.Text = CurrentObject.min
            txt_max.Text = CurrentObject.max

            Dim c As New List(Of String)
            Dim index = 0, index_Parent = 0
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            ' When this object is first in the list (index 0) or not in it (-1), no columns are
            ' listed and col is left unchanged.
            If index > 0 Then
                For ii = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(ii).IsEnabled And CurrentObject.parent.Objects(ii).Info.Final_Columns.Count > 0 Then
                        index_Parent = ii
                        Exit For
                    End If
                Next

                For ii = 0 To CurrentObject.parent.Objects.Item(index_Parent).Info.Final_Columns.count - 1
                    c.Add(CurrentObject.parent.Objects.Item(index_Parent).Info.Final_Columns(ii))
                Next ii
                cb_variable.ItemsSource = c
                ' An empty col means no column was chosen, so the dropdown stays unselected.
                If CurrentObject.col <> "" Then
                    If c.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If
            ' Set only after every control is filled, so the change handlers below write back from
            ' here on.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.min = txt_min.Text
        End If
    End Sub

    Private Sub txt_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.max = txt_max.Text
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub
End Class
