' Property panel for one processing step: it shows the step's settings and writes edits back to
' it. On first load it fills the controls from CurrentObject and lists the columns produced by the
' nearest earlier enabled step, then clears firstLoad. After that, each change handler copies its
' control's value into CurrentObject. Pressing Enter reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_factor_inorder
    ''' <summary>
    ''' Declared without a type, so its members are resolved at run time. It must be set before
    ''' Loaded fires.
    ''' </summary>
    Public CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_factor_inorder_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' While the flag is True, the change events raised by filling the controls are ignored, so
        ' loading writes nothing back. The flag also stops a later Loaded from refilling the
        ' controls.
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_ordered.Text = CurrentObject.ordered
            Dim strList As New List(Of String)
            Dim j As Integer = 0
            j = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If j > 0 Then
                Dim refIndex As Integer
                ' Walk back to the nearest enabled step that has output columns. If none
                ' qualifies, refIndex stays 0.
                For i As Integer = (j - 1) To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        refIndex = i
                        Exit For
                    End If
                Next
                Dim iMax As Integer = CurrentObject.parent.Objects(refIndex).Info.Final_Columns.count - 1
                For i As Integer = 0 To iMax
                    strList.Add(CurrentObject.parent.Objects(refIndex).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = strList

                If CurrentObject.col <> "" Then
                    If strList.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        ' A stored column that the earlier step no longer offers is cleared.
                        CurrentObject.col = ""
                    End If
                End If
            End If
            firstLoad = False
        End If

    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting the text raises txt_ordered_TextChanged, which stores the Tag on CurrentObject.
        txt_ordered.Text = sender.Tag
    End Sub

    Private Sub txt_ordered_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.ordered = txt_ordered.Text
        End If
    End Sub
End Class
