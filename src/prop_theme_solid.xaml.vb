' Property panel for a solid-theme object. The first Loaded event fills the font family, base size
' and fill controls from the object, later edits to the size box are copied back, and Enter reruns
' the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Public Class prop_theme_solid
    Public Property CurrentObject As DataClass.theme_solid
    Dim firstLoad As Boolean = True

    Private Sub prop_theme_solid_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family

            txt_base_size.Text = CurrentObject.base_size

            txt_fill.Obj = CurrentObject
            ' Tells the shared editor control which of the object's properties it targets, here
            ' fill rather than the font family.
            txt_fill.Mode = "fill"
            txt_fill.txt_T.Text = CurrentObject.fill

            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.base_size = txt_base_size.Text
        End If
    End Sub
End Class
