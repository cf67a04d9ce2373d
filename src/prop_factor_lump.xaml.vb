' Property panel for a factor-lumping step. On first load it copies the step's n, prop,
' other_level, ties_method and column name into text boxes. It also offers the output columns of
' the nearest earlier enabled step that has columns. After firstLoad is cleared, each text or
' selection change is written straight back to CurrentObject. The context-menu items fill text
' boxes with quoted values, which then flow back through the same handlers. Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_factor_lump
    Public CurrentObject As DataProcClass.factor_lump
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_factor_lump_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Values are assigned while firstLoad is still True, so the TextChanged and
        ' SelectionChanged handlers skip them.
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_n.Text = CurrentObject.n
            txt_prop.Text = CurrentObject.prop
            txt_other_level.Text = CurrentObject.other_level
            txt_ties_method.Text = CurrentObject.ties_method
            Dim strList As New List(Of String)
            Dim j As Integer = 0
            j = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' j is 0 for the first step and -1 if the step is not in its parent's list. In both
            ' cases no columns are listed.
            If j > 0 Then
                Dim refIndex As Integer
                ' If no earlier step is enabled with columns, refIndex keeps its default 0 and
                ' step 0's columns are used.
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
                        ' Setting SelectedItem here raises SelectionChanged, but firstLoad is
                        ' still True, so col is not rewritten.
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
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
        ' The Tag is wrapped in double quotes, so a Tag of min becomes "min" with the quotes kept
        ' in the text. The assignment then reaches ties_method through
        ' txt_ties_method_TextChanged.
        txt_ties_method.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub

    Private Sub txt_prop_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.prop = txt_prop.Text
        End If
    End Sub

    Private Sub txt_other_level_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.other_level = txt_other_level.Text
        End If
    End Sub

    Private Sub txt_ties_method_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.ties_method = txt_ties_method.Text
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The quotes are part of the stored text, and txt_other_level_TextChanged_1 copies it to
        ' other_level.
        txt_other_level.Text = """other"""
    End Sub

End Class
