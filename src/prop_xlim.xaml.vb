''' <summary>
''' Edits CurrentObject.lim as raw text: first load fills txt_x from lim, and each later edit writes
''' the text back to lim. Menu items insert example R limit expressions. Pressing Enter reruns the
''' plot through the main window's plot definition.
''' </summary>
Public Class prop_xlim
    Public CurrentObject
    Private firstLoad As Boolean = True

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        ' The clicked item's Tag chooses the template, and an unmatched Tag leaves the text as it
        ' is.
        Select Case sender.Tag
            Case "Numerical"
                txt_x.Text = "10,100"
            Case "Numerical Top"
                txt_x.Text = "NA,100"
            Case "Numerical Bottom"
                txt_x.Text = "10,NA"
            Case "Categorical"
                txt_x.Text = "c(""A"",""B"",""C"")"
            Case "Date"
                txt_x.Text = "as.Date(c(""2011-01-31"",""2016-05-31""), format=""%Y-%m-%d"")"
            Case "Date Time"
                txt_x.Text = "as.Date(c(""2011-01-31 12:20:45"",""2016-05-31 18:20:45""), format=""%Y-%m-%d %H:%M:%S"")"
        End Select

    End Sub

    Private Sub txt_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Ignored during load, so filling the box from lim does not immediately write back.
        If firstLoad = False Then
            CurrentObject.lim = txt_x.Text
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim myMain As MainWindow = My.Application.MainWindow
            myMain.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_xlim_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_x.Text = CurrentObject.lim
            firstLoad = False
        End If
    End Sub
End Class
