' Edits a size value for a bound object and routes it by Mode to size, outlier_size or values. The
' text change handler does all the writing. Presets and the factor() wrapper only change the text,
' and Enter starts a plot run through the main window.
Imports System.Windows

Public Class c_txt_Size
    Public Obj 
    ''' <summary>
    ''' Any Mode other than "outlier.size" or "values" writes to Obj.size.
    ''' </summary>
    Dim m_Mode As String = "size"
    Public Property Mode As String
        Get
            Return m_Mode
        End Get
        Set(value As String)
            m_Mode = value
        End Set
    End Property

    Private Sub txt_T_TextChanged( ByVal sender as object,  ByVal e as Windows.Controls.TextChangedEventArgs)
        if not isNothing(Obj) then
            if Mode = "size" then
                Obj.size = txt_T.Text
            elseif Mode = "outlier.size" then
                Obj.outlier_size = txt_T.Text
            elseif Mode = "values" then
                Obj.values = txt_T.Text
            else
                Obj.size = txt_T.Text
            End if
        End if
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Presets are stored as text, so Obj receives the string "1", not a number.
        txt_T.Text = "1"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "2"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "3"
    End Sub

    Private Sub txt_T_KeyUp( ByVal sender as object,  ByVal e as Windows.Input.KeyEventArgs)
        if e.Key = Windows.Input.Key.Enter then
            ' Enter calls the Run button's handler with Nothing arguments instead of raising a
            ' click.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(nothing,nothing)
        End If
    End Sub
End Class
