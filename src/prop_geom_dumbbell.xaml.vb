' Shows and edits one geom_dumbbell object's settings through WPF controls. On the first Loaded
' event it copies each value from CurrentObject into the text boxes, check boxes and legend combo
' box, and the change handlers then write edits straight back to that same object. CurrentObject
' must be set before the page loads, because the Loaded handler reads it without a null check. The
' FirstLoad flag limits the fill to one pass and tells the dot_guide handlers to ignore changes
' made during it. Pressing Enter starts a plot run from the main window.
Imports System.Windows
Imports System.Windows.Controls

Class prop_geom_dumbbell
    ''' <summary>
    ''' Stays True until the first fill finishes, so later Loaded events do not overwrite edits with
    ''' the object's values again.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Public Property CurrentObject As DataClass.geom_dumbbell

    Private Sub prop_geom_dumbbell_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            'Load Aethetrics
            Me.dataAES.m_geom = CurrentObject.aes
            ' The aesthetics control gets the object's own aes instance, so its edits apply to
            ' CurrentObject directly.
            Me.dataAES.RefreshGUI()

            'colour_x
            txt_colour_x.Mode = "colour_x"
            txt_colour_x.Obj = CurrentObject
            txt_colour_x.txt_T.Text = CurrentObject.colour_x


            'colour_xend
            txt_colour_xend.Mode = "colour_xend"
            txt_colour_xend.Obj = CurrentObject
            txt_colour_xend.txt_T.Text = CurrentObject.colour_xend


            'dot_guide_colour
            Me.txt_dot_guide_colour.Mode = "dot_guide_colour"
            Me.txt_dot_guide_colour.Obj = CurrentObject
            Me.txt_dot_guide_colour.txt_T.Text = CurrentObject.dot_guide_colour


            'dot_guide_size
            txt_dot_guide_size.Text = CurrentObject.dot_guide_size


            'size_x
            txt_size_x.Text = CurrentObject.size_x


            'size_xend
            txt_size_xend.Text = CurrentObject.size_xend


            'dot_guide
            If CurrentObject.dot_guide = True Then chb_dot_guide.IsChecked = True Else chb_dot_guide.IsChecked = False


            'na_rm
            If CurrentObject.na_rm = True Then chb_na_rm.IsChecked = True Else chb_na_rm.IsChecked = False


            'inhritAES
            If CurrentObject.inherit_aes = True Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False


            'show_legend
            If CurrentObject.show_legend = "NA" Then cb_ShowLegend.SelectedIndex = 0
            ' Maps "NA", "FALSE" and "TRUE" to indexes 0, 1 and 2. Any other string leaves the
            ' selection as it is. Setting the index raises SelectionChanged, which writes the same
            ' string back.
            If CurrentObject.show_legend = "FALSE" Then cb_ShowLegend.SelectedIndex = 1
            If CurrentObject.show_legend = "TRUE" Then cb_ShowLegend.SelectedIndex = 2

            ' Cleared only after every control is filled, so the dot_guide handlers raised by the
            ' IsChecked assignments above return without writing.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Calls the plot definition's run-button handler with Nothing arguments. The CType
            ' throws if the application's main window is not a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    'size_x
    Private Sub txt_size_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Has no FirstLoad guard, so the initial fill writes the same text back into the object.
        CurrentObject.size_x = txt_size_x.Text
    End Sub

    'size_xend
    Private Sub txt_size_xend_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.size_xend = txt_size_xend.Text
    End Sub

    'dot_guide
    Private Sub chb_dot_guide_Checked(sender As Object, e As RoutedEventArgs)
        ' Returns early while the Loaded handler is still setting IsChecked.
        If FirstLoad = True Then Exit Sub
        CurrentObject.dot_guide = True
    End Sub

    Private Sub chb_dot_guide_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = True Then Exit Sub
        CurrentObject.dot_guide = False
    End Sub

    'dot_guide_size
    Private Sub txt_dot_guide_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.dot_guide_size = txt_dot_guide_size.Text
    End Sub

    'na_rm
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        ' Unlike dot_guide, this is not guarded, so the initial fill writes the same value back.
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    'show_legend
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then CurrentObject.show_legend = "NA"
        If cb_ShowLegend.SelectedIndex = 1 Then CurrentObject.show_legend = "FALSE"
        If cb_ShowLegend.SelectedIndex = 2 Then CurrentObject.show_legend = "TRUE"
    End Sub


    'inherit_aes
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

End Class
