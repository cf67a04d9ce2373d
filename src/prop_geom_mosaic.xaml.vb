''' <summary>
''' A WPF editing panel that shows a geom_mosaic object, held in CurrentObject, and writes changes
''' back to it. On the first Loaded event it copies the object's values into the controls, passing
''' the object to the stat/position editor and its aes to the aes editor. After that, each control's
''' change handler writes its value straight back into the object. Context-menu items fill the
''' divider and offset text boxes with preset expressions. Pressing Enter in the data box runs the
''' plot through the main window.
''' </summary>
Public Class prop_geom_mosaic

    Public Property CurrentObject As DataClass.geom_mosaic
    ''' <summary>
    ''' Loaded can fire more than once, for example when the panel is re-added to the visual tree.
    ''' This flag limits the copy from CurrentObject to the first time, so later edits in the
    ''' controls are not overwritten.
    ''' </summary>
    Dim FirstLoad As Boolean = True

#Region "Loaded"
    ''' <summary>
    ''' CurrentObject must be assigned before the panel loads, because every step reads from it.
    ''' Setting IsChecked and Text here also fires the Checked and TextChanged handlers below, which
    ''' write the same values back.
    ''' </summary>
    Private Sub prop_geom_mosaic_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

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

            'selecteer de show_legend
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            txt_divider.Text = CurrentObject.divider
            txt_offset.Text = CurrentObject.offset

            FirstLoad = False
        End If
    End Sub
#End Region

#Region "Stat"

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' The index maps back to the same three strings used at load; for example, index 2 stores
    ''' "TRUE".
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
#End Region

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' If the main window is not a MainWindow, this cast throws.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The aes editor is redrawn whenever the stat/position editor reports a change, since both
    ''' were given parts of the same CurrentObject.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub
    Private Sub txt_divider_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Each keystroke copies the raw text into divider, with no parsing or checking.
        CurrentObject.divider = txt_divider.Text
    End Sub
    Private Sub txt_offset_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.offset = txt_offset.Text
    End Sub

    ''' <summary>
    ''' Setting Text here updates divider through txt_divider_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_divider.Text = "mosaic()"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_divider.Text = "mosaic(""v"")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_divider.Text = "ddecker()"
    End Sub

    ''' <summary>
    ''' Empty text gives c("vspine"). Text c("hbar") ends with ")", so its last character is
    ''' dropped, giving c("hbar", "vspine"). Text x with no closing parenthesis becomes x, "vspine".
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        If txt_divider.Text = "" Then
            txt_divider.Text = "c(""vspine"")"
        Else
            If txt_divider.Text.ToString.EndsWith(")") Then
                txt_divider.Text = txt_divider.Text.Substring(0, txt_divider.Text.Length - 1) & ", ""vspine"")"
            Else
                txt_divider.Text = txt_divider.Text & ", ""vspine"""
            End If
        End If
    End Sub

    ''' <summary>
    ''' This follows the same appending rules as the vspine item, using "hspine". The next two
    ''' handlers do the same for "vbar" and "hbar".
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        If txt_divider.Text = "" Then
            txt_divider.Text = "c(""hspine"")"
        Else
            If txt_divider.Text.ToString.EndsWith(")") Then
                txt_divider.Text = txt_divider.Text.Substring(0, txt_divider.Text.Length - 1) & ", ""hspine"")"
            Else
                txt_divider.Text = txt_divider.Text & ", ""hspine"""
            End If
        End If
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        If txt_divider.Text = "" Then
            txt_divider.Text = "c(""vbar"")"
        Else
            If txt_divider.Text.ToString.EndsWith(")") Then
                txt_divider.Text = txt_divider.Text.Substring(0, txt_divider.Text.Length - 1) & ", ""vbar"")"
            Else
                txt_divider.Text = txt_divider.Text & ", ""vbar"""
            End If
        End If
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        If txt_divider.Text = "" Then
            txt_divider.Text = "c(""hbar"")"
        Else
            If txt_divider.Text.ToString.EndsWith(")") Then
                txt_divider.Text = txt_divider.Text.Substring(0, txt_divider.Text.Length - 1) & ", ""hbar"")"
            Else
                txt_divider.Text = txt_divider.Text & ", ""hbar"""
            End If
        End If
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        ' Setting Text stores "0.01" in offset through txt_offset_TextChanged.
        txt_offset.Text = "0.01"
    End Sub
End Class
