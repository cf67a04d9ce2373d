' Edits the settings of a factor_drop step in a property panel. On first load it copies the step's
' values into the controls and fills the variable list from the nearest earlier enabled step that
' has output columns. After that, each control change is written straight back to CurrentObject.
' The Enter-key handler reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_factor_drop

    Public CurrentObject As DataProcClass.factor_drop

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. The change handlers therefore ignore events
    ''' raised while the controls are being filled, and a later Loaded does not refill them.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If (e.Key = Key.Enter) Then
            Dim mw = My.Application.MainWindow
            CType(mw, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_factor_drop_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then

            txt_col_name.Text = CurrentObject.colNAme
            txt_only.Text = CurrentObject.only

            Dim columns As New List(Of String)
            Dim current_index = 0
            current_index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            If current_index > 0 Then
                Dim old_index As Integer
                ' Walks back to the nearest enabled step that has columns. For example, at index 3
                ' with step 2 disabled and step 1 holding columns, old_index becomes 1. If no step
                ' matches, old_index keeps its default of 0.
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

    Private Sub txt_only_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.only = txt_only.Text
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
        txt_only.Text = "(""Cat_A"", ""Cat_B"")"
    End Sub
End Class
