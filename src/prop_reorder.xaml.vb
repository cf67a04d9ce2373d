' Edits the settings of one pipeline object held in CurrentObject, a late-bound Object that must
' be assigned before the control loads. On the first Loaded event, the column name, function text
' and descending flag are copied into the controls. The variable, x and y combo boxes are then
' filled with the output columns of the nearest earlier enabled sibling in the parent's Objects
' list. Stored column choices that are not among those columns are cleared to an empty string.
' Once loading ends, firstLoad turns False and every change handler writes its control's value
' straight back to CurrentObject.
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_reorder
    ''' <summary>
    ''' Untyped, so every member access on it is resolved at run time; it needs colNAme, fun, desc,
    ''' col, x, y, Text and parent.
    ''' </summary>
    Public CurrentObject


    ''' <summary>
    ''' Keeps the change handlers from writing back while Loaded fills the controls, and stops a
    ''' second Loaded from refilling them.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Pressing Enter reruns the plot through the main window's plot definition, passing Nothing
    ''' for sender and event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_reorder_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            Me.txt_col_name.Text = CurrentObject.colNAme
            Me.txt_fun.Text = CurrentObject.fun


            If CurrentObject.desc Then
                chb_desc.IsChecked = True
            Else
                chb_desc.IsChecked = False
            End If


            Dim items As New List(Of String)
            Dim curIndex As Integer = 0
            curIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)


            Dim prevIndex As Integer
            ' When the object is first in the list, the combo boxes stay empty and the y controls
            ' stay visible.
            If curIndex > 0 Then
                ' Walks backward to the nearest sibling that is enabled and has columns; for
                ' curIndex 3, with object 2 disabled and object 1 qualifying, prevIndex becomes 1.
                ' If none qualifies, prevIndex keeps its default of 0.
                For i = curIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        prevIndex = i
                        Exit For
                    End If
                Next
                Dim del As Integer = CurrentObject.parent.Objects(prevIndex).Info.Final_Columns.count - 1
                For c = 0 To del
                    items.Add(CurrentObject.parent.Objects(prevIndex).Info.Final_Columns(c))
                Next

                ' All three combo boxes share this one list instance.
                Me.cb_variable.ItemsSource = items
                Me.cb_x.ItemsSource = items
                Me.cb_y.ItemsSource = items

                If CurrentObject.col <> "" Then
                    If items.Contains(CurrentObject.col) Then
                        Me.cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If

                If CurrentObject.x <> "" Then
                    If items.Contains(CurrentObject.x) Then
                        Me.cb_x.SelectedItem = CurrentObject.x
                    Else
                        CurrentObject.x = ""
                    End If
                End If


                ' Only factor_reorder2 uses a y column; other kinds hide its label, combo box and
                ' image.
                If CurrentObject.Text = "factor_reorder2" Then

                    If CurrentObject.y <> "" Then
                        If items.Contains(CurrentObject.y) Then
                            Me.cb_y.SelectedItem = CurrentObject.y
                        Else
                            CurrentObject.y = ""
                        End If
                    End If
                Else
                    lbl_y.Visibility = Windows.Visibility.Collapsed
                    cb_y.Visibility = Windows.Visibility.Collapsed
                    img_y.Visibility = Windows.Visibility.Collapsed


                End If

            End If
            ' Set only after every control is filled, so change events raised during filling are
            ' ignored.
            firstLoad = False
        End If
    End Sub

    Private Sub cb_variable_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            ' SelectedItem is Nothing when the selection is cleared, and that value is stored as
            ' it is.
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    Private Sub cb_x_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = cb_x.SelectedItem
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = cb_y.SelectedItem
        End If
    End Sub

    Private Sub chb_desc_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.desc = True
        End If
    End Sub

    Private Sub chb_desc_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.desc = False
        End If
    End Sub

    Private Sub txt_fun_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.fun = txt_fun.Text
        End If
    End Sub

End Class
