' Builds an R call to scales::rescale from the window's text boxes and returns it as text. The
' apply button sets IsApply before closing and the other button only closes, so code using the
' window can tell the two exits apart.
Imports System.Windows

Public Class win_Rescale
    Public IsApply As Boolean = False

    Public Function GetCode() As String
        Try
            Dim Code As String = "scales::rescale("

            If txt_x.Text <> "" Then
                Code += txt_x.Text & ", "
            End If


            ' Each range is added only when both bounds are filled in; a single bound is dropped.
            ' The "to=" pair comes from txt_sFrom and txt_sTo, and the "from=" pair from txt_vMin
            ' and txt_vMax.
            If txt_sFrom.Text <> "" AndAlso txt_sTo.Text <> "" Then
                Code += "to=c(" & txt_sFrom.Text & ", " & txt_sTo.Text & "), "
            End If


            If txt_vMin.Text <> "" AndAlso txt_vMax.Text <> "" Then
                Code += "from=c(" & txt_vMin.Text & ", " & txt_vMax.Text & "), "
            End If


            ' This removes the separator after the last argument. With only x = "a" the result is
            ' "scales::rescale(a)", and with every box empty it is "scales::rescale()".
            If Code.EndsWith(", ") Then
                Code = Code.Substring(0, Code.Length - 2)
            End If

            Code += ")"

            Return Code
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        IsApply = True
        Me.Close()
    End Sub


End Class
