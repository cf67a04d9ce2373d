' Edits a point shape value and writes it to either the shape or the outlier_shape member of a
' bound object, chosen by Mode. Menu items fill the box with a preset, a symbol number picked in a
' dialog, or a factor() wrapper around the current text. The text change handler then pushes the
' result to Obj, and Enter runs the plot.
Imports System.Windows

Public Class c_txt_PointShape
    Public Obj 
    ''' <summary>
    ''' Only "outlier.shape" redirects writes; "shape" and any other value go to Obj.shape.
    ''' </summary>
    Dim m_Mode As String = "shape"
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
            if Mode = "shape" then
                Obj.shape = txt_T.Text
            elseif Mode = "outlier.shape" then
                Obj.outlier_shape = txt_T.Text
            else
                Obj.shape = txt_T.Text
            End if
        End if
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim myWin as New win_PointType
        myWin.ShowDialog
        ' A negative Point leaves the text unchanged; otherwise the number is converted to text
        ' implicitly.
        If myWin.Point >= 0 Then
            txt_T.Text = MyWin.Point
        End if
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Wraps the current text, so "cyl" becomes "factor(cyl)" and a second click gives
        ' "factor(factor(cyl))".
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = """.""" 
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_T.Text = """A"""
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_T.Text = """B"""
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_T.Text = """C"""
    End Sub

    Private Sub txt_T_KeyUp( ByVal sender as object,  ByVal e as Windows.Input.KeyEventArgs)
        if e.Key = Windows.Input.Key.Enter then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(nothing,nothing)
        End If
    End Sub
End Class
