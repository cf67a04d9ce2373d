Imports System.Windows
Imports System.Windows.Controls

Public Class prop_string_c
    Public CurrentObject As DataProcClass.string_c

    Private firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Pressing Enter runs the plot through the main window's plot definition, passing
            ' Nothing for both the sender and the event arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_string_c_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme

            txt_sep.Text = CurrentObject.sep

            txt_vars.Text = CurrentObject.c

            Dim myvar As New List(Of String)
            Dim myIndex As Integer = 0

            ' The object's position in its parent's Objects list; the objects before it are the
            ' ones searched for column names.
            myIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim i As Integer
            ' When the object is first in the list (0) or is not in it (-1), no columns are
            ' offered and cb_vars keeps no ItemsSource.
            If myIndex > 0 Then
                Dim myStartIndex As Integer
                ' Walks backwards to the nearest earlier object that is enabled and has final
                ' columns. Example: myIndex 3, object 2 disabled, object 1 enabled with columns
                ' gives myStartIndex 1. If none matches, myStartIndex keeps its default 0.
                For i = myIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        myStartIndex = i
                        Exit For
                    End If
                Next


                For i = 0 To CurrentObject.parent.Objects(myStartIndex).Info.Final_Columns.count - 1
                    myvar.Add(CurrentObject.parent.Objects(myStartIndex).Info.Final_Columns(i))
                Next

                cb_vars.ItemsSource = myvar
            End If


            firstLoad = False
        End If
    End Sub

    Private Sub cb_vars_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_vars.SelectedIndex > -1 Then
                ' Holding Right Shift appends the picked column to the existing text, e.g. "Col_A,
                ' " plus Col_B gives "Col_A, Col_B"; otherwise the text is replaced.
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_vars.Text = txt_vars.Text & cb_vars.SelectedItem
                Else
                    txt_vars.Text = cb_vars.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked again; the
                ' SelectionChanged this raises is ignored by the -1 check.
                cb_vars.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_vars.Text = "Col_A, Col_B"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The separator text keeps its quote characters, so the box shows "," rather than a bare
        ' comma.
        txt_sep.Text = ""","""
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_sep.Text = """ """
    End Sub

    Private Sub txt_vars_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Edits reach CurrentObject only after Loaded has filled the boxes, so the initial
            ' fill does not write back.
            CurrentObject.c = txt_vars.Text
        End If
    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.sep = txt_sep.Text
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

End Class
