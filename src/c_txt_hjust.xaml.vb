Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class c_txt_hjust
    ''' <summary>
    ''' Obj is late-bound, so the property names below are looked up at run time and must exist on
    ''' whatever object is assigned, or the assignment throws.
    ''' </summary>
    Public Obj As Object
    ''' <summary>
    ''' Any value other than the three listed, including the empty default, sends the text to hjust.
    ''' </summary>
    Public mode As String = ""
    Private Sub txt_T_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        ' Until Obj is set, edits change only the box.
        If IsNothing(Obj) = False Then
            If mode = "m_theme_core_fg_params_hjust" Then
                ' Each keystroke writes the raw text, unvalidated, to the selected property.
                Obj.m_theme_core_fg_params_hjust = txt_T.Text
            ElseIf mode = "m_theme_colhead_fg_params_hjust" Then
                Obj.m_theme_colhead_fg_params_hjust = txt_T.Text
            ElseIf mode = "m_theme_rowhead_fg_params_hjust" Then
                Obj.m_theme_rowhead_fg_params_hjust = txt_T.Text
            Else
                Obj.hjust = txt_T.Text
            End If
        End If
    End Sub

    Private Sub txt_T_KeyUp_1(sender As Object, e As KeyEventArgs)
        ' Enter reruns the plot by calling the main window's run-button handler directly, with no
        ' sender or event arguments.
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting the text fires TextChanged, so each menu choice reaches Obj at once.
        txt_T.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The integer converts implicitly to "0". The numeric entries stay unquoted.
        txt_T.Text = 0
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "0.5"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = 1
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        ' Quoted, so the text is "inward" with its double quotes. The keyword stays a string while
        ' the numeric choices remain numbers.
        txt_T.Text = ChrW(34) + "inward" + ChrW(34)
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        ' Quoted like "inward" above.
        txt_T.Text = ChrW(34) + "outward" + ChrW(34)
    End Sub
End Class
