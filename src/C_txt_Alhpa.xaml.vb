' A text box control that edits one transparency-style setting on whatever object is assigned to
' Obj. Mode picks which member of Obj receives the text. The TextChanged handler writes every
' change straight through. The context-menu presets only replace the text, so they reach Obj the
' same way. Pressing Enter asks the main window's plot definition to run the plot.
Imports System.Windows
Imports System.Windows.Controls

Public Class c_txt_Alhpa

    ''' <summary>
    ''' Late-bound target: the member chosen by Mode is set on it at run time, so it must expose
    ''' that member or the assignment fails. While it is Nothing, edits stay in the box only.
    ''' </summary>
    Public Obj As Object
    ''' <summary>
    ''' Defaults to "alpha", so a control whose Mode is never set writes to Obj.alpha.
    ''' </summary>
    Private m_Mode As String = "alpha"

    Public Property Mode() As String
        Get
            Return m_Mode
        End Get
        Set(value As String)
            m_Mode = value
        End Set
    End Property

    ''' <summary>
    ''' Mode strings containing dots map to members with underscores, for example "outlier.alpha" to
    ''' outlier_alpha. Any Mode not listed falls through to Obj.alpha, so a misspelled Mode writes
    ''' alpha instead of raising an error.
    ''' </summary>
    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNothing(Obj) = False Then
            If Mode = "alpha" Then
                Obj.alpha = txt_T.Text
            ElseIf Mode = "outlier.alpha" Then
                Obj.outlier_alpha = txt_T.Text
                ElseIf Mode = "m_theme_core_bg_params_alpha" Then
                    Obj.m_theme_core_bg_params_alpha = txt_T.Text
                ElseIf Mode = "m_theme_core_fg_params_alpha" Then
                    Obj.m_theme_core_fg_params_alpha = txt_T.Text
                ElseIf Mode = "m_theme_colhead_bg_params_alpha" Then
                    Obj.m_theme_colhead_bg_params_alpha = txt_T.Text
                ElseIf Mode = "m_theme_colhead_fg_params_alpha" Then
                    Obj.m_theme_colhead_fg_params_alpha = txt_T.Text
                ElseIf Mode = "m_theme_rowhead_bg_params_alpha" Then
                    Obj.m_theme_rowhead_bg_params_alpha = txt_T.Text
                ElseIf Mode = "m_theme_rowhead_fg_params_alpha" Then
                    Obj.m_theme_rowhead_fg_params_alpha = txt_T.Text
            ElseIf Mode = "segment.alpha" Then
                Obj.segment_alpha = txt_T.Text
            ElseIf Mode = "values" Then
                Obj.values = txt_T.Text
            Else
                Obj.alpha = txt_T.Text    'DEFAULT
            End If
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    ''' <summary>
    ''' Wraps the current text rather than replacing it, so repeated clicks nest: "x" becomes
    ''' "factor(x)", then "factor(factor(x))".
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub

    ''' <summary>
    ''' Fixed preset values. Setting Text raises TextChanged, which copies the value into Obj before
    ''' any plot run.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "0"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "0.25"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "0.5"
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "0.75"
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "1"
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "I(1/5)"
    End Sub

    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "I(1/50)"
    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "I(1/200)"
    End Sub

    ''' <summary>
    ''' Enter reruns the plot by calling the button handler with Nothing for sender and event args.
    ''' The cast assumes the application's main window is a MainWindow.
    ''' </summary>
    Private Sub txt_T_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
