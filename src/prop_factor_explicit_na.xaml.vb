' Binds a property panel to a factor_explicit_na step. On first load it shows the column name and
' NA level, and fills the variable combo box from the final columns of the closest preceding
' enabled step that produced any. After that, each edit in the panel is copied into CurrentObject.
' Pressing Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_factor_explicit_na

    Public CurrentObject As DataProcClass.factor_explicit_na

    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If (e.Key = Key.Enter) Then
            Dim mw = My.Application.MainWindow
            CType(mw, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_factor_explicit_na_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Loaded can fire again when the panel re-enters the visual tree. The flag limits filling
        ' to once and keeps the assignments below from being echoed back through the change
        ' handlers.
        If firstLoad = True Then

            txt_col_name.Text = CurrentObject.colNAme
            txt_na_level.Text = CurrentObject.na_level


            Dim columns As New List(Of String)
            Dim current_index = 0
            current_index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            If current_index > 0 Then
                Dim old_index As Integer
                For i = current_index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        old_index = i
                        Exit For
                    End If
                Next
                ' The chosen step's columns are copied into a new list, so the combo box items and
                ' the Contains check below both use this snapshot.
                For i = 0 To CurrentObject.parent.Objects(old_index).Info.Final_Columns.count - 1
                    columns.Add(CurrentObject.parent.Objects(old_index).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = columns


                If CurrentObject.col <> "" Then
                    If columns.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If


            End If

            firstLoad = False
        End If


    End Sub

    Private Sub txt_na_level_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_level = txt_na_level.Text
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

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inserts a sample NA level, which txt_na_level_TextChanged then stores on the step.
        txt_na_level.Text = """(Missing)"""
    End Sub
End Class
