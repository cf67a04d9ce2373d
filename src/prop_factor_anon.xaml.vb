' Edits the column name, prefix and source column of a DataProcClass.factor_anon object in a
' property panel, following the same flow as the factor panel. While firstLoad is True the
' controls are filled once, and afterwards each control writes its value back immediately. The
' column choices are the final columns of the nearest earlier enabled step in the parent's Objects
' list. Enter in a bound text box runs the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_factor_anon
    Public CurrentObject As DataProcClass.factor_anon
    ''' <summary>
    ''' Guards the change handlers until the first load finishes.
    ''' </summary>
    Dim firstLoad As Boolean =
            True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_factor_anon_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            Me.txt_col_name.Text = CurrentObject.colNAme
            Me.txt_prefix.Text = CurrentObject.prefix


            Dim FinalColumns As New List(Of String)

            Dim myIndex As Integer = 0
            ' Only steps after the first in the list get column choices.
            myIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If myIndex > 0 Then
                Dim ii_lastRead As Integer
                ' Searching backwards picks the closest preceding enabled step with columns, so
                ' disabled steps in between are skipped.
                For i = myIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects.Item(i).IsEnabled _
                        And CurrentObject.parent.Objects.Item(i).Info.Final_Columns.Count > 0 Then
                        ii_lastRead = i
                        Exit For
                    End If
                Next
                For i = 0 To CurrentObject.parent.Objects.Item(ii_lastRead).Info.Final_Columns.count - 1
                    FinalColumns.Add(CurrentObject.parent.Objects.Item(ii_lastRead).Info.Final_Columns(i))
                Next
                Me.cb_variable.ItemsSource = FinalColumns

                ' An empty col means no column is chosen; a saved name missing from the list is
                ' reset to empty.
                If CurrentObject.col <> "" Then
                    If FinalColumns.Contains(CurrentObject.col) Then
                        Me.cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = Me.cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = Me.txt_col_name.Text
        End If
    End Sub

    Private Sub txt_prefix_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.prefix = Me.txt_prefix.Text
        End If

    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        ' Fills in an example prefix, quotes included; after loading, the TextChanged handler
        ' copies it to the object.
        Me.txt_prefix.Text = """Cat_"""

    End Sub

End Class
