' Edits a colour-like value of the late-bound object in Obj, with Mode choosing which member
' receives the text. Menu presets and the two colour dialogs only set the text box. The
' TextChanged handler then copies that text to the chosen member, and Enter runs the plot through
' the main window.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input

Public Class c_txt_Fill
    Public Obj
    ''' <summary>
    ''' Unknown modes fall back to writing fill, the same as "fill" itself.
    ''' </summary>
    Public Property Mode As String = "fill"

    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(Obj) Then
            If Mode = "fill" Then
                Obj.fill = txt_T.Text
            ElseIf Mode = "outlier.fill" Then
                Obj.outlier_fill = txt_T.Text
            ElseIf Mode = "values" Then
                Obj.values = txt_T.Text
            Else
                Obj.fill = txt_T.Text
            End If
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Wraps the current text, so "grp" becomes "factor(grp)", and a second click wraps it
        ' again.
        txt_T.Text = "factor(" + txt_T.Text + ")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim win As New win_ColorSelection
        win.ShowDialog()
        ' An empty ReturnCode leaves the text unchanged.
        If Not win.ReturnCode = "" Then
            txt_T.Text = win.ReturnCode
        End If
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        Dim win As New win_DefineColor
        win.ShowDialog()
        If Not win.ReturnCode = "" Then
            txt_T.Text = win.ReturnCode
        End If
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        ' Shared by several menu items, each of which supplies its value through Tag; Tag "Red"
        ' yields c("red").
        Dim item As MenuItem = sender
        txt_T.Text = "c(" & Chr(34) & item.Tag.ToString.ToLower & Chr(34) & ")"
    End Sub

    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
