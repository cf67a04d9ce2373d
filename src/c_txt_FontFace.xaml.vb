' Lets the user enter a font face for the late-bound object in Obj, with plain, bold, italic,
' bold.italic and NULL as menu presets. Each text change is pushed to every face member that
' reflection finds on the object. It is also pushed to one extra member picked by mode. Enter runs
' the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class c_txt_FontFace
    Public Obj
    ''' <summary>
    ''' Names one extra member to write; an empty or unknown value adds nothing beyond the reflected
    ''' members.
    ''' </summary>
    Public mode As String = ""

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Presets build text such as c("plain"), with Chr(34) supplying the double quotes.
        txt_T.Text = "c(" & Chr(34) & "plain" & Chr(34) & ")"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "c(" & Chr(34) & "bold" & Chr(34) & ")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "c(" & Chr(34) & "italic" & Chr(34) & ")"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "c(" & Chr(34) & "bold.italic" & Chr(34) & ")"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NULL"
    End Sub

    Private Sub txt_T_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(Obj) Then

            ' Properties and fields are probed separately, so an object with several of these
            ' members gets every one of them written.
            Dim objType As Type = Obj.GetType

            If Not IsNothing((objType.GetProperty("fontface"))) Then
                Obj.fontface = txt_T.Text
            End If

            If Not IsNothing((objType.GetProperty("face"))) Then
                Obj.face = txt_T.Text
            End If

            ' GetField finds a public field named fontface, which the GetProperty check above does
            ' not see.
            If Not IsNothing((Obj.GetType.GetField("fontface"))) Then
                Obj.fontface = txt_T.Text
            End If

            If Not IsNothing((Obj.GetType.GetField("fig.lab.face"))) Then
                Obj.fig_lab_face = txt_T.Text
            End If

            ' Mode writes a single named member on top of the reflected ones; "fig.lab.face" maps
            ' to fig_lab_face.
            If mode = "m_theme_core_fg_params_fontface" Then
                Obj.m_theme_core_fg_params_fontface = txt_T.Text
            ElseIf mode = "m_theme_colhead_fg_params_fontface" Then
                Obj.m_theme_colhead_fg_params_fontface = txt_T.Text
            ElseIf mode = "m_theme_rowhead_fg_params_fontface" Then
                Obj.m_theme_rowhead_fg_params_fontface = txt_T.Text
            ElseIf mode = "fig.lab.face" Then
                Obj.fig_lab_face = txt_T.Text
            End If

        End If
    End Sub

    Private Sub txt_T_KeyUp_1(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
