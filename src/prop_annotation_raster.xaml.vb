' Lets the user edit the raster annotation object held in CurrentObject. Loaded copies the raster
' expression, the x and y limits and the interpolate flag into the controls once. After that, each
' text or check box change is written back to the object. The context menu items only fill in
' text, so the TextChanged handlers store it.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_annotation_raster


    Public Property CurrentObject As DataClass.annotation_raster

    ''' <summary>
    ''' Keeps Loaded from copying the values again when the panel is reloaded.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_annotation_raster_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_raster.Text = CurrentObject.raster


            txt_xmin.Text = CurrentObject.xmin
            txt_xmax.Text = CurrentObject.xmax
            txt_ymin.Text = CurrentObject.ymin
            txt_ymax.Text = CurrentObject.ymax

            If CurrentObject.Interpolate Then
                chb_Interpolate.IsChecked = True
            Else
                chb_Interpolate.IsChecked = False
            End If


            firstLoad = False
        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        ' Enter reruns the plot from the main window, so the edit shows at once.
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_xmin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.xmin = txt_xmin.Text
    End Sub

    Private Sub txt_xmax_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.xmax = txt_xmax.Text
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Setting the text raises txt_xmax_TextChanged, which stores "Inf" in xmax.
        txt_xmax.Text = "Inf"
    End Sub

    Private Sub txt_ymin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ymin = txt_ymin.Text
    End Sub

    Private Sub txt_ymax_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ymax = txt_ymax.Text
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_ymin.Text = "-Inf"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_ymax.Text = "Inf"
    End Sub

    Private Sub chb_Interpolate_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.Interpolate = True
    End Sub

    Private Sub chb_Interpolate_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.Interpolate = False
    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Preset R expression for a one-row matrix of three named colours.
        txt_raster.Text = "matrix(c(""Red"", ""Green"", ""Blue""), nrow=1)"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Preset R expression that makes 50 * 50 = 2500 hues spread from 0 to 360 at chroma 80 and
        ' luminance 70, arranged with 50 rows into a 50 by 50 colour grid.
        txt_raster.Text = "matrix(hcl(seq(0, 360, length.out = 50 * 50), 80, 70), nrow = 50)"
    End Sub

    Private Sub txt_raster_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.raster = txt_raster.Text
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_xmin.Text = "-Inf"
    End Sub

End Class
