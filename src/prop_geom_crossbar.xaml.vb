' Binds a crossbar layer's settings to a property panel. On first load the controls are filled
' from CurrentObject, and after that each control's handler writes its value straight back into
' that same object. The stat/position control gets CurrentObject and the aesthetics control gets
' its aes member, and a stat change makes the aesthetics control redraw.
Imports System.Windows.Controls

Public Class prop_geom_crossbar

    ' Load Current object into properties.
    Public Property CurrentObject As DataClass.geom_crossbar


    ''' <summary>
    ''' Stays True until the first Loaded run completes. WPF can raise Loaded again when the panel
    ''' is re-shown, and this flag stops later runs from refilling the controls.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_crossbar_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            ' An empty width or fatten leaves whatever text the box already holds instead of
            ' blanking it.
            If CurrentObject.width <> "" Then txt_width.Text = CurrentObject.width
            If CurrentObject.fatten <> "" Then txt_fatten.Text = CurrentObject.fatten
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

            ' A value other than NA, FALSE or TRUE leaves the combo box selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2

            End If
            FirstLoad = False
        End If

    End Sub

    Private Sub txt_width_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' Skipped while FirstLoad is True, so the loader's own assignment to the box is not echoed
        ' back into the object.
        If FirstLoad = False Then CurrentObject.width = txt_width.Text
    End Sub

    Private Sub txt_fatten_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then CurrentObject.fatten = txt_fatten.Text
    End Sub

    Private Sub chb_na_rm_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' The index order must match the loader's mapping: 0 is NA, 1 is FALSE and 2 is TRUE. Any
        ' other index, such as -1 with nothing selected, changes nothing.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition, passing Nothing for
    ''' both handler arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        'When user press Enter key in this text field, Auto run plot function also.
        If e.Key = Windows.Input.Key.Enter Then DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub
End Class
