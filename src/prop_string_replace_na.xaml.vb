''' <summary>
''' Edits one string_replace_na step. First load copies its column name and replacement into the
''' text boxes and lists the final columns of an earlier step, and later edits are written straight
''' back to CurrentObject.
''' </summary>
Public Class prop_string_replace_na

    Public CurrentObject As DataProcClass.string_replace_na
    ''' <summary>
    ''' Guards both the one-time fill in Loaded and the change handlers, which must not write back
    ''' while that fill sets control values.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter triggers the main window's plot run.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_string_replace_na_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If firstLoad Then

            txt_col_name.Text = CurrentObject.colNAme
            txt_replacement.Text = CurrentObject.replacement

            Dim varlst As New List(Of String)
            Dim index As Integer = 0
            'Get Index
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' Only a step with an earlier sibling gets variables; index 0 or -1 skips the list.
            If index > 0 Then
                Dim varlstind As Integer
                ' The nearest enabled earlier step with columns wins; with no match varlstind
                ' keeps its default 0.
                For i = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        varlstind = i
                        Exit For
                    End If
                Next
                For i = 0 To CurrentObject.parent.Objects(varlstind).Info.Final_Columns.count - 1
                    varlst.Add(CurrentObject.parent.Objects(varlstind).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = varlst


                'Check for Empty and Existing Values
                If CurrentObject.col <> "" Then
                    ' Selecting the saved column fires SelectionChanged, which is ignored because
                    ' firstLoad is still True.
                    If varlst.Contains(CurrentObject.col) Then
                        'Contains
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        'Not Exists
                        CurrentObject.col = ""

                    End If
                End If
            End If

            firstLoad = False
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
    Private Sub txt_replacement_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.replacement = txt_replacement.Text
        End If
    End Sub
End Class
