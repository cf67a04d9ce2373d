' Edits a stroke value for a bound object, sending the text to stroke or outlier_stroke according
' to Mode. Menu presets and the factor() wrapper only rewrite the box. The text change handler
' copies the result to Obj, and Enter runs the plot through the main window's plot definition.
Imports System.Windows

Public Class c_txt_Stroke
    Public Obj 
    ''' <summary>
    ''' Only "outlier.stroke" redirects writes; every other value, including "stroke", writes to
    ''' Obj.stroke.
    ''' </summary>
    Dim m_Mode As String = "stroke"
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
            if Mode = "stroke" then
                Obj.stroke = txt_T.Text
            elseif Mode = "outlier.stroke" then
                Obj.outlier_stroke = txt_T.Text
            else
                Obj.stroke = txt_T.Text
            End if
        End if
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' An empty box becomes "factor()", and repeated clicks nest the wrapper.
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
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
            ' Needs the main window to be a MainWindow; the cast fails otherwise.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(nothing,nothing)
        End If
    End Sub
End Class
