' Property panel for a string truncation step that edits the step's width, ellipsis, side, output
' column name and source column. The first Loaded event fills the controls from CurrentObject. It
' also offers, as source columns, the output columns of the nearest earlier enabled step that has
' any. After that, each control writes its value straight back to the step. The firstLoad flag
' keeps that first fill from being written back, and Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

Public Class prop_string_trunc
    Public CurrentObject As DataProcClass.string_trunc
    ''' <summary>
    ''' Stays True until the first Loaded pass ends. While True, every change handler ignores its
    ''' event, and once False, later Loaded events skip the refill.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_string_trunc_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_width.Text = CurrentObject.width
            txt_ellipsis.Text = CurrentObject.ellipsis

            ' side holds its value wrapped in literal double quotes, so only those three quoted
            ' words select an item. Any other value leaves cb_side unselected.
            If CurrentObject.side = """left""" Then
                cb_side.SelectedIndex = 0
            ElseIf CurrentObject.side = """right""" Then
                cb_side.SelectedIndex = 1
            ElseIf CurrentObject.side = """center""" Then
                cb_side.SelectedIndex = 2
            End If


            Dim var_list As New List(Of String)
            Dim globa_index As Integer = 0
            ' 0 for the first step, or -1 if the step is absent from its parent, skips the column
            ' list, so cb_variable stays empty.
            globa_index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim lastEnabled As Integer
            If globa_index > 0 Then
                ' Walk back to the nearest earlier step that is enabled and has output columns. If
                ' none qualifies, lastEnabled keeps its default 0 and step 0's columns are
                ' listed.
                For i = globa_index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        lastEnabled = i
                        Exit For
                    End If
                Next
                ' Example: with this step at index 3, step 2 disabled and step 1 enabled with
                ' columns, lastEnabled becomes 1 and step 1's Final_Columns fill the list.
                For i As Integer = 0 To CurrentObject.parent.Objects(lastEnabled).Info.Final_Columns.count - 1
                    var_list.Add(CurrentObject.parent.Objects(lastEnabled).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = var_list

                ' A saved source column the upstream step no longer offers is cleared, so col
                ' never names a column missing from the list.
                If CurrentObject.col <> "" Then
                    If var_list.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If


            End If
            ' Cleared only after the fill: setting SelectedItem and the text boxes above raises
            ' change events while the flag is still True, so nothing is written back.
            firstLoad = False
        End If

    End Sub

    Private Sub txt_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.width = txt_width.Text
        End If
    End Sub

    Private Sub txt_ellipsis_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.ellipsis = txt_ellipsis.Text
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

    Private Sub cb_side_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' Mirrors the quoted values read in Loaded. With no selection (index -1), side keeps
            ' its previous value.
            If cb_side.SelectedIndex = 0 Then
                CurrentObject.side = """left"""
            ElseIf cb_side.SelectedIndex = 1 Then
                CurrentObject.side = """right"""
            ElseIf cb_side.SelectedIndex = 2 Then
                CurrentObject.side = """center"""
            End If
        End If

    End Sub
End Class
