' Panel that shows CurrentObject's stata flag in a checkbox and passes the same object to the
' embedded scale_prop panel. CurrentObject must be set before Loaded fires, and pressing Enter
' re-runs the plot through the main window.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Forms

Public Partial Class prop_scale_colour_economist
    Public CurrentObject As Object
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_economist_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' CurrentObject is typed Object, so stata is looked up at run time and the object must
            ' expose it.
            If CurrentObject.stata Then
                chb_stata.IsChecked = True
            Else
                chb_stata.IsChecked = False
            End If
            ' Cleared last, so the Checked or Unchecked event raised by setting IsChecked above is
            ' ignored rather than written back.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Enter Then
            Dim main As MainWindow
            main = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_stata_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles chb_stata.Checked
        If firstLoad = False Then
            CurrentObject.stata = True
        End If
    End Sub

    Private Sub chb_stata_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles chb_stata.Unchecked
        If firstLoad = False Then
            CurrentObject.stata = False
        End If
    End Sub
End Class
