' Code-behind for a WPF panel that edits a geom_label_repel object. On first load it copies the
' object's settings into checkboxes, a combo box and text boxes, and each control's change handler
' writes its value straight back to that same object. CurrentObject must be assigned before the
' Loaded event, since the load handler reads it without a null check. Menu items put fixed R
' expressions into text boxes, and pressing Enter in a wired text box runs the plot from the main
' window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_label_repel


    Private _CurrentObject As DataClass.geom_label_repel
    ''' <summary>
    ''' Lets the controls be filled from the object only on the first Loaded event; later Loaded
    ''' events leave the controls as they are.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Public Property CurrentObject As DataClass.geom_label_repel
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_label_repel)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Redraws the aesthetics editor after each stat change so it stays in step with the stat
    ''' control.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_label_repel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If FirstLoad Then

            ' The stat control gets the same object instance, so its edits land on the object this
            ' panel edits, and its position part is switched off here.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.IsPositionVisible = False
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' Any value other than True, including False, leaves the box unchecked.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Maps "NA" to 0, "FALSE" to 1 and "TRUE" to 2, the reverse of the selection handler
            ' below; any other string leaves the combo's selection untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            If CurrentObject.parse = True Then
                chb_parse.IsChecked = True
            Else
                chb_parse.IsChecked = False
            End If

            ' The object's values are assigned directly to Text, so each one becomes the string
            ' shown, e.g. unit(0.25, "lines").
            txt_box_padding.Text = CurrentObject.box_padding
            txt_label_padding.Text = CurrentObject.label_padding
            txt_point_padding.Text = CurrentObject.point_padding
            txt_label_r.Text = CurrentObject.label_r
            txt_label_size.Text = CurrentObject.label_size

            ' The colour and alpha pickers receive the object and a Mode string naming the R
            ' argument they edit, and their text is placed in the inner txt_T box.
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


            FirstLoad = False
        End If
    End Sub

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
    ''' Index -1, meaning no selection, matches no branch and leaves show_legend unchanged.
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
    ''' Reuses the run-button handler, passing Nothing for sender and arguments; the CType throws if
    ''' the application's main window is not a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Stores the raw text without checks, so any typed string, valid R or not, goes into the
    ''' object.
    ''' </summary>
    Private Sub txt_box_padding_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.box_padding = txt_box_padding.Text
    End Sub

    ''' <summary>
    ''' Puts the default into the text box, and the box's change handler then copies it into the
    ''' object.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_box_padding.Text = "unit(0.25, ""lines"")"
    End Sub

    Private Sub txt_label_padding_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_padding = txt_label_padding.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_label_padding.Text = "unit(0.25, ""lines"")"
    End Sub

    Private Sub txt_point_padding_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.point_padding = txt_point_padding.Text
    End Sub

    ''' <summary>
    ''' The default point padding is very small, 1e-06 lines, rather than zero.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_point_padding.Text = "unit(1e-06, ""lines"")"
    End Sub

    Private Sub txt_label_r_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_r = txt_label_r.Text
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_label_r.Text = "unit(0.15, ""lines"")"
    End Sub

    Private Sub txt_label_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_size = txt_label_size.Text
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

    ''' <summary>
    ''' Writes the R literal NULL, which leaves no arrow in the generated code.
    ''' </summary>
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_arrow.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Opens the arrow builder modally; only when IsApply is True does its generated code replace
    ''' the text, so cancelling keeps the current arrow.
    ''' </summary>
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        Dim MyWindow As New win_Arrow()
        MyWindow.ShowDialog()
        If MyWindow.IsApply = True Then
            txt_arrow.Text = MyWindow.GetCode()
        End If
    End Sub

    Private Sub txt_force_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.force = txt_force.Text
    End Sub

    ''' <summary>
    ''' max_iter is kept as text and is never parsed, so a non-numeric entry is accepted here.
    ''' </summary>
    Private Sub txt_max_iter_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.max_iter = txt_max_iter.Text
    End Sub

    ''' <summary>
    ''' Both nudge values are stored as typed, with no numeric check, just like the other text
    ''' fields.
    ''' </summary>
    Private Sub txt_nudge_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.nudge_x = txt_nudge_x.Text
    End Sub

    Private Sub txt_nudge_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.nudge_y = txt_nudge_y.Text
    End Sub
End Class
