' Edits a step that replaces missing values, either with one value in one chosen column or with a
' list expression. The Loaded handler fills the controls once, including a column list taken from
' the nearest earlier enabled step that has output columns. The change handlers copy edits back to
' CurrentObject only after that first load.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_data_replace_na
    Public CurrentObject As DataProcClass.data_replace_na
    Private firstLoad As Boolean = True

    Private Sub prop_data_replace_na_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' firstLoad is still True while these lines run, so the TextChanged handlers do not
            ' write these values back.
            txt_replace.Text = CurrentObject.replace
            txt_replaceList.Text = CurrentObject.replaceList

            Dim Cols As New List(Of String)

            Dim p As Integer = 0
            p = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If p > 0 Then
                Dim predchadzajuca As Integer
                For i = p - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        predchadzajuca = i
                        Exit For
                    End If
                Next
                For j = 0 To CurrentObject.parent.Objects(predchadzajuca).Info.Final_Columns.count - 1
                    Cols.Add(CurrentObject.parent.Objects(predchadzajuca).Info.Final_Columns(j))
                Next

                cb_replace.ItemsSource = Cols
                ' A saved column is reselected only if the earlier step still outputs it.
                ' Otherwise it is cleared so it does not point at a column that is gone.
                If CurrentObject.col <> "" Then
                    If Cols.Contains(CurrentObject.col) Then
                        cb_replace.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Pressing Enter runs the plot through the main window's plot definition.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_replace_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.replace = txt_replace.Text
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Inserts an example list expression that gives a replacement value for each column.
        txt_replaceList.Text = "list(" & vbCrLf & vbTab & "Col_A=-99.999, " & vbCrLf & vbTab & "Col_B=""unknown""" & vbCrLf & "    )"
    End Sub

    Private Sub cb_replace_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            ' SelectedItem is an Object and is assigned late-bound to col.
            CurrentObject.col = cb_replace.SelectedItem
        End If
    End Sub

    Private Sub txt_replaceList_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.replaceList = txt_replaceList.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Fills a sample numeric replacement value, which the TextChanged handler then saves.
        txt_replace.Text = "-99.999"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' The doubled quotes produce a quoted text value, written as "unknown".
        txt_replace.Text = """unknown"""
    End Sub

End Class
