' Property panel for an n-colour gradient scale. On the first Loaded event it passes CurrentObject
' to the shared scale editor, fills na_value, colours, values and guide, then clears firstLoad so
' later change handlers write edits back. The colours box can be filled from a selection dialog, a
' colour-definition dialog, a menu item's Tag or a named palette. The values box can be filled
' from two fixed R examples or a rescale dialog. Pressing Enter in a bound box reruns the plot.
Imports System.Windows.Controls
Imports System.Windows

Partial Public Class prop_scale_colour_gradientn

    Public CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_colour_gradientn_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Guards against later Loaded events, which would otherwise overwrite the user's edits.
        If firstLoad = True Then

            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject

            txt_colours.Text = CurrentObject.colours
            txt_values.Text = CurrentObject.values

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

    Private Sub cb_guide_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_guide.SelectedIndex = 0 Then

                CurrentObject.guide = "colourbar"

            Else

                CurrentObject.guide = "legend"

            End If
        End If
    End Sub

    Private Sub txt_colours_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Runs only after loading, so the initial fill does not write back. The menu and dialog
        ' handlers below only set Text and reach CurrentObject through this handler.
        If Not firstLoad Then CurrentObject.colours = txt_colours.Text
    End Sub

    Private Sub txt_values_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.values = txt_values.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim myCol As New win_ColorSelection
        myCol.ShowDialog()
        ' An empty return code is treated as a cancel and leaves the colours unchanged.
        If Not myCol.ReturnCode = "" Then txt_colours.Text = myCol.ReturnCode
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim myCol As New win_DefineColor
        myCol.ShowDialog()
        If Not myCol.ReturnCode = "" Then txt_colours.Text = myCol.ReturnCode
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_colours.Text = sender.Tag
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_colours.Text = Functions.PredefinedColorPalette(CStr(sender.Tag))
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        ' Fixed example of four positions between 0 and 1.
        txt_values.Text = "c(0.2,0.5,0.8,1)"
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        ' Fixed example that maps the data values 0, 50, 200 and 800 onto the range 0 to 1 with
        ' scales::rescale, so 200 becomes 0.25.
        txt_values.Text = "scales::rescale(c(0,50,200,800), to=c(0,1), from=range(c(0,800), na.rm=TRUE))"
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        Dim myRescale As New win_Rescale()
        myRescale.ShowDialog()
        ' The values text changes only when the dialog reports IsApply.
        If myRescale.IsApply Then txt_values.Text = myRescale.GetCode()
    End Sub
End Class
