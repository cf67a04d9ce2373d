' Builds the text of an R arrow(...) call from this dialog's fields and records whether the dialog
' was closed through the apply button. GetCode reads the controls at the moment it is called.
' IsApply starts False and only Button_Click_1 sets it True before closing.
Imports System
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports System.IO.IsolatedStorage
Imports System.Windows.Controls

Public Class win_Arrow

    Public IsApply As Boolean = False
    ''' <summary>
    ''' Empty text boxes and unselected combo boxes add no argument. For example, angle "30", ends
    ''' index 2 and type index 1 give arrow(angle=30, ends="both", type="closed"). With nothing
    ''' filled in, it gives "arrow()". If an exception is swallowed, the function returns Nothing.
    ''' </summary>
    Public Function GetCode() As String
        Try
            Dim tmp As String = "arrow("

            If txt_Angle.Text <> "" Then : tmp += "angle=" + txt_Angle.Text + ", " : End If
            If txt_Length.Text <> "" Then
                ' An unselected unit box (index -1) keeps the "inches" default.
                Dim unit As String = "inches"
                If cb_Unit.SelectedIndex = 0 Then : unit = "inches"
                ElseIf cb_Unit.SelectedIndex = 1 Then : unit = "cm"
                ElseIf cb_Unit.SelectedIndex = 2 Then : unit = "mm"
                ElseIf cb_Unit.SelectedIndex = 3 Then : unit = "points"
                End If
                tmp += "length=unit(" + txt_Length.Text + ", """ + unit + """), "
            End If

            Select Case cb_Ends.SelectedIndex
                Case 0 : tmp += "ends=""last"", "
                Case 1 : tmp += "ends=""first"", "
                Case 2 : tmp += "ends=""both"", "
            End Select
            Select Case cb_Type.SelectedIndex
                Case 0 : tmp += "type=""open"", "
                Case 1 : tmp += "type=""closed"", "
            End Select

            ' Each argument ends in ", ", so only the last separator is trimmed before closing the
            ' call.
            If tmp.EndsWith(", ") Then : tmp = tmp.Substring(0, tmp.Length - 2) : End If
            tmp += ")"

            Return tmp
        Catch ex As Exception

        End Try
    End Function


    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        IsApply = True
        Me.Close()
    End Sub
End Class
