' Links the blank geom's aes to the dataAES editor on first load, and pressing Enter in a data box
' starts the main window's plot run.
Imports System.Windows
Imports System.Windows.Input
Imports Norvetix.DataClass
Public Class prop_geom_blank
    Public Property CurrentObject As geom_blank
    Private firstLoad As Boolean = True
    Private Sub prop_geom_blank_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded more than once, so the flag limits this setup to a single pass.
        If firstLoad = True Then
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            firstLoad = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
