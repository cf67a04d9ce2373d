Imports System.Windows.Controls
Imports System.Windows.Controls.Ribbon
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.AvalonDock.Controls
Imports unvell.ReoGrid
Imports System.Data
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.CellTypes

Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Brings the panel in line with the selected layer type. It hides every input row, then shows
    ''' the rows that m_geom marks as used, and refills the column pickers from the data set. When
    ''' mappings are off, it hides all pickers again. Each call first resets visibility and item
    ''' lists before applying the current flags.
    ''' </summary>
    Sub RefreshGUI()
        ' Any exception ends the refresh at the step that threw and shows its message. Every control
        ' handled after that step keeps the state it had before this call.
        Try

            ' Setting Name applies the layer's is_*_Applied overrides (set by the stat after its
            ' stat_geom was built), so it also runs on the first load, with the stored name.
            m_geom.Name = If(FirstLoad, m_geom.Name, cb_Geom.SelectedItem)

            'define visibility of images and labels

            img_group.Visibility = Windows.Visibility.Hidden
            ' Hidden is used rather than Collapsed, so WPF keeps the layout space of each control.
            ' Every row holds its grid position, and an unused row leaves a blank gap instead of
            ' pulling the rows below it upward. Each input is drawn by four controls that share
            ' one suffix, with the prefixes img_, txt_, lbl_ and cb_, and each of the four is
            ' reset in its own list.
            img_x.Visibility = Windows.Visibility.Hidden
            img_xend.Visibility = Windows.Visibility.Hidden
            img_xmax.Visibility = Windows.Visibility.Hidden
            img_xmin.Visibility = Windows.Visibility.Hidden
            img_xintercept.Visibility = Windows.Visibility.Hidden
            img_yintercept.Visibility = Windows.Visibility.Hidden
            img_slope.Visibility = Windows.Visibility.Hidden
            img_intercept.Visibility = Windows.Visibility.Hidden
            img_y.Visibility = Windows.Visibility.Hidden
            img_yend.Visibility = Windows.Visibility.Hidden
            img_ymax.Visibility = Windows.Visibility.Hidden
            img_ymin.Visibility = Windows.Visibility.Hidden
            img_z.Visibility = Windows.Visibility.Hidden
            img_lower.Visibility = Windows.Visibility.Hidden
            img_middle.Visibility = Windows.Visibility.Hidden
            img_upper.Visibility = Windows.Visibility.Hidden
            img_alpha.Visibility = Windows.Visibility.Hidden
            img_color.Visibility = Windows.Visibility.Hidden
            img_fill.Visibility = Windows.Visibility.Hidden
            img_size.Visibility = Windows.Visibility.Hidden
            img_stroke.Visibility = Windows.Visibility.Hidden
            img_lineheight.Visibility = Windows.Visibility.Hidden
            img_shape.Visibility = Windows.Visibility.Hidden
            img_linetype.Visibility = Windows.Visibility.Hidden
            img_label.Visibility = Windows.Visibility.Hidden
            img_family.Visibility = Windows.Visibility.Hidden
            img_fontface.Visibility = Windows.Visibility.Hidden
            img_hjust.Visibility = Windows.Visibility.Hidden
            img_vjust.Visibility = Windows.Visibility.Hidden
            img_angle.Visibility = Windows.Visibility.Hidden
            img_weigth.Visibility = Windows.Visibility.Hidden
            img_width.Visibility = Windows.Visibility.Hidden
            img_heigth.Visibility = Windows.Visibility.Hidden
            img_radius.Visibility = Windows.Visibility.Hidden
            img_scale.Visibility = Windows.Visibility.Hidden
            img_rel_min_height.Visibility = Windows.Visibility.Hidden
            img_min_height.Visibility = Windows.Visibility.Hidden
            img_min_width.Visibility = Windows.Visibility.Hidden
            img_area.Visibility = Windows.Visibility.Hidden
            img_subgroup.Visibility = Windows.Visibility.Hidden
            img_conds.Visibility = Windows.Visibility.Hidden
            img_x0.Visibility = Windows.Visibility.Hidden
            img_y0.Visibility = Windows.Visibility.Hidden
            img_r.Visibility = Windows.Visibility.Hidden
            img_r0.Visibility = Windows.Visibility.Hidden
            img_expand.Visibility = Windows.Visibility.Hidden
            img_start.Visibility = Windows.Visibility.Hidden
            ' The image list ends here. The text boxes, labels and pickers below are reset in the
            ' same suffix order. A new input therefore needs a line in each of the four lists, or
            ' that control keeps whatever visibility an earlier refresh gave it.
            img_end.Visibility = Windows.Visibility.Hidden

            ' Only Visibility changes here. The Text of each box is left as it is, so a value
            ' typed into a row stays in its box while the row is hidden. It shows again when a
            ' later layer type uses that row.
            txt_group.Visibility = Windows.Visibility.Hidden
            txt_x.Visibility = Windows.Visibility.Hidden
            txt_xend.Visibility = Windows.Visibility.Hidden
            txt_xmax.Visibility = Windows.Visibility.Hidden
            txt_xmin.Visibility = Windows.Visibility.Hidden
            txt_xintercept.Visibility = Windows.Visibility.Hidden
            txt_yintercept.Visibility = Windows.Visibility.Hidden
            txt_slope.Visibility = Windows.Visibility.Hidden
            txt_intercept.Visibility = Windows.Visibility.Hidden
            txt_y.Visibility = Windows.Visibility.Hidden
            txt_yend.Visibility = Windows.Visibility.Hidden
            txt_ymax.Visibility = Windows.Visibility.Hidden
            txt_ymin.Visibility = Windows.Visibility.Hidden
            txt_z.Visibility = Windows.Visibility.Hidden
            txt_lower.Visibility = Windows.Visibility.Hidden
            txt_middle.Visibility = Windows.Visibility.Hidden
            txt_upper.Visibility = Windows.Visibility.Hidden
            txt_alpha.Visibility = Windows.Visibility.Hidden
            txt_color.Visibility = Windows.Visibility.Hidden
            txt_fill.Visibility = Windows.Visibility.Hidden
            txt_size.Visibility = Windows.Visibility.Hidden
            txt_stroke.Visibility = Windows.Visibility.Hidden
            txt_lineheight.Visibility = Windows.Visibility.Hidden
            txt_shape.Visibility = Windows.Visibility.Hidden
            txt_linetype.Visibility = Windows.Visibility.Hidden
            txt_label.Visibility = Windows.Visibility.Hidden
            txt_family.Visibility = Windows.Visibility.Hidden
            txt_fontface.Visibility = Windows.Visibility.Hidden
            txt_hjust.Visibility = Windows.Visibility.Hidden
            txt_vjust.Visibility = Windows.Visibility.Hidden
            txt_angle.Visibility = Windows.Visibility.Hidden
            txt_weigth.Visibility = Windows.Visibility.Hidden
            txt_width.Visibility = Windows.Visibility.Hidden
            txt_heigth.Visibility = Windows.Visibility.Hidden
            txt_radius.Visibility = Windows.Visibility.Hidden
            txt_scale.Visibility = Windows.Visibility.Hidden
            txt_rel_min_height.Visibility = Windows.Visibility.Hidden
            txt_min_height.Visibility = Windows.Visibility.Hidden
            txt_min_width.Visibility = Windows.Visibility.Hidden
            txt_area.Visibility = Windows.Visibility.Hidden
            txt_subgroup.Visibility = Windows.Visibility.Hidden
            txt_conds.Visibility = Windows.Visibility.Hidden
            txt_x0.Visibility = Windows.Visibility.Hidden
            txt_y0.Visibility = Windows.Visibility.Hidden
            txt_r.Visibility = Windows.Visibility.Hidden
            txt_r0.Visibility = Windows.Visibility.Hidden
            txt_expand.Visibility = Windows.Visibility.Hidden
            txt_start.Visibility = Windows.Visibility.Hidden
            txt_end.Visibility = Windows.Visibility.Hidden

            ' This reset covers Visibility only. IsEnabled is set to False on every label by the
            ' last block when mappings are off, and this method never sets it when mappings are
            ' on. So a label keeps the enabled state it already had.
            lbl_group.Visibility = Windows.Visibility.Hidden
            lbl_x.Visibility = Windows.Visibility.Hidden
            lbl_xend.Visibility = Windows.Visibility.Hidden
            lbl_xmax.Visibility = Windows.Visibility.Hidden
            lbl_xmin.Visibility = Windows.Visibility.Hidden
            lbl_xintercept.Visibility = Windows.Visibility.Hidden
            lbl_yintercept.Visibility = Windows.Visibility.Hidden
            lbl_slope.Visibility = Windows.Visibility.Hidden
            lbl_intercept.Visibility = Windows.Visibility.Hidden
            lbl_y.Visibility = Windows.Visibility.Hidden
            lbl_yend.Visibility = Windows.Visibility.Hidden
            lbl_ymax.Visibility = Windows.Visibility.Hidden
            lbl_ymin.Visibility = Windows.Visibility.Hidden
            lbl_z.Visibility = Windows.Visibility.Hidden
            lbl_lower.Visibility = Windows.Visibility.Hidden
            lbl_middle.Visibility = Windows.Visibility.Hidden
            lbl_upper.Visibility = Windows.Visibility.Hidden
            lbl_alpha.Visibility = Windows.Visibility.Hidden
            lbl_color.Visibility = Windows.Visibility.Hidden
            lbl_fill.Visibility = Windows.Visibility.Hidden
            lbl_size.Visibility = Windows.Visibility.Hidden
            lbl_stroke.Visibility = Windows.Visibility.Hidden
            lbl_lineheight.Visibility = Windows.Visibility.Hidden
            lbl_shape.Visibility = Windows.Visibility.Hidden
            lbl_linetype.Visibility = Windows.Visibility.Hidden
            lbl_label.Visibility = Windows.Visibility.Hidden
            lbl_family.Visibility = Windows.Visibility.Hidden
            lbl_fontface.Visibility = Windows.Visibility.Hidden
            lbl_hjust.Visibility = Windows.Visibility.Hidden
            lbl_vjust.Visibility = Windows.Visibility.Hidden
            lbl_angle.Visibility = Windows.Visibility.Hidden
            lbl_weigth.Visibility = Windows.Visibility.Hidden
            lbl_width.Visibility = Windows.Visibility.Hidden
            lbl_heigth.Visibility = Windows.Visibility.Hidden
            lbl_radius.Visibility = Windows.Visibility.Hidden
            lbl_scale.Visibility = Windows.Visibility.Hidden
            lbl_rel_min_height.Visibility = Windows.Visibility.Hidden
            lbl_min_height.Visibility = Windows.Visibility.Hidden
            lbl_min_width.Visibility = Windows.Visibility.Hidden
            lbl_area.Visibility = Windows.Visibility.Hidden
            lbl_subgroup.Visibility = Windows.Visibility.Hidden
            lbl_conds.Visibility = Windows.Visibility.Hidden
            lbl_x0.Visibility = Windows.Visibility.Hidden
            lbl_y0.Visibility = Windows.Visibility.Hidden
            lbl_r.Visibility = Windows.Visibility.Hidden
            lbl_r0.Visibility = Windows.Visibility.Hidden
            lbl_expand.Visibility = Windows.Visibility.Hidden
            lbl_start.Visibility = Windows.Visibility.Hidden
            lbl_end.Visibility = Windows.Visibility.Hidden

            ' Hiding a picker clears neither its selection nor its item list. The lists are
            ' cleared further down, after every row's visibility has been decided.
            cb_group.Visibility = Windows.Visibility.Hidden
            cb_x.Visibility = Windows.Visibility.Hidden
            cb_xend.Visibility = Windows.Visibility.Hidden
            cb_xmax.Visibility = Windows.Visibility.Hidden
            cb_xmin.Visibility = Windows.Visibility.Hidden
            cb_xintercept.Visibility = Windows.Visibility.Hidden
            cb_yintercept.Visibility = Windows.Visibility.Hidden
            cb_slope.Visibility = Windows.Visibility.Hidden
            cb_intercept.Visibility = Windows.Visibility.Hidden
            cb_y.Visibility = Windows.Visibility.Hidden
            cb_yend.Visibility = Windows.Visibility.Hidden
            cb_ymax.Visibility = Windows.Visibility.Hidden
            cb_ymin.Visibility = Windows.Visibility.Hidden
            cb_z.Visibility = Windows.Visibility.Hidden
            cb_lower.Visibility = Windows.Visibility.Hidden
            cb_middle.Visibility = Windows.Visibility.Hidden
            cb_upper.Visibility = Windows.Visibility.Hidden
            cb_alpha.Visibility = Windows.Visibility.Hidden
            cb_color.Visibility = Windows.Visibility.Hidden
            cb_fill.Visibility = Windows.Visibility.Hidden
            cb_size.Visibility = Windows.Visibility.Hidden
            cb_stroke.Visibility = Windows.Visibility.Hidden
            cb_lineheight.Visibility = Windows.Visibility.Hidden
            cb_shape.Visibility = Windows.Visibility.Hidden
            cb_linetype.Visibility = Windows.Visibility.Hidden
            cb_label.Visibility = Windows.Visibility.Hidden
            cb_family.Visibility = Windows.Visibility.Hidden
            cb_fontface.Visibility = Windows.Visibility.Hidden
            cb_hjust.Visibility = Windows.Visibility.Hidden
            cb_vjust.Visibility = Windows.Visibility.Hidden
            cb_angle.Visibility = Windows.Visibility.Hidden
            cb_weigth.Visibility = Windows.Visibility.Hidden
            cb_width.Visibility = Windows.Visibility.Hidden
            cb_heigth.Visibility = Windows.Visibility.Hidden
            cb_radius.Visibility = Windows.Visibility.Hidden
            cb_scale.Visibility = Windows.Visibility.Hidden
            cb_rel_min_height.Visibility = Windows.Visibility.Hidden
            cb_min_height.Visibility = Windows.Visibility.Hidden
            cb_min_width.Visibility = Windows.Visibility.Hidden
            cb_area.Visibility = Windows.Visibility.Hidden
            cb_subgroup.Visibility = Windows.Visibility.Hidden
            cb_conds.Visibility = Windows.Visibility.Hidden
            cb_x0.Visibility = Windows.Visibility.Hidden
            cb_y0.Visibility = Windows.Visibility.Hidden
            cb_r.Visibility = Windows.Visibility.Hidden
            cb_r0.Visibility = Windows.Visibility.Hidden
            cb_expand.Visibility = Windows.Visibility.Hidden
            cb_start.Visibility = Windows.Visibility.Hidden
            ' After this line every control of every row is Hidden. The flag checks below build on
            ' that state.
            cb_end.Visibility = Windows.Visibility.Hidden

            ' The blocks below only ever switch controls to Visible, so they rely on the reset
            ' above having hidden every row first. A row whose g_isUsed flag is false keeps that
            ' hidden state. For group and the x rows that follow, the picker is shown with the row
            ' whenever the input is used.
            If m_geom.g_isUsed_group = True Then
                ' Within a block the order of the four assignments has no effect, since each one
                ' sets a different control. For example, with AreAES true and g_isUsed_group true,
                ' all four group controls end Visible. With AreAES false, the last block hides
                ' cb_group again and disables lbl_group.
                lbl_group.Visibility = Windows.Visibility.Visible
                txt_group.Visibility = Windows.Visibility.Visible
                img_group.Visibility = Windows.Visibility.Visible
                cb_group.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_x = True Then
                ' g_isAES_x is never read in this method. So the x picker is Visible exactly when
                ' g_isUsed_x is true and AreAES is true.
                lbl_x.Visibility = Windows.Visibility.Visible
                txt_x.Visibility = Windows.Visibility.Visible
                img_x.Visibility = Windows.Visibility.Visible
                cb_x.Visibility = Windows.Visibility.Visible
            End If

            ' xend, xmax and xmin follow the same pattern as x, and no g_isAES flag is read for
            ' them. Each of these pickers ends Hidden whenever its g_isUsed flag is false or
            ' AreAES is false.
            If m_geom.g_isUsed_xend = True Then
                lbl_xend.Visibility = Windows.Visibility.Visible
                txt_xend.Visibility = Windows.Visibility.Visible
                img_xend.Visibility = Windows.Visibility.Visible
                cb_xend.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_xmax = True Then
                lbl_xmax.Visibility = Windows.Visibility.Visible
                txt_xmax.Visibility = Windows.Visibility.Visible
                img_xmax.Visibility = Windows.Visibility.Visible
                cb_xmax.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_xmin = True Then
                lbl_xmin.Visibility = Windows.Visibility.Visible
                txt_xmin.Visibility = Windows.Visibility.Visible
                img_xmin.Visibility = Windows.Visibility.Visible
                cb_xmin.Visibility = Windows.Visibility.Visible
            End If

            ' From this row on, the picker also needs the matching g_isAES flag, while the label,
            ' text box and image follow g_isUsed alone. So a row can offer a value entry without a
            ' column choice.
            If m_geom.g_isUsed_xintercept = True Then
                lbl_xintercept.Visibility = Windows.Visibility.Visible
                txt_xintercept.Visibility = Windows.Visibility.Visible
                img_xintercept.Visibility = Windows.Visibility.Visible
                ' The single-line If sits inside the g_isUsed block, so the picker needs both
                ' flags. With used true and AES true, all four controls are visible. With used
                ' true and AES false, the label, text box and image show with no picker. With used
                ' false, nothing shows, whatever g_isAES_xintercept holds.
                If m_geom.g_isAES_xintercept Then cb_xintercept.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_yintercept = True Then
                lbl_yintercept.Visibility = Windows.Visibility.Visible
                txt_yintercept.Visibility = Windows.Visibility.Visible
                img_yintercept.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_yintercept Then cb_yintercept.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_slope = True Then
                lbl_slope.Visibility = Windows.Visibility.Visible
                txt_slope.Visibility = Windows.Visibility.Visible
                img_slope.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_slope Then cb_slope.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_intercept = True Then
                lbl_intercept.Visibility = Windows.Visibility.Visible
                txt_intercept.Visibility = Windows.Visibility.Visible
                img_intercept.Visibility = Windows.Visibility.Visible
                ' In this method the g_isAES flags control only whether a picker is visible. A
                ' row's label, text box and image, and the list its picker receives, never depend
                ' on them.
                If m_geom.g_isAES_intercept Then cb_intercept.Visibility = Windows.Visibility.Visible
            End If

            ' Like group and the x rows above, y, yend, ymax, ymin and z show their picker
            ' whenever the row is used, with no g_isAES check.
            If m_geom.g_isUsed_y = True Then
                lbl_y.Visibility = Windows.Visibility.Visible
                txt_y.Visibility = Windows.Visibility.Visible
                img_y.Visibility = Windows.Visibility.Visible
                cb_y.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_yend = True Then
                lbl_yend.Visibility = Windows.Visibility.Visible
                txt_yend.Visibility = Windows.Visibility.Visible
                img_yend.Visibility = Windows.Visibility.Visible
                cb_yend.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_ymax = True Then
                lbl_ymax.Visibility = Windows.Visibility.Visible
                txt_ymax.Visibility = Windows.Visibility.Visible
                img_ymax.Visibility = Windows.Visibility.Visible
                cb_ymax.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_ymin = True Then
                lbl_ymin.Visibility = Windows.Visibility.Visible
                txt_ymin.Visibility = Windows.Visibility.Visible
                img_ymin.Visibility = Windows.Visibility.Visible
                cb_ymin.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_z = True Then
                lbl_z.Visibility = Windows.Visibility.Visible
                txt_z.Visibility = Windows.Visibility.Visible
                img_z.Visibility = Windows.Visibility.Visible
                cb_z.Visibility = Windows.Visibility.Visible
            End If

            ' From lower through the explode block, each picker again needs its matching g_isAES
            ' flag as well as g_isUsed.
            If m_geom.g_isUsed_lower = True Then
                lbl_lower.Visibility = Windows.Visibility.Visible
                txt_lower.Visibility = Windows.Visibility.Visible
                img_lower.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_lower Then cb_lower.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_middle = True Then
                lbl_middle.Visibility = Windows.Visibility.Visible
                txt_middle.Visibility = Windows.Visibility.Visible
                img_middle.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_middle Then cb_middle.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_upper = True Then
                lbl_upper.Visibility = Windows.Visibility.Visible
                txt_upper.Visibility = Windows.Visibility.Visible
                img_upper.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_upper Then cb_upper.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_alpha = True Then
                lbl_alpha.Visibility = Windows.Visibility.Visible
                txt_alpha.Visibility = Windows.Visibility.Visible
                img_alpha.Visibility = Windows.Visibility.Visible
                ' Take AreAES true, g_isUsed_alpha true and g_isAES_alpha false. Then lbl_alpha,
                ' txt_alpha and img_alpha end Visible and cb_alpha stays Hidden. cb_alpha still
                ' receives the column list further down, because the list assignment reads no
                ' flag.
                If m_geom.g_isAES_alpha Then cb_alpha.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_color = True Then
                lbl_color.Visibility = Windows.Visibility.Visible
                txt_color.Visibility = Windows.Visibility.Visible
                img_color.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_color Then cb_color.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_fill = True Then
                lbl_fill.Visibility = Windows.Visibility.Visible
                txt_fill.Visibility = Windows.Visibility.Visible
                img_fill.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_fill Then cb_fill.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_size = True Then
                lbl_size.Visibility = Windows.Visibility.Visible
                txt_size.Visibility = Windows.Visibility.Visible
                img_size.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_size Then cb_size.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_stroke = True Then
                lbl_stroke.Visibility = Windows.Visibility.Visible
                txt_stroke.Visibility = Windows.Visibility.Visible
                img_stroke.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_stroke Then cb_stroke.Visibility = Windows.Visibility.Visible
            End If

            ' Each flag is read once per call and turned into a Visibility value; nothing is
            ' bound. A later change to a flag on m_geom shows in the panel only after RefreshGUI
            ' runs again.
            If m_geom.g_isUsed_lineheight = True Then
                lbl_lineheight.Visibility = Windows.Visibility.Visible
                txt_lineheight.Visibility = Windows.Visibility.Visible
                img_lineheight.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_lineheight Then cb_lineheight.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_shape = True Then
                lbl_shape.Visibility = Windows.Visibility.Visible
                txt_shape.Visibility = Windows.Visibility.Visible
                img_shape.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_shape Then cb_shape.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_linetype = True Then
                lbl_linetype.Visibility = Windows.Visibility.Visible
                txt_linetype.Visibility = Windows.Visibility.Visible
                img_linetype.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_linetype Then cb_linetype.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_label = True Then
                lbl_label.Visibility = Windows.Visibility.Visible
                txt_label.Visibility = Windows.Visibility.Visible
                img_label.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_label Then cb_label.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_family = True Then
                lbl_family.Visibility = Windows.Visibility.Visible
                txt_family.Visibility = Windows.Visibility.Visible
                img_family.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_family Then cb_family.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_fontface = True Then
                lbl_fontface.Visibility = Windows.Visibility.Visible
                txt_fontface.Visibility = Windows.Visibility.Visible
                img_fontface.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_fontface Then cb_fontface.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_hjust = True Then
                lbl_hjust.Visibility = Windows.Visibility.Visible
                txt_hjust.Visibility = Windows.Visibility.Visible
                img_hjust.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_hjust Then cb_hjust.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_vjust = True Then
                lbl_vjust.Visibility = Windows.Visibility.Visible
                txt_vjust.Visibility = Windows.Visibility.Visible
                img_vjust.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_vjust Then cb_vjust.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_angle = True Then
                lbl_angle.Visibility = Windows.Visibility.Visible
                txt_angle.Visibility = Windows.Visibility.Visible
                img_angle.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_angle Then cb_angle.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_weigth = True Then
                lbl_weigth.Visibility = Windows.Visibility.Visible
                txt_weigth.Visibility = Windows.Visibility.Visible
                img_weigth.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_weigth Then cb_weigth.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_width = True Then
                lbl_width.Visibility = Windows.Visibility.Visible
                txt_width.Visibility = Windows.Visibility.Visible
                img_width.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_width Then cb_width.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_heigth = True Then
                lbl_heigth.Visibility = Windows.Visibility.Visible
                txt_heigth.Visibility = Windows.Visibility.Visible
                img_heigth.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_heigth Then cb_heigth.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_radius = True Then
                lbl_radius.Visibility = Windows.Visibility.Visible
                txt_radius.Visibility = Windows.Visibility.Visible
                img_radius.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_radius Then cb_radius.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_scale = True Then
                lbl_scale.Visibility = Windows.Visibility.Visible
                txt_scale.Visibility = Windows.Visibility.Visible
                img_scale.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_scale Then cb_scale.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_rel_min_height = True Then
                lbl_rel_min_height.Visibility = Windows.Visibility.Visible
                txt_rel_min_height.Visibility = Windows.Visibility.Visible
                img_rel_min_height.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_rel_min_height Then cb_rel_min_height.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_min_height = True Then
                lbl_min_height.Visibility = Windows.Visibility.Visible
                txt_min_height.Visibility = Windows.Visibility.Visible
                img_min_height.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_min_height Then cb_min_height.Visibility = Windows.Visibility.Visible
            End If

            ' Visual Basic names are not case-sensitive, so G_isUsed_min_width is the same member
            ' as g_isUsed_min_width.
            If m_geom.G_isUsed_min_width = True Then
                lbl_min_width.Visibility = Windows.Visibility.Visible
                txt_min_width.Visibility = Windows.Visibility.Visible
                img_min_width.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_min_width Then cb_min_width.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_area = True Then
                lbl_area.Visibility = Windows.Visibility.Visible
                txt_area.Visibility = Windows.Visibility.Visible
                img_area.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_area Then cb_area.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_subgroup = True Then
                lbl_subgroup.Visibility = Windows.Visibility.Visible
                txt_subgroup.Visibility = Windows.Visibility.Visible
                img_subgroup.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_subgroup Then cb_subgroup.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_conds = True Then
                lbl_conds.Visibility = Windows.Visibility.Visible
                txt_conds.Visibility = Windows.Visibility.Visible
                img_conds.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_conds Then cb_conds.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_x0 = True Then
                lbl_x0.Visibility = Windows.Visibility.Visible
                txt_x0.Visibility = Windows.Visibility.Visible
                img_x0.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_x0 Then cb_x0.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_y0 = True Then
                lbl_y0.Visibility = Windows.Visibility.Visible
                txt_y0.Visibility = Windows.Visibility.Visible
                img_y0.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_y0 Then cb_y0.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_r = True Then
                lbl_r.Visibility = Windows.Visibility.Visible
                txt_r.Visibility = Windows.Visibility.Visible
                img_r.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_r Then cb_r.Visibility = Windows.Visibility.Visible
            End If

            ' start and end are checked here before r0 and explode, though the reset lists put
            ' them after r0 and expand. Each block writes only its own row's controls, so the
            ' order of these blocks does not change the result.
            If m_geom.g_isUsed_start = True Then
                lbl_start.Visibility = Windows.Visibility.Visible
                txt_start.Visibility = Windows.Visibility.Visible
                img_start.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_start Then cb_start.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_end = True Then
                lbl_end.Visibility = Windows.Visibility.Visible
                txt_end.Visibility = Windows.Visibility.Visible
                img_end.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_end Then cb_end.Visibility = Windows.Visibility.Visible
            End If

            If m_geom.g_isUsed_r0 = True Then
                lbl_r0.Visibility = Windows.Visibility.Visible
                txt_r0.Visibility = Windows.Visibility.Visible
                img_r0.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_r0 Then cb_r0.Visibility = Windows.Visibility.Visible
            End If

            ' The controls named expand are driven by the explode flags.
            If m_geom.g_isUsed_explode = True Then
                ' No g_isUsed_expand or g_isAES_expand flag is read anywhere in this method. When
                ' mappings are off, cb_expand is hidden again by the last block, like every other
                ' picker.
                lbl_expand.Visibility = Windows.Visibility.Visible
                txt_expand.Visibility = Windows.Visibility.Visible
                img_expand.Visibility = Windows.Visibility.Visible
                If m_geom.g_isAES_explode Then cb_expand.Visibility = Windows.Visibility.Visible
            End If

            'define item sources of comboboxes

            cb_group.ItemsSource = Nothing
            ' Every picker's list is cleared before any refill. If no data set matches below, the
            ' pickers then show no columns left over from an earlier refresh.
            cb_x.ItemsSource = Nothing
            ' WPF rejects an ItemsSource on an ItemsControl whose Items collection was filled
            ' directly. These pickers must therefore get their entries only through ItemsSource,
            ' or these assignments throw and the catch ends the refresh.
            cb_xend.ItemsSource = Nothing
            cb_xmax.ItemsSource = Nothing
            cb_xmin.ItemsSource = Nothing
            cb_xintercept.ItemsSource = Nothing
            cb_yintercept.ItemsSource = Nothing
            cb_slope.ItemsSource = Nothing
            cb_intercept.ItemsSource = Nothing
            cb_y.ItemsSource = Nothing
            cb_yend.ItemsSource = Nothing
            cb_ymax.ItemsSource = Nothing
            cb_ymin.ItemsSource = Nothing
            cb_z.ItemsSource = Nothing
            cb_lower.ItemsSource = Nothing
            cb_middle.ItemsSource = Nothing
            cb_upper.ItemsSource = Nothing
            cb_alpha.ItemsSource = Nothing
            cb_color.ItemsSource = Nothing
            cb_fill.ItemsSource = Nothing
            cb_size.ItemsSource = Nothing
            cb_stroke.ItemsSource = Nothing
            cb_lineheight.ItemsSource = Nothing
            cb_shape.ItemsSource = Nothing
            cb_linetype.ItemsSource = Nothing
            cb_label.ItemsSource = Nothing
            cb_family.ItemsSource = Nothing
            cb_fontface.ItemsSource = Nothing
            cb_hjust.ItemsSource = Nothing
            cb_vjust.ItemsSource = Nothing
            cb_angle.ItemsSource = Nothing
            cb_weigth.ItemsSource = Nothing
            cb_width.ItemsSource = Nothing
            cb_heigth.ItemsSource = Nothing
            cb_radius.ItemsSource = Nothing
            cb_scale.ItemsSource = Nothing
            cb_rel_min_height.ItemsSource = Nothing
            cb_min_height.ItemsSource = Nothing
            cb_min_width.ItemsSource = Nothing
            cb_area.ItemsSource = Nothing
            cb_subgroup.ItemsSource = Nothing
            cb_conds.ItemsSource = Nothing
            cb_x0.ItemsSource = Nothing
            cb_y0.ItemsSource = Nothing
            cb_r.ItemsSource = Nothing
            cb_r0.ItemsSource = Nothing
            cb_expand.ItemsSource = Nothing
            cb_start.ItemsSource = Nothing
            cb_end.ItemsSource = Nothing

            ' The pickers are filled only when mappings are on. Otherwise they keep the empty
            ' lists set above and are hidden again below.
            If AreAES Then
                ' AESarray gets a value only inside a matching data set branch. Every picker
                ' assignment follows the line that builds it, so no picker is given an unassigned
                ' AESarray.
                Dim AESarray As List(Of String)

                ' In Visual Basic, comparing Nothing with "" by = gives True, so a Nothing value
                ' for Data counts the same as no data set. If obj.parent is itself Nothing,
                ' reading Data throws. The catch then ends the refresh after the visibility blocks
                ' and the clears have run, which leaves every picker empty.
                If Not obj.parent.Data = "" Then 'if data.set has been defined
                    ' te is scoped to this If block, so the layer lookup further down can declare
                    ' its own counter with the same name.
                    Dim te As Integer

                    ' Data sets are matched by exact Name, in list order.
                    For te = 0 To My.Application.lst_DataSets.Count - 1 'look for dataset

                        ' With an empty lst_DataSets the loop runs from 0 to -1 and makes no pass,
                        ' so the pickers keep their empty lists. The end value Count - 1 is taken
                        ' once, when the loop starts.
                        If My.Application.lst_DataSets.Item(te).Name = obj.parent.Data Then

                            ' A matching data set with no Columns ends the search at once. Any
                            ' later set with the same name is not checked, and the pickers keep
                            ' the empty lists set above.
                            If IsNothing(My.Application.lst_DataSets.Item(te).Columns) Then Exit For 'if columns have not been defined exit

                            ' A fresh list is built on each refresh, and the same instance is
                            ' given to every picker below, so all pickers offer identical entries.
                            ' A plain List raises no change notice, so items added to it after
                            ' assignment do not appear until ItemsSource is set again.
                            AESarray = New List(Of String) ' create a new AES array
                            ' l indexes Columns from 0, so a data set with three columns adds
                            ' Columns(0), Columns(1) and Columns(2). With zero columns the loop
                            ' makes no pass, and the list holds only the computed variables.
                            Dim l As Integer
                            ' Columns are added in the data set's own order, which becomes the
                            ' order shown in the pickers.
                            For l = 0 To My.Application.lst_DataSets.Item(te).Columns.Count - 1 'fill it with the coluns of the data set
                                AESarray.Add(My.Application.lst_DataSets.Item(te).Columns(l))
                            Next
                            ' Computed variables are added after the data set's columns, with no
                            ' check for repeats. For example, columns a, b and computed variables
                            ' b, c give the list a, b, b, c. If ComputedVariables is null,
                            ' AddRange throws before any picker receives this list, and the catch
                            ' below ends the whole refresh.
                            AESarray.AddRange(obj.ComputedVariables) 'add to it the 'computed variables'

                            'refer it to every single combobox
                            cb_group.ItemsSource = AESarray
                            ' Assignment checks no g_isUsed or g_isAES flag, so the pickers hidden
                            ' above receive the list too. What a picker shows and whether it is
                            ' visible are decided separately.
                            cb_x.ItemsSource = AESarray
                            cb_xend.ItemsSource = AESarray
                            cb_xmax.ItemsSource = AESarray
                            cb_xmin.ItemsSource = AESarray
                            cb_xintercept.ItemsSource = AESarray
                            cb_yintercept.ItemsSource = AESarray
                            cb_slope.ItemsSource = AESarray
                            cb_intercept.ItemsSource = AESarray
                            cb_y.ItemsSource = AESarray
                            cb_yend.ItemsSource = AESarray
                            cb_ymax.ItemsSource = AESarray
                            cb_ymin.ItemsSource = AESarray
                            cb_z.ItemsSource = AESarray
                            cb_lower.ItemsSource = AESarray
                            cb_middle.ItemsSource = AESarray
                            cb_upper.ItemsSource = AESarray
                            cb_alpha.ItemsSource = AESarray
                            cb_color.ItemsSource = AESarray
                            cb_fill.ItemsSource = AESarray
                            cb_size.ItemsSource = AESarray
                            cb_stroke.ItemsSource = AESarray
                            cb_lineheight.ItemsSource = AESarray
                            cb_shape.ItemsSource = AESarray
                            cb_linetype.ItemsSource = AESarray
                            cb_label.ItemsSource = AESarray
                            cb_family.ItemsSource = AESarray
                            cb_fontface.ItemsSource = AESarray
                            cb_hjust.ItemsSource = AESarray
                            cb_vjust.ItemsSource = AESarray
                            cb_angle.ItemsSource = AESarray
                            cb_weigth.ItemsSource = AESarray
                            cb_width.ItemsSource = AESarray
                            cb_heigth.ItemsSource = AESarray
                            cb_radius.ItemsSource = AESarray
                            cb_scale.ItemsSource = AESarray
                            cb_rel_min_height.ItemsSource = AESarray
                            cb_min_height.ItemsSource = AESarray
                            cb_min_width.ItemsSource = AESarray
                            cb_area.ItemsSource = AESarray
                            cb_subgroup.ItemsSource = AESarray
                            cb_conds.ItemsSource = AESarray
                            cb_x0.ItemsSource = AESarray
                            cb_y0.ItemsSource = AESarray
                            cb_r.ItemsSource = AESarray
                            cb_r0.ItemsSource = AESarray
                            cb_expand.ItemsSource = AESarray
                            cb_start.ItemsSource = AESarray
                            ' The list here and the list in the layer branch name the same
                            ' pickers. If a picker were left out of one list, it would show a
                            ' different data set's columns from its neighbours whenever both data
                            ' sets are found.
                            cb_end.ItemsSource = AESarray

                            ' Only the first data set with this name is used.
                            Exit For
                        End If
                    Next
                End If

                ' The layer's own data set is looked up after the parent's, so when both are named
                ' and found, the layer's column list replaces the parent's in every picker. When
                ' the layer's name matches no data set, or that set has no columns, the parent's
                ' list stays in place.
                If Not obj.Data = "" Then 'if data.set has been defined
                    ' Say the parent's Data names d1 with columns a and b, the layer's Data names
                    ' d2 with column c, and the computed variables are k. After the parent branch
                    ' every picker lists a, b, k. After this branch every picker lists c, k. If d2
                    ' were not in lst_DataSets, the pickers would keep a, b, k.
                    Dim te As Integer

                    ' This search runs whether or not the parent lookup found a data set. With an
                    ' empty lst_DataSets it makes no pass.
                    For te = 0 To My.Application.lst_DataSets.Count - 1 'look for dataset

                        ' A layer that names the same data set as its parent builds a second list
                        ' with the same contents, so the pickers end with the same entries the
                        ' parent branch gave them.
                        If My.Application.lst_DataSets.Item(te).Name = obj.Data Then

                            ' Stopping here leaves the parent's list, if one was assigned, in
                            ' every picker.
                            If IsNothing(My.Application.lst_DataSets.Item(te).Columns) Then Exit For 'if columns have not been defined exit

                            ' The pickers are reassigned to this new instance below. Once this
                            ' branch completes, the parent's list, if one was built, is no longer
                            ' any picker's ItemsSource.
                            AESarray = New List(Of String) ' create a new AES array
                            Dim l As Integer
                            For l = 0 To My.Application.lst_DataSets.Item(te).Columns.Count - 1 'fill it with the coluns of the data set
                                AESarray.Add(My.Application.lst_DataSets.Item(te).Columns(l))
                            Next
                            ' Both branches add the same obj.ComputedVariables. If it is Nothing
                            ' and the parent branch reached its own AddRange, that call has
                            ' already thrown. So when this call throws, the parent branch built no
                            ' list, and every picker is still empty when the message appears.
                            AESarray.AddRange(obj.ComputedVariables) 'add to it the 'computed variables'

                            'refer it to every single combobox
                            cb_group.ItemsSource = AESarray
                            ' From here to cb_end each picker is pointed at the layer's list, in
                            ' the same order as the parent branch.
                            cb_x.ItemsSource = AESarray
                            cb_xend.ItemsSource = AESarray
                            cb_xmax.ItemsSource = AESarray
                            cb_xmin.ItemsSource = AESarray
                            cb_xintercept.ItemsSource = AESarray
                            cb_yintercept.ItemsSource = AESarray
                            cb_slope.ItemsSource = AESarray
                            cb_intercept.ItemsSource = AESarray
                            cb_y.ItemsSource = AESarray
                            cb_yend.ItemsSource = AESarray
                            cb_ymax.ItemsSource = AESarray
                            cb_ymin.ItemsSource = AESarray
                            cb_z.ItemsSource = AESarray
                            cb_lower.ItemsSource = AESarray
                            cb_middle.ItemsSource = AESarray
                            cb_upper.ItemsSource = AESarray
                            cb_alpha.ItemsSource = AESarray
                            cb_color.ItemsSource = AESarray
                            cb_fill.ItemsSource = AESarray
                            cb_size.ItemsSource = AESarray
                            cb_stroke.ItemsSource = AESarray
                            cb_lineheight.ItemsSource = AESarray
                            cb_shape.ItemsSource = AESarray
                            cb_linetype.ItemsSource = AESarray
                            cb_label.ItemsSource = AESarray
                            cb_family.ItemsSource = AESarray
                            cb_fontface.ItemsSource = AESarray
                            cb_hjust.ItemsSource = AESarray
                            cb_vjust.ItemsSource = AESarray
                            cb_angle.ItemsSource = AESarray
                            cb_weigth.ItemsSource = AESarray
                            cb_width.ItemsSource = AESarray
                            cb_heigth.ItemsSource = AESarray
                            cb_radius.ItemsSource = AESarray
                            cb_scale.ItemsSource = AESarray
                            cb_rel_min_height.ItemsSource = AESarray
                            cb_min_height.ItemsSource = AESarray
                            cb_min_width.ItemsSource = AESarray
                            cb_area.ItemsSource = AESarray
                            cb_subgroup.ItemsSource = AESarray
                            cb_conds.ItemsSource = AESarray
                            cb_x0.ItemsSource = AESarray
                            cb_y0.ItemsSource = AESarray
                            cb_r.ItemsSource = AESarray
                            cb_r0.ItemsSource = AESarray
                            cb_expand.ItemsSource = AESarray
                            cb_start.ItemsSource = AESarray
                            cb_end.ItemsSource = AESarray

                            ' Only the first data set with this name is used.
                            Exit For
                        End If
                    Next
                End If
            End If

            ' This block must come after the visibility blocks above. It hides every picker again,
            ' overriding any picker shown for a g_isAES flag, so no column can be picked while
            ' mappings are off. Each text box is stretched over two grid columns to take the space
            ' its picker would use. Each label stays visible but is disabled.
            If Not AreAES Then 'if no aes is selected
                ' Take mappings off, with g_isUsed_alpha and g_isAES_alpha both true. The alpha
                ' block earlier made cb_alpha Visible, and here it is hidden again. lbl_alpha
                ' stays Visible but is disabled, and txt_alpha spans two columns. The lists were
                ' cleared above and stay empty, since they are filled only when AreAES is true.
                lbl_alpha.IsEnabled = False
                cb_alpha.Visibility = Windows.Visibility.Hidden
                ' Grid.SetColumnSpan sets the attached Grid.ColumnSpan value on the text box. It
                ' has an effect only while the box sits in a Grid, where it widens the box from
                ' its own column into the next one.
                Grid.SetColumnSpan(txt_alpha, 2)
                ' The rows up to z follow the alphabetical order of their suffixes rather than the
                ' order of the visibility blocks. Each group of three lines touches only one row,
                ' so the order has no effect.
                lbl_angle.IsEnabled = False
                cb_angle.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_angle, 2)
                lbl_color.IsEnabled = False
                cb_color.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_color, 2)
                lbl_family.IsEnabled = False
                cb_family.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_family, 2)
                lbl_fill.IsEnabled = False
                cb_fill.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_fill, 2)
                lbl_fontface.IsEnabled = False
                cb_fontface.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_fontface, 2)
                ' Rows the layer type does not use are changed here too. A hidden label becomes
                ' disabled and a hidden text box gets the wider span, and both remain when a later
                ' refresh shows that row, because the reset above touches only Visibility.
                lbl_group.IsEnabled = False
                cb_group.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_group, 2)
                lbl_heigth.IsEnabled = False
                cb_heigth.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_heigth, 2)
                lbl_hjust.IsEnabled = False
                cb_hjust.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_hjust, 2)
                lbl_intercept.IsEnabled = False
                cb_intercept.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_intercept, 2)
                lbl_label.IsEnabled = False
                cb_label.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_label, 2)
                lbl_lineheight.IsEnabled = False
                cb_lineheight.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_lineheight, 2)
                lbl_linetype.IsEnabled = False
                cb_linetype.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_linetype, 2)
                lbl_lower.IsEnabled = False
                cb_lower.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_lower, 2)
                lbl_middle.IsEnabled = False
                cb_middle.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_middle, 2)
                lbl_radius.IsEnabled = False
                cb_radius.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_radius, 2)
                lbl_shape.IsEnabled = False
                cb_shape.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_shape, 2)
                lbl_size.IsEnabled = False
                cb_size.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_size, 2)
                lbl_slope.IsEnabled = False
                cb_slope.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_slope, 2)
                lbl_stroke.IsEnabled = False
                cb_stroke.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_stroke, 2)
                lbl_upper.IsEnabled = False
                cb_upper.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_upper, 2)
                lbl_vjust.IsEnabled = False
                cb_vjust.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_vjust, 2)
                lbl_weigth.IsEnabled = False
                cb_weigth.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_weigth, 2)
                lbl_width.IsEnabled = False
                cb_width.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_width, 2)
                lbl_x.IsEnabled = False
                cb_x.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_x, 2)
                lbl_xend.IsEnabled = False
                cb_xend.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_xend, 2)
                lbl_xintercept.IsEnabled = False
                cb_xintercept.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_xintercept, 2)
                lbl_xmax.IsEnabled = False
                cb_xmax.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_xmax, 2)
                lbl_xmin.IsEnabled = False
                cb_xmin.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_xmin, 2)
                lbl_y.IsEnabled = False
                cb_y.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_y, 2)
                lbl_yend.IsEnabled = False
                cb_yend.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_yend, 2)
                lbl_yintercept.IsEnabled = False
                cb_yintercept.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_yintercept, 2)
                lbl_ymax.IsEnabled = False
                cb_ymax.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_ymax, 2)
                lbl_ymin.IsEnabled = False
                cb_ymin.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_ymin, 2)
                lbl_z.IsEnabled = False
                cb_z.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_z, 2)
                ' From scale onward, the rows here follow the same order as the visibility blocks
                ' above.
                lbl_scale.IsEnabled = False
                cb_scale.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_scale, 2)
                lbl_rel_min_height.IsEnabled = False
                cb_rel_min_height.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_rel_min_height, 2)
                lbl_min_height.IsEnabled = False
                cb_min_height.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_min_height, 2)
                lbl_min_width.IsEnabled = False
                cb_min_width.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_min_width, 2)
                lbl_area.IsEnabled = False
                cb_area.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_area, 2)
                lbl_subgroup.IsEnabled = False
                cb_subgroup.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_subgroup, 2)
                lbl_conds.IsEnabled = False
                cb_conds.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_conds, 2)
                lbl_x0.IsEnabled = False
                cb_x0.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_x0, 2)
                lbl_y0.IsEnabled = False
                cb_y0.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_y0, 2)
                lbl_r.IsEnabled = False
                cb_r.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_r, 2)
                lbl_start.IsEnabled = False
                cb_start.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_start, 2)
                lbl_end.IsEnabled = False
                cb_end.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_end, 2)
                lbl_r0.IsEnabled = False
                cb_r0.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_r0, 2)
                ' Like every other picker, cb_expand can become visible again only in a refresh
                ' where AreAES is true, and then only through g_isAES_explode.
                lbl_expand.IsEnabled = False
                cb_expand.Visibility = Windows.Visibility.Hidden
                Grid.SetColumnSpan(txt_expand, 2)
            End If

        Catch ex As Exception
            ' Only the exception's message text is shown, in a modal box, so this call returns
            ' only after OK is pressed. The exception is not rethrown, so callers of RefreshGUI
            ' see a normal return even when a step failed.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
End Class
