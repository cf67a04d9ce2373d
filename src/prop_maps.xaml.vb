' Property panel for a maps step that keeps SelectedRegions in step with the data text box. The
' box is filled from SelectedRegions on first load and copied back on each later change. The menu
' item opens a modal map window, and its applied selection is rewritten into the box. Enter
' re-runs the plot.
Imports System.Windows.Input

Partial Public Class prop_maps

    Public CurrentObject As DataProcClass.maps

    Dim firstLoad As Boolean = True

    Private Sub prop_maps_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_data.Text = CurrentObject.SelectedRegions
            firstLoad = False
        End If
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        Dim myMap As New win_Map_World
        myMap.CreationMode = "Edit"
        myMap.currentMapObj = CurrentObject
        myMap.Mode = CurrentObject.Map
        myMap.ShowDialog()

        ' Only an applied dialog changes the box, and an empty selection clears it; otherwise the
        ' trailing separator is dropped, e.g. "A, B, " trims to "A, B,", loses the comma, and
        ' becomes "c(A, B)".
        If myMap.isApply Then
            If myMap.txt_selectedRegions.Text <> "" Then
                Dim mystr As String = myMap.txt_selectedRegions.Text.Trim
                If mystr.EndsWith(", ") Then
                    mystr = mystr.Substring(0, mystr.Length - 2)
                End If
                If mystr.EndsWith(",") Then
                    mystr = mystr.Substring(0, mystr.Length - 1)
                End If

                txt_data.Text = "c(" + mystr + ")"
            Else
                txt_data.Text = ""
            End If
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim parentWindow As MainWindow = CType(My.Application.MainWindow, MainWindow)
            parentWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_data_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.SelectedRegions = txt_data.Text
        End If
    End Sub
End Class
