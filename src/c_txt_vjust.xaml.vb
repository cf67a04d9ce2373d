' Edits a vertical justification value and writes it to one of four members of a bound object,
' picked by the public mode field. Menu items offer NULL, numeric and quoted keyword presets, and
' the change handler forwards them. Enter triggers a plot run via the main window.
Imports System.Windows

Public Class c_txt_vjust
    Public Obj 
    ''' <summary>
    ''' The three theme member names are matched literally; the empty default and any unmatched
    ''' value write to Obj.vjust.
    ''' </summary>
    Public mode As String = ""
    Private Sub txt_T_TextChanged_1( ByVal sender as object,  ByVal e as Windows.Controls.TextChangedEventArgs)
        if not isNothing(Obj) then
            if mode = "m_theme_core_fg_params_vjust" then
                Obj.m_theme_core_fg_params_vjust = txt_T.Text
            elseif mode = "m_theme_colhead_fg_params_vjust" then
                Obj.m_theme_colhead_fg_params_vjust = txt_T.Text
            elseif mode = "m_theme_rowhead_fg_params_vjust" then
                Obj.m_theme_rowhead_fg_params_vjust = txt_T.Text

            else
                Obj.vjust = txt_T.Text
            End if
        End if
    End Sub

    Private Sub txt_T_KeyUp_1( ByVal sender as object,  ByVal e as Windows.Input.KeyEventArgs)
        if e.Key = Windows.Input.Key.Enter then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(nothing,nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The integer is converted implicitly, so the box shows "0"; the same happens with 1
        ' below.
        txt_T.Text = 0
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "0.5"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = 1
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        ' Triple quotes put the quotes themselves into the value, so the box reads "inward" with
        ' quotation marks.
        txt_T.Text = """inward"""
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_T.Text = """outward"""
    End Sub
End Class
