' A text box that writes its text, on each change, into one member of the late-bound object in
' Obj, chosen by mode. Menu items set NA, wrap the text in factor(), or insert a clicked header as
' a quoted string. Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class c_txt_LineType
    Public Obj As Object
    Public mode As String
    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNothing(Obj) = False Then
            ' The mode na.value writes the member na_value. Any mode not listed, Nothing included,
            ' falls to linetype.
            If mode = "na.value" Then
                Obj.na_value = txt_T.Text
            ElseIf mode = "m_theme_core_bg_params_lty" Then
                Obj.m_theme_core_bg_params_lty = txt_T.Text
            ElseIf mode = "m_theme_colhead_bg_params_lty" Then
                Obj.m_theme_colhead_bg_params_lty = txt_T.Text
            ElseIf mode = "m_theme_rowhead_bg_params_lty" Then
                Obj.m_theme_rowhead_bg_params_lty = txt_T.Text
            ElseIf mode = "values" Then
                Obj.values = txt_T.Text
            ElseIf mode = "gl" Then
                Obj.gl = txt_T.Text
            Else
                Obj.linetype = txt_T.Text
            End If
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The current text is wrapped, so x becomes factor(x), and a second click nests it as
        ' factor(factor(x)).
        txt_T.Text = "factor(" + txt_T.Text + ")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim mn As MenuItem = DirectCast(sender, MenuItem)
        ' ChrW(34) is the double-quote character, so a header of dashed yields the text "dashed"
        ' with its quotes.
        txt_T.Text = ChrW(34) & mn.Header & ChrW(34)
    End Sub

    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
