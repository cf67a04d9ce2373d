' Panel that loads CurrentObject's low, high and na_value into three field controls and maps its
' guide setting to a two-item combo box, after passing the object to scale_prop. Each field
' control receives the shared object and a Mode string naming the option it edits.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Forms

Public Partial Class prop_scale_colour_gradient
    Public CurrentObject As Object
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_gradient_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            
            txt_low.txt_T.Text = CurrentObject.low
            txt_low.Mode = "low"
            txt_low.Obj = CurrentObject

            txt_high.txt_T.Text = CurrentObject.high
            txt_high.Mode = "high"
            txt_high.Obj = CurrentObject
            
            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject

            ' Only the exact text colourbar selects index 0; any other value shows as index 1.
            If CurrentObject.guide = "colourbar" Then
                cb_guide.SelectedIndex = 0
            Else
                cb_guide.SelectedIndex = 1
            End If
            firstLoad = False
        End If
    End Sub

	''' <summary>
	''' Unlike the palette panels, guide is stored without surrounding quote marks, and any index
	''' other than 0, including -1, writes legend.
	''' </summary>
	Private Sub cb_guide_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles cb_guide.SelectionChanged
        If firstLoad = False Then
            If cb_guide.SelectedIndex = 0 Then
                CurrentObject.guide = "colourbar"
            Else
                CurrentObject.guide = "legend"
            End If
		End If
	End Sub
End Class
