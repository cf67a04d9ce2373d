' Keeps a property panel in sync with a factor_expand step. The first Loaded pass copies the
' column name, the added levels and the chosen variable from CurrentObject into the controls,
' taking the variable choices from an earlier step's final columns. The change handlers then push
' every edit back to the object. Pressing Enter reruns the plot through the main window's plot
' definition.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_factor_expand

    Public CurrentObject As DataProcClass.factor_expand

    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If (e.Key = Key.Enter) Then
            Dim mw = My.Application.MainWindow
            CType(mw, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_factor_expand_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then

            txt_col_name.Text = CurrentObject.colNAme
            txt_add.Text = CurrentObject.add

            Dim columns As New List(Of String)
            Dim current_index = 0
            current_index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            ' Only a step with something before it gets a list. At index 0, or at -1 when the step
            ' is absent from parent.Objects, the combo box stays empty.
            If current_index > 0 Then
                Dim old_index As Integer
                For i = current_index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        old_index = i
                        Exit For
                    End If
                Next
                For i = 0 To CurrentObject.parent.Objects(old_index).Info.Final_Columns.count - 1
                    columns.Add(CurrentObject.parent.Objects(old_index).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = columns


                ' A saved column that the upstream step no longer outputs is reset to an empty
                ' string rather than left selected.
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

    Private Sub txt_add_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.add = txt_add.Text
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

    ''' <summary>
    ''' Fills in an example of the expected format. Because firstLoad is False by then, the
    ''' TextChanged handler stores it in add.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_add.Text = """Cat_C"", ""Cat_D"""
    End Sub
End Class
