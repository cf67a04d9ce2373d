' Property panel for a numeric_math object held in CurrentObject, editing its column name, a
' function from a fixed list, a base used only for log, and a source column. The Loaded handler
' copies the object's values into the controls once. It also lists the columns of the nearest
' earlier enabled step. Each change handler then writes its control back to the object, gated by
' firstLoad so that filling the controls writes nothing back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_numeric_math
    Public CurrentObject As DataProcClass.numeric_math
    ''' <summary>
    ''' Stays True until the first Loaded pass ends; WPF raises Loaded again when the panel is
    ''' re-added to the tree, and this stops the controls being refilled.
    ''' </summary>
    Dim firstLoad As Boolean = True
    'CONTROLL SUL TESTO SCRITTO
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter reruns the plot through the main window's plot definition handler, so an edit
        ' applies without a click.
        If e.Key = Key.Enter Then
            Dim c_MainWindow As MainWindow = My.Application.MainWindow
            c_MainWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_numeric_math_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_col_name.Text = CurrentObject.colNAme
            txt_base.Text = CurrentObject.sec_par

            Dim c As New List(Of String) _
            From {"abs", "sign", "sqrt", "exp", "log", "expm1", "log1p",
               "cos", "sin", "tan", "cospi", "sinpi", "tanpi", "acos", "asin", "atan",
               "cosh", "sinh", "tanh", "acosh", "asinh", "atanh"}
            ' Sorted so the dropdown is alphabetical; if mode is not in this list, nothing is
            ' selected.
            c.Sort()
            cb_function.ItemsSource = c
            cb_function.SelectedItem = CurrentObject.mode

            ' The base controls show only for log, the same rule cb_function_SelectionChanged
            ' applies later.
            If cb_function.SelectedItem = "log" Then
                lbl_base.Visibility = Windows.Visibility.Visible
                txt_base.Visibility = Windows.Visibility.Visible
                img_base.Visibility = Windows.Visibility.Visible
            Else
                lbl_base.Visibility = Windows.Visibility.Collapsed
                txt_base.Visibility = Windows.Visibility.Collapsed
                img_base.Visibility = Windows.Visibility.Collapsed
            End If

            Dim myVar As New List(Of String)
            Dim index = 0, index_Parent = 0
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            If index > 0 Then
                ' Walks back from the step just before this one to the nearest enabled step that
                ' has output columns. For [A, B disabled, this], index is 2, B is skipped and A at
                ' ii = 0 is used. If none qualifies, index_Parent stays 0.
                For ii = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(ii).IsEnabled And CurrentObject.parent.Objects(ii).Info.Final_Columns.Count > 0 Then
                        index_Parent = ii
                        Exit For
                    End If
                Next

                For ii = 0 To CurrentObject.parent.Objects.Item(index_Parent).Info.Final_Columns.count - 1
                    myVar.Add(CurrentObject.parent.Objects.Item(index_Parent).Info.Final_Columns(ii))
                Next ii
                cb_variable.ItemsSource = myVar
                If CurrentObject.col <> "" Then
                    If myVar.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        ' A stored column that the source step no longer outputs is cleared, not
                        ' kept.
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

    Private Sub cb_function_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.mode = cb_function.SelectedItem
            If cb_function.SelectedItem = "log" Then
                lbl_base.Visibility = Windows.Visibility.Visible
                txt_base.Visibility = Windows.Visibility.Visible
                img_base.Visibility = Windows.Visibility.Visible
            Else
                lbl_base.Visibility = Windows.Visibility.Collapsed
                txt_base.Visibility = Windows.Visibility.Collapsed
                img_base.Visibility = Windows.Visibility.Collapsed
            End If
        End If
    End Sub

    Private Sub txt_base_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.sec_par = txt_base.Text
        End If
    End Sub

End Class
