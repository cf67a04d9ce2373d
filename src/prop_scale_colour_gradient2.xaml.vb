' Property panel for a two-sided colour gradient scale. On the first Loaded event it hands
' CurrentObject to the shared scale editor and copies low, high, mid, na_value, midpoint and guide
' into its controls, then clears firstLoad. After that, the change handlers write edits back to
' the object, and pressing Enter in a bound box reruns the plot.
Imports System.Windows.Controls
Imports System.Windows

Partial Public Class prop_scale_colour_gradient2

    Public CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_gradient2_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Loaded can fire again when the panel is reattached, and this flag stops a reload from
        ' overwriting edits already made.
        If firstLoad = True Then

            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_low.txt_T.Text = CurrentObject.low
            txt_low.Mode = "low"
            txt_low.Obj = CurrentObject

            txt_high.txt_T.Text = CurrentObject.high
            txt_high.Mode = "high"
            txt_high.Obj = CurrentObject

            txt_mid.txt_T.Text = CurrentObject.mid
            txt_mid.Mode = "mid"
            txt_mid.Obj = CurrentObject

            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject

            txt_midpoint.Text = CurrentObject.midpoint

            If CurrentObject.guide = "colourbar" Then
                cb_guide.SelectedIndex = 0
            Else
                cb_guide.SelectedIndex = 1
            End If

            firstLoad = False
        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_midpoint_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Skipped while the panel is loading, so filling the box does not write the value straight
        ' back.
        If Not firstLoad Then CurrentObject.midpoint = txt_midpoint.Text
    End Sub

    Private Sub cb_guide_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            ' Index 0 maps to colourbar and any other selection stores legend, matching the
            ' mapping used on load.
            If cb_guide.SelectedIndex = 0 Then

                CurrentObject.guide = "colourbar"

            Else

                CurrentObject.guide = "legend"

            End If
        End If
    End Sub
End Class
