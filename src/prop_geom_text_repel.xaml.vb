' Edits the settings of one geom_text_repel layer. On first load it copies the layer's values into
' check boxes, a legend combo box and text boxes, and from then on each control's handler writes
' its edit straight back to that same object. CurrentObject must be assigned before the Loaded
' event fires, because the load routine reads it and its aes without a null check. Menu items put
' preset R expressions into text boxes, and those reach the object through the TextChanged
' handlers. Pressing Enter runs the plot on the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_text_repel


#Region "Private Vars"
    Private _CurrentObject As DataClass.geom_text_repel
    ''' <summary>
    ''' WPF can raise Loaded again when the panel is re-shown, so this flag limits filling the
    ''' controls to the first load and keeps later loads from overwriting edits made since.
    ''' </summary>
    Private FirstLoad As Boolean = True

#End Region

#Region "Property"
    Public Property CurrentObject As DataClass.geom_text_repel
        Set(value As DataClass.geom_text_repel)
            _CurrentObject = value
        End Set
        Get
            Return _CurrentObject
        End Get
    End Property
#End Region

#Region "txt_StatPos"
    ''' <summary>
    ''' A change in the stat/position control redraws the aesthetics control.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub
#End Region

#Region "Loaded"
    Private Sub prop_geom_text_repel_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If FirstLoad = True Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_StatPos.IsPositionVisible = False
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            If CurrentObject.na_rm = True Then chb_na_rm.IsChecked = True Else chb_na_rm.IsChecked = False
            If CurrentObject.inherit_aes = True Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False

            ' Maps the stored string to combo indexes: "NA" is 0, "FALSE" is 1 and "TRUE" is 2.
            ' Any other value leaves the selection as it is. This order must match
            ' cb_ShowLegend_SelectionChanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            If CurrentObject.parse = True Then chb_parse.IsChecked = True Else chb_parse.IsChecked = False
            txt_box_padding.Text = CurrentObject.box_padding
            txt_point_padding.Text = CurrentObject.point_padding

            ' The colour and alpha controls get the layer object and a Mode string naming the
            ' argument, unlike the plain text boxes, which are written back by the handlers below.
            txt_segment_color.txt_T.Text = CurrentObject.segment_colour
            txt_segment_color.Obj = CurrentObject
            txt_segment_color.Mode = "segment.colour"

            txt_segment_size.Text = CurrentObject.segment_size

            txt_segment_alpha.txt_T.Text = CurrentObject.segment_alpha
            txt_segment_alpha.Obj = CurrentObject
            txt_segment_alpha.Mode = "segment.alpha"

            txt_min_segment_length.Text = CurrentObject.min_segment_length
            txt_arrow.Text = CurrentObject.arrow
            txt_force.Text = CurrentObject.force
            txt_max_iter.Text = CurrentObject.max_iter

            txt_nudge_x.Text = CurrentObject.nudge_x
            txt_nudge_y.Text = CurrentObject.nudge_y

            ' Setting Text and IsChecked above raises the TextChanged and Checked handlers, which
            ' write the same values back to the object, so filling the controls leaves the object
            ' unchanged.
            FirstLoad = False
        End If
    End Sub
#End Region

    Private Sub chb_parse_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.parse = True
    End Sub

    Private Sub chb_parse_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.parse = False
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Mirrors the mapping used on load. A SelectedIndex of -1, meaning nothing is selected, leaves
    ''' show_legend untouched.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Enter starts a plot run by calling the plot definition's run-button handler with Nothing
    ''' arguments. The cast assumes the application's main window is a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim MainWin As MainWindow = Application.Current.MainWindow
            MainWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_box_padding_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The text is stored as typed, with no check, because it is passed on as an R expression
        ' such as unit(0.25, "lines").
        CurrentObject.box_padding = txt_box_padding.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Only the text is set here. The TextChanged handler above then stores it on the object.
        txt_box_padding.Text = "unit(0.25, ""lines"")"
    End Sub

    Private Sub txt_point_padding_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.point_padding = txt_point_padding.Text
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_point_padding.Text = "unit(1e-06, ""lines"")"
    End Sub

    Private Sub txt_segment_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.segment_size = txt_segment_size.Text
    End Sub

    Private Sub txt_min_segment_length_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.min_segment_length = txt_min_segment_length.Text
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_min_segment_length.Text = "unit(0.5, ""lines"")"
    End Sub

    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.arrow = txt_arrow.Text
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_arrow.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        ' The dialog is modal. The arrow text is replaced only when IsApply is True, so cancelling
        ' keeps the current value.
        Dim wnd As New win_Arrow
        wnd.ShowDialog()
        If wnd.IsApply = True Then
            txt_arrow.Text = wnd.GetCode
        End If
    End Sub

    Private Sub txt_force_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.force = txt_force.Text
    End Sub

    Private Sub txt_max_iter_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' max_iter is kept as text like the other fields, so a non-numeric entry is stored
        ' unchanged.
        CurrentObject.max_iter = txt_max_iter.Text
    End Sub

    Private Sub txt_nudge_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.nudge_x = txt_nudge_x.Text
    End Sub

    Private Sub txt_nudge_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.nudge_y = txt_nudge_y.Text
    End Sub
End Class
