' Fills the panel from CurrentObject on first load, handing it to scale_prop and copying start,
' _end and na_value into the controls, then writes later start and _end edits back to that object;
' pressing Enter runs the main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_scale_colour_grey

    Public CurrentObject
    ''' <summary>
    ''' Stays True until Loaded finishes, so the Text assignments made there don't echo back through
    ''' the TextChanged handlers, and a second Loaded event skips setup.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_grey_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_start.Text = CurrentObject.start
            txt_end.Text = CurrentObject._end

            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_start_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.start = txt_start.Text
    End Sub

    Private Sub txt_end_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject._end = txt_end.Text
    End Sub
End Class
