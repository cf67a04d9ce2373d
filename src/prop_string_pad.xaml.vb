' Property panel for a string_pad step. On first load it copies the column name, width, pad text
' and side into the controls. It also fills the column picker from the nearest earlier enabled
' step that produces columns. After that, each change handler writes its control's value back to
' CurrentObject. The firstLoad flag keeps the initial filling from being written back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_string_pad

    Public CurrentObject As DataProcClass.string_pad

    ''' <summary>
    ''' Stays True until the first Loaded pass completes. Handlers ignore changes until then, and
    ''' later Loaded events skip the refill.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter reruns the plot via the main window's run button handler.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_string_pad_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_width.Text = CurrentObject.width
            txt_pad.Text = CurrentObject.pad

            ' Side is stored with its quotes included. Quoted left, right and both map to indexes
            ' 0, 1 and 2; any other value leaves cb_side unselected.
            If CurrentObject.side = """left""" Then
                cb_side.SelectedIndex = 0
            ElseIf CurrentObject.side = """right""" Then
                cb_side.SelectedIndex = 1
            ElseIf CurrentObject.side = """both""" Then
                cb_side.SelectedIndex = 2
            End If


            Dim newList As New List(Of String)
            Dim index1 As Integer = 0
            index1 = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim l_index As Integer
            ' With no earlier step the picker stays empty. The backward search takes the closest
            ' enabled step with final columns and falls back to index 0 if none qualifies.
            If index1 > 0 Then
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
                ' A saved column missing from the upstream list is cleared rather than kept.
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

    Private Sub txt_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            ' Copies the width exactly as typed.
            CurrentObject.width = txt_width.Text
        End If
    End Sub

    Private Sub cb_side_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            ' Reverse of the Loaded mapping: index 0, 1 or 2 stores quoted left, right or both.
            If cb_side.SelectedIndex = 0 Then
                CurrentObject.side = """left"""
            ElseIf cb_side.SelectedIndex = 1 Then
                CurrentObject.side = """right"""
            ElseIf cb_side.SelectedIndex = 2 Then
                CurrentObject.side = """both"""
            End If
        End If
    End Sub

    Private Sub txt_pad_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.pad = txt_pad.Text
        End If
    End Sub

    ''' <summary>
    ''' Shortcut that sets the pad to a quoted space. The assignment raises txt_pad_TextChanged,
    ''' which stores it.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_pad.Text = """ """
    End Sub

    ''' <summary>
    ''' Shortcut that sets the pad to a quoted dot, stored the same way.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_pad.Text = """."""
    End Sub
End Class
