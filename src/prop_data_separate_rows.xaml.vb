Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Settings panel bound to one separate_rows step; edits are written straight into
''' CurrentObject, and the firstLoad flag keeps the initial fill from being written back.
''' </summary>
Public Class prop_data_separate_rows
    Public CurrentObject As DataProcClass.data_separate_rows
    Dim firstLoad As Boolean = True
    Dim Cols As New List(Of DataProcClass.CheckedColumn)
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_data_separate_rows_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Me.firstLoad Then
            Me.txt_sep.Text = Me.CurrentObject.sep
            If Me.CurrentObject.convert = True Then
                Me.chb_convert.IsChecked = True
            Else
                Me.chb_convert.IsChecked = False
            End If

            Dim currentIndex As Integer = 0
            currentIndex = Me.CurrentObject.parent.Objects.IndexOf(Me.CurrentObject)
            Dim sourceIndex As Integer
            ' For the first step there is no earlier step, so the list stays empty.
            If currentIndex > 0 Then
                ' The nearest enabled earlier step with output columns gives the choices.
                For I As Integer = currentIndex - 1 To 0 Step -1
                    If Me.CurrentObject.parent.Objects(I).IsEnabled And Me.CurrentObject.parent.Objects(I).Info.Final_Columns.Count > 0 Then
                        sourceIndex = I
                        Exit For
                    End If
                Next

                For I As Integer = 0 To Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns.count - 1
                    Me.Cols.Add(New DataProcClass.CheckedColumn(Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns(I), Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_ColumnsDef(I)))
                    For J As Integer = 0 To Me.CurrentObject.cols.Count - 1
                        If Me.CurrentObject.cols(J) = Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns(I) Then
                            Me.Cols(Me.Cols.Count - 1).Checked = True
                        End If
                    Next
                Next
                Me.cb_cols.ItemsSource = Me.Cols
            End If

            Me.firstLoad = False
        End If
    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' Checking one box applies to every selected row.
        For Each item As DataProcClass.CheckedColumn In Me.cb_cols.SelectedItems
            item.Checked = True
        Next
        ' Rebinding makes the checkboxes show the changed values.
        Me.cb_cols.ItemsSource = Nothing
        Me.cb_cols.ItemsSource = Me.Cols
        Me.ReadCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each item As DataProcClass.CheckedColumn In Me.cb_cols.SelectedItems
            item.Checked = False
        Next
        Me.cb_cols.ItemsSource = Nothing
        Me.cb_cols.ItemsSource = Me.Cols
        Me.ReadCols()
    End Sub

    ''' <summary>
    ''' Rebuilds cols from scratch, so its order follows the list, not the click order.
    ''' </summary>
    Private Sub ReadCols()
        Dim newCols As New List(Of String)
        For I1 As Integer = 0 To Me.Cols.Count - 1
            If Me.Cols(I1).Checked = True Then
                newCols.Add(Me.Cols(I1).Name)
            End If
        Next
        ' Assigned through the property, so the dataset is marked as changed.
        Me.CurrentObject.cols = newCols
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts every row, not just the selected ones.
        For Each item As DataProcClass.CheckedColumn In Me.cb_cols.Items
            If item.Checked Then
                item.Checked = False
            Else
                item.Checked = True
            End If
        Next
        Me.cb_cols.ItemsSource = Nothing
        Me.cb_cols.ItemsSource = Me.Cols
        Me.ReadCols()
    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.sep = Me.txt_sep.Text
        End If
    End Sub

    Private Sub chb_convert_Checked(sender As Object, e As RoutedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.convert = True
        End If
    End Sub

    Private Sub chb_convert_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.convert = False
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The separator is stored with its quotes, as R text.
        If sender.Tag = "comma" Then
            Me.txt_sep.Text = ""","""
        ElseIf sender.Tag = "space" Then
            Me.txt_sep.Text = """ """
        Else
            Me.txt_sep.Text = """[^[:alnum:]]+"""
        End If
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim mysubform As New win_Regex
        Dim Temp As String = Me.txt_sep.Text
        ' Quotes come off for editing; line breaks become spaces and the quotes go back on.
        If Temp.Length > 1 And Temp.StartsWith("""") And Temp.EndsWith("""") Then
            Temp = Temp.Substring(1, Temp.Length - 2)
        End If
        mysubform.myEditor.Text = Temp
        mysubform.ShowDialog()
        If mysubform.isApply Then Me.txt_sep.Text = """" & Functions.RecodeRegEx(mysubform.myEditor.Text.Replace(vbNewLine, " ")) & """"
    End Sub
End Class
