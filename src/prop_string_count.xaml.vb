Imports System.Windows
Imports System.Windows.Controls

Public Class prop_string_count
    ''' <summary>
    ''' Declared without a type, so colNAme, pattern, col and parent are resolved late-bound at run
    ''' time.
    ''' </summary>
    Public CurrentObject
    Private firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_string_count_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme

            txt_pattern.Text = CurrentObject.pattern

            Dim myvar As New List(Of String)
            Dim myIndex As Integer = 0

            ' Same upstream search as for the other property panels: the nearest earlier enabled
            ' object that has final columns supplies the list.
            myIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim i As Integer
            If myIndex > 0 Then
                Dim myStartIndex As Integer
                For i = myIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        myStartIndex = i
                        Exit For
                    End If
                Next


                For i = 0 To CurrentObject.parent.Objects(myStartIndex).Info.Final_Columns.count - 1
                    myvar.Add(CurrentObject.parent.Objects(myStartIndex).Info.Final_Columns(i))
                Next

                cb_variable.ItemsSource = myvar

                ' A saved column is restored only if the upstream step still offers it; otherwise
                ' it is blanked. Setting SelectedItem here does not write back, because firstLoad
                ' is still True.
                If CurrentObject.col <> "" Then
                    If myvar.Contains(CurrentObject.col) Then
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
        If firstLoad = False Then
            ' When nothing is selected, SelectedItem is Nothing and that is what gets stored in
            ' col.
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    Private Sub txt_pattern_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.pattern = txt_pattern.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim myWin As New win_Regex
        Dim sPattern As String = txt_pattern.Text
        ' Surrounding quotes are removed before editing, e.g. "ab" becomes ab. The Length check
        ' keeps a lone quote character from counting as both the opening and the closing quote.
        If sPattern.StartsWith("""") And sPattern.EndsWith("""") And sPattern.Length > 1 Then
            sPattern = sPattern.Substring(1, sPattern.Length - 2)
        End If


        myWin.myEditor.Text = sPattern

        myWin.ShowDialog()

        ' The box is changed only when the dialog reports isApply. Line breaks become spaces so
        ' the pattern fits on one line, and it is wrapped in quotes again after RecodeRegEx.
        If myWin.isApply Then
            txt_pattern.Text = """" & RecodeRegEx(myWin.myEditor.Text.ToString.Replace(vbCrLf, " ")) & """"
        End If

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Sets a sample pattern, with its quotes, as a starting point.
        txt_pattern.Text = """a"""
    End Sub
End Class
