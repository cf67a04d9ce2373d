' A WPF property panel that edits a data_unite step. It shows the step's col, sep and remove
' settings and lets the user tick which columns of the nearest earlier usable step are gathered.
' The Loaded handler fills the controls once, and the firstLoad flag keeps the change handlers
' from writing back while those first values are set. Tick and menu handlers change the
' CheckedColumn list, rebind the combo box and then rebuild CurrentObject.cols from the ticked
' entries.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_data_unite
    Public CurrentObject As DataProcClass.data_unite
    Dim firstLoad As Boolean = True
    Dim Cols As New List(Of DataProcClass.CheckedColumn)
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter runs the plot through the main window's plot definition, as if its run
        ' button were clicked.
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_data_unite_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again when the panel is shown again, and the flag stops Cols from being
        ' filled a second time.
        If Me.firstLoad Then
            Me.txt_col.Text = Me.CurrentObject.col
            Me.txt_sep.Text = Me.CurrentObject.sep
            If Me.CurrentObject.remove = True Then
                Me.chb_remove.IsChecked = True
            Else
                Me.chb_remove.IsChecked = False
            End If

            Dim currentIndex As Integer = 0
            currentIndex = Me.CurrentObject.parent.Objects.IndexOf(Me.CurrentObject)
            Dim sourceIndex As Integer
            ' An index of 0 or -1 (first step or not in the list) leaves the combo box without
            ' items.
            If currentIndex > 0 Then

                'zistujem previous objects
                For I As Integer = currentIndex - 1 To 0 Step -1
                    ' Walks backward to the closest step that is enabled and has at least one
                    ' final column; if none matches, sourceIndex keeps its default of 0.
                    If Me.CurrentObject.parent.Objects(I).IsEnabled And Me.CurrentObject.parent.Objects(I).Info.Final_Columns.Count > 0 Then
                        sourceIndex = I
                        Exit For
                    End If
                Next

                'pridavam gather headingy
                For I As Integer = 0 To Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns.count - 1
                    Me.Cols.Add(New DataProcClass.CheckedColumn(Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns(I), Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_ColumnsDef(I)))
                    ' A column starts ticked when its name is in the saved cols, e.g. saved {"B"}
                    ' with source columns A, B, C ticks only B.
                    For J As Integer = 0 To Me.CurrentObject.cols.Count - 1
                        If Me.CurrentObject.cols(J) = Me.CurrentObject.parent.Objects(sourceIndex).Info.Final_Columns(I) Then
                            Me.Cols(Me.Cols.Count - 1).Checked = True
                        End If
                    Next
                Next
                Me.cb_gather.ItemsSource = Me.Cols
            End If

            Me.firstLoad = False
        End If
    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)

        ' Every item currently selected in the combo box gets the new tick state.
        For Each item As DataProcClass.CheckedColumn In Me.cb_gather.SelectedItems
            item.Checked = True
        Next
        ' Clearing and resetting ItemsSource makes the list redraw the changed Checked values.
        Me.cb_gather.ItemsSource = Nothing
        Me.cb_gather.ItemsSource = Me.Cols
        Me.NacitajGatherCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each item As DataProcClass.CheckedColumn In Me.cb_gather.SelectedItems
            item.Checked = False
        Next
        Me.cb_gather.ItemsSource = Nothing
        Me.cb_gather.ItemsSource = Me.Cols
        Me.NacitajGatherCols()
    End Sub

    Private Sub NacitajGatherCols()
        ' Rebuilt from scratch, so saved names follow the source column order and unticked names
        ' drop out.
        Me.CurrentObject.cols.Clear()
        For I1 As Integer = 0 To Me.Cols.Count - 1
            If Me.Cols(I1).Checked = True Then
                Me.CurrentObject.cols.Add(Me.Cols(I1).Name)
            End If
        Next
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts the tick on every column.
        For Each item As DataProcClass.CheckedColumn In Me.cb_gather.Items
            If item.Checked Then
                item.Checked = False
            Else
                item.Checked = True
            End If
        Next
        Me.cb_gather.ItemsSource = Nothing
        Me.cb_gather.ItemsSource = Me.Cols
        Me.NacitajGatherCols()
    End Sub

    Private Sub txt_col_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Ignores the text set during the first load.
        If Me.firstLoad = False Then
            Me.CurrentObject.col = Me.txt_col.Text
        End If
    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.sep = Me.txt_sep.Text
        End If
    End Sub

    Private Sub chb_remove_Checked(sender As Object, e As RoutedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.remove = True
        End If
    End Sub

    Private Sub chb_remove_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.firstLoad = False Then
            Me.CurrentObject.remove = False
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Tag " " gives a quoted space as separator, and anything else gives a quoted comma, with
        ' the quote characters in the text.
        If sender.tag = " " Then
            Me.txt_sep.Text = """ """
        Else
            Me.txt_sep.Text = ""","""
        End If
    End Sub
End Class
