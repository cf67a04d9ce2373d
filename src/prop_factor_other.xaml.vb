' Code-behind for a property panel that edits a factor_other object. On first load it copies the
' object's fields into text boxes and fills the variable combo box with the Final_Columns of the
' nearest enabled earlier object in the parent's list. After that, each change handler writes
' edits back to the object. txt_Data_KeyUp reruns the plot through the main window when Enter is
' pressed.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_factor_other

    Public CurrentObject As DataProcClass.factor_other
    ''' <summary>
    ''' Stays True until the first Loaded finishes, so TextChanged and SelectionChanged events
    ''' raised while Loaded fills the controls don't write those same values back; any later Loaded
    ''' skips the fill.
    ''' </summary>
    Private firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mw As MainWindow = My.Application.MainWindow
            mw.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_factor_other_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_keep.Text = CurrentObject.keep
            txt_drop.Text = CurrentObject.drop
            txt_other_level.Text = CurrentObject.other_level

            Dim colList As New List(Of String)
            Dim thisIndex As Integer = 0
            Dim FinalOjectIndex As Integer = 0

            thisIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            ' At index 0, or -1 when the object isn't in the list, the combo box stays empty and
            ' col is left as it is.
            If thisIndex > 0 Then

                ' Walks backward from the preceding object. For example, at index 3 with object 2
                ' disabled and object 1 enabled with columns, FinalOjectIndex becomes 1. If none
                ' qualifies it stays 0, so object 0's columns are used.
                For i = thisIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        FinalOjectIndex = i
                        Exit For
                    End If
                Next

                For i = 0 To CurrentObject.parent.Objects(FinalOjectIndex).Info.Final_Columns.count - 1
                    colList.Add(CurrentObject.parent.Objects(FinalOjectIndex).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = colList

                'Check if col is still there 
                If Not CurrentObject.col = "" Then
                    If colList.Contains(CurrentObject.col) Then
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
        ' The inserted template then reaches the object through txt_keep_TextChanged, as do the
        ' other menu items' values.
        txt_keep.Text = "c(""Cat_A"", ""Cat_B"")"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_drop.Text = "c(""Cat_A"", ""Cat_B"")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_other_level.Text = """other"""
    End Sub

    Private Sub txt_keep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.keep = txt_keep.Text
        End If
    End Sub

    Private Sub txt_drop_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.drop = txt_drop.Text
        End If
    End Sub

    Private Sub txt_other_level_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.other_level = txt_other_level.Text
        End If
    End Sub
End Class
