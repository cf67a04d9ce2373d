' Property panel for a string_locate step. On first load it copies the step's column name, pattern
' and mode into the controls. It also fills the column picker from the nearest earlier enabled
' step that produces columns. After that, each control's change handler writes its value straight
' back to CurrentObject. The firstLoad flag stops those handlers from writing while the panel is
' being filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_string_locate


    Public CurrentObject As DataProcClass.string_locate

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. Change handlers check it so that filling
    ''' controls from CurrentObject does not echo values back, and later Loaded events do not refill
    ''' the panel.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter reruns the plot through the main window's run button handler, passing no
        ' sender or event args.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_string_locate_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_pattern.Text = CurrentObject.pattern

            ' Mode 1 maps to the first list entry and mode 2 to the second; any other value leaves
            ' cb_find unselected.
            If CurrentObject.mode = 1 Then
                cb_find.SelectedIndex = 0
            ElseIf CurrentObject.mode = 2 Then
                cb_find.SelectedIndex = 1
            End If

            Dim newList As New List(Of String)
            Dim index1 As Integer = 0
            index1 = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim l_index As Integer
            ' The first step in the list has no predecessor, so its column picker stays empty.
            If index1 > 0 Then
                ' Walks backward to the closest enabled step with at least one final column. If
                ' none qualifies, l_index keeps its default of 0 and the first step's columns are
                ' offered.
                For i = index1 - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        l_index = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To CurrentObject.parent.Objects(l_index).Info.Final_Columns.count - 1
                    newList.Add(CurrentObject.parent.Objects(l_index).Info.Final_Columns(i))
                Next

                cb_variable.ItemsSource = newList

                ' A saved column that is not among the upstream columns is cleared, so the step no
                ' longer refers to it.
                If CurrentObject.col <> "" Then
                    If newList.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If


            firstLoad = False
        End If
    End Sub

    Private Sub cb_find_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_find.SelectedIndex = 0 Then
                CurrentObject.mode = 1
            ElseIf cb_find.SelectedIndex = 1 Then
                CurrentObject.mode = 2
            End If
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

    Private Sub txt_pattern_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.pattern = txt_pattern.Text
        End If
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim mywin As New win_Regex
        Dim curval As String = txt_pattern.Text
        ' Strips one pair of surrounding quotes for editing, so "abc" becomes abc. The length
        ' check keeps a lone quote character, which both starts and ends with a quote, from
        ' reaching Substring with a length of -1.
        If curval.Length > 1 AndAlso curval.StartsWith("""") And curval.EndsWith("""") Then
            curval = curval.Substring(1, curval.Length - 2)
        End If
        mywin.myEditor.Text = curval
        mywin.ShowDialog()

        ' Only an applied dialog changes the pattern. Line breaks become spaces, the text passes
        ' through RecodeRegEx and is wrapped back in quotes, and setting the text fires
        ' txt_pattern_TextChanged, which stores it.
        If mywin.isApply Then
            txt_pattern.Text = """" & RecodeRegEx(mywin.myEditor.Text.ToString.Replace(vbCrLf, " ")) & """"

        End If

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Resets the pattern to the quoted literal a.
        txt_pattern.Text = """a"""
    End Sub
End Class
