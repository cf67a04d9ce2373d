' Turns a geometry name into a set of boolean flags on the shared fields of the class, one flag
' per input that name accepts. Assigning Name clears every flag, switches on a fixed subset for
' the recognized name, and then forces x, y, ymin, ymax, z and group back off when the matching
' is_..._Applied field is True. The is_..._Applied fields are read only while Name is being
' assigned, so they must be set before Name is assigned. Code that reads the flags sees them
' consistent only with the last assignment. A name matching no case, including Nothing, leaves
' every flag False.
Partial Public Class DataClass

    Partial Public Class stat_geom

        ''' <summary>
        ''' All of the flag computation happens in the setter, so the flags change only when Name is
        ''' assigned; assigning the same name again is the only way to make later changes to the
        ''' is_..._Applied fields take effect.
        ''' </summary>
        Public Property Name As String
            Set(value As String)

                ' The name is stored before the Select Case because the Select Case reads m_Name
                ' rather than value; Get returns this exact string with no normalizing.
                m_Name = value

                ' Every flag is cleared first so nothing from a previous name survives; switching
                ' from "boxplot" to "line" would otherwise leave lower, middle, upper and weigth
                ' True.
                g_isUsed_group = False
                g_isUsed_x = False
                g_isUsed_y = False
                g_isUsed_x0 = False
                g_isUsed_y0 = False
                ' The r, explode, r0, start and end flags are switched on only by "circle", "arc"
                ' and "arc_bar", which place shapes by x0/y0/r instead of x/y.
                g_isUsed_r = False
                g_isUsed_explode = False
                g_isUsed_r0 = False
                g_isUsed_start = False
                g_isUsed_end = False
                g_isUsed_xend = False
                g_isUsed_xmax = False
                g_isUsed_xmin = False
                g_isUsed_xintercept = False
                g_isUsed_yintercept = False
                g_isUsed_slope = False
                g_isUsed_intercept = False
                g_isUsed_y = False
                g_isUsed_yend = False
                g_isUsed_ymax = False
                g_isUsed_ymin = False
                g_isUsed_z = False
                g_isUsed_lower = False
                g_isUsed_middle = False
                g_isUsed_upper = False

                ' The second reset block covers appearance flags; shape, linetype, label and font
                ' flags follow, and every flag the Select Case can set is reset somewhere above
                ' it.
                g_isUsed_alpha = False
                g_isUsed_color = False
                g_isUsed_fill = False
                g_isUsed_size = False
                g_isUsed_stroke = False
                g_isUsed_lineheight = False

                g_isUsed_shape = False
                g_isUsed_linetype = False

                g_isUsed_label = False
                g_isUsed_family = False
                g_isUsed_fontface = False
                g_isUsed_hjust = False
                g_isUsed_vjust = False

                ' The names weigth and heigth are used as they stand; any code reading these flags
                ' must use the same spelling.
                g_isUsed_angle = False
                g_isUsed_weigth = False
                g_isUsed_width = False
                g_isUsed_heigth = False
                g_isUsed_radius = False

                g_isUsed_conds = False

                g_isUsed_rel_min_height = False
                g_isUsed_scale = False

                ' Visual Basic identifiers are case-insensitive, so G_isUsed_min_width here and in
                ' the "vridgeline" case is the same field as g_isUsed_min_width.
                G_isUsed_min_width = False
                g_isUsed_min_height = False

                g_isUsed_area = False
                g_isUsed_subgroup = False

                ' String cases follow the file's Option Compare setting; under the default Binary
                ' comparison "Point" matches nothing. An unmatched name, or Nothing, which
                ' compares equal to an empty string, leaves all flags False.
                Select Case m_Name
                    Case "voronoi_tile"
                        ' Each case only adds True values to the cleared state; no case turns a
                        ' flag off, so the order of assignments inside a line does not matter.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_alpha = True : g_isUsed_linetype = True
                        g_isUsed_size = True
                    Case "mark_rect"
                        ' "mark_rect", "mark_ellipsis" and "mark_circle" switch on the same eight
                        ' flags, so a change to one of them has to be copied to the other two to
                        ' keep them alike.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_group = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "mark_ellipsis"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_group = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "mark_circle"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_group = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "delaunay_tile"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_alpha = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "sina"
                        ' "sina" sets the same nine flags as "point", "lollipop" and "count": x,
                        ' y, group, alpha, color, fill, shape, size and stroke.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_size = True : g_isUsed_alpha = True : g_isUsed_shape = True : g_isUsed_stroke = True
                    Case "circle"
                        ' "circle" uses x0, y0 and r instead of x and y, so is_X_Applied and
                        ' is_Y_Applied have no effect on its position flags; only is_group_applied
                        ' can change its result.
                        g_isUsed_x0 = True : g_isUsed_y0 = True : g_isUsed_r = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "bezier"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "link"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_xend = True : g_isUsed_yend = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "link2"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "bspline"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "bspline_closed"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "arc"
                        ' "arc" adds start and end but has no fill; "arc_bar" below is the same
                        ' set plus r0, explode and fill.
                        g_isUsed_x0 = True : g_isUsed_y0 = True : g_isUsed_r = True : g_isUsed_start = True : g_isUsed_end = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "arc_bar"
                        g_isUsed_x0 = True : g_isUsed_y0 = True : g_isUsed_r = True : g_isUsed_explode = True : g_isUsed_r0 = True : g_isUsed_start = True : g_isUsed_end = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_alpha = True
                    Case "blank"
                        ' "blank" sets only x, y and group; if is_X_Applied, is_Y_Applied and
                        ' is_group_applied are all True, it ends with no flags set.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True
                    Case "horizon"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_alpha = True : g_isUsed_group = True : g_isUsed_fill = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "point"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_shape = True : g_isUsed_size = True : g_isUsed_stroke = True
                    Case "xspline"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_group = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "stepribbon"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_ymin = True : g_isUsed_ymax = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_group = True
                    Case "ash"
                        g_isUsed_x = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_group = True
                    Case "bkde2d"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_group = True
                    Case "bkde"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_group = True
                    Case "encircle"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "lollipop"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_group = True : g_isUsed_shape = True : g_isUsed_size = True : g_isUsed_stroke = True
                    Case "dumbbell"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_xend = True : g_isUsed_yend = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_group = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "mosaic"
                        ' "mosaic" uses conds and weigth with x but never y, so is_Y_Applied
                        ' cannot change it.
                        g_isUsed_x = True : g_isUsed_conds = True : g_isUsed_weigth = True : g_isUsed_fill = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "treemap"
                        ' The treemap names use area and subgroup instead of any x/y flag. Plain
                        ' "treemap" has fill but no size, while "treemap_subgroup_border" has size
                        ' but no fill.
                        g_isUsed_area = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_subgroup = True
                    Case "treemap_subgroup_border"
                        g_isUsed_area = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_linetype = True : g_isUsed_subgroup = True
                    Case "treemap_subgroup_text"
                        ' "treemap_subgroup_text" and "treemap_text" set identical flags, nine
                        ' each, including the label and font flags.
                        g_isUsed_area = True : g_isUsed_label = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_angle = True : g_isUsed_subgroup = True
                    Case "treemap_text"
                        g_isUsed_area = True : g_isUsed_label = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_size = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_angle = True : g_isUsed_subgroup = True
                    Case "fit_text"
                        ' "fit_text" sets the largest set here, 16 flags. It switches on both
                        ' point and range positions (x with xmin/xmax, y with ymin/ymax), so
                        ' is_Ymin_Applied and is_Ymax_Applied can each remove one flag from it.
                        g_isUsed_label = True : g_isUsed_x = True : g_isUsed_xmin = True : g_isUsed_xmax = True : g_isUsed_width = True : g_isUsed_y = True : g_isUsed_ymin = True : g_isUsed_ymax = True : g_isUsed_heigth = True : g_isUsed_alpha = True : g_isUsed_angle = True : g_isUsed_color = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_lineheight = True : g_isUsed_size = True
                    Case "density_ridges"
                        ' The three density_ridges variants set identical ten-flag sets, with
                        ' scale and rel_min_height as their extra inputs.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_scale = True : g_isUsed_rel_min_height = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "density_ridges_gradient"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_scale = True : g_isUsed_rel_min_height = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "density_ridges2"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_scale = True : g_isUsed_rel_min_height = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "ridgeline"
                        ' "ridgeline" and "ridgeline_gradient" pair heigth with min_height, while
                        ' "vridgeline" pairs width with min_width instead; the three are otherwise
                        ' the same.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_heigth = True : g_isUsed_scale = True : g_isUsed_min_height = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "vridgeline"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_width = True : g_isUsed_scale = True : G_isUsed_min_width = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "ridgeline_gradient"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_heigth = True : g_isUsed_scale = True : g_isUsed_min_height = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "line"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "bar"
                        ' "bar", "histogram" and "freqpoly" set x without y and add weigth; all
                        ' three include fill.
                        g_isUsed_x = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "area"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "text"
                        ' "text" and "text_repel" set the same 13 flags; "label" and "label_repel"
                        ' set those 13 plus fill.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_label = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_angle = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_hjust = True : g_isUsed_vjust = True : g_isUsed_lineheight = True : g_isUsed_size = True
                    Case "text_repel"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_label = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_angle = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_hjust = True : g_isUsed_vjust = True : g_isUsed_lineheight = True : g_isUsed_size = True
                    Case "polygon"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "abline"
                        ' "abline" uses slope and intercept and sets none of x, y or group, so
                        ' none of the is_..._Applied checks can change it.
                        g_isUsed_slope = True : g_isUsed_intercept = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "bin_2d"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "boxplot"
                        ' "boxplot" is the only case that sets lower, middle and upper. With
                        ' is_Ymin_Applied True, its 14 flags drop to 13 because ymin is cleared.
                        g_isUsed_ymax = True : g_isUsed_ymin = True : g_isUsed_lower = True : g_isUsed_middle = True : g_isUsed_upper = True : g_isUsed_x = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_shape = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "contour"
                        ' "contour" is the only case that sets z, so is_Z_applied has an effect
                        ' only when Name is "contour".
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_z = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "crossbar"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_ymax = True : g_isUsed_ymin = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_width = True
                    Case "density"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "density_2d"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "dotplot"
                        ' "dotplot" sets six flags and, unlike most cases, has neither size nor
                        ' linetype.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True
                    Case "errorbar"
                        g_isUsed_x = True : g_isUsed_ymax = True : g_isUsed_ymin = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_width = True
                    Case "errorbarh"
                        ' "errorbarh" is the horizontal form: xmin/xmax with heigth, where
                        ' "errorbar" above uses ymin/ymax with width.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_xmax = True : g_isUsed_xmin = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_heigth = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "freqpoly"
                        g_isUsed_x = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "hex"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_size = True
                    Case "histogram"
                        g_isUsed_x = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "hline"
                        ' "hline" depends on yintercept and "vline" on xintercept; neither sets x
                        ' or y, so only is_group_applied can change their results.
                        g_isUsed_yintercept = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "linerange"
                        g_isUsed_x = True : g_isUsed_ymax = True : g_isUsed_ymin = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "map"
                        ' "map" sets no position flag at all; its six flags are group and the
                        ' appearance flags.
                        g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_group = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "path"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "pointrange"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_ymax = True : g_isUsed_ymin = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "quantile"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "raster"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "rect"
                        ' "rect" places shapes by xmin, xmax, ymin and ymax only; is_Ymin_Applied
                        ' and is_Ymax_Applied can clear two of its ten flags, while is_X_Applied
                        ' changes nothing.
                        g_isUsed_xmin = True : g_isUsed_xmax = True : g_isUsed_ymin = True : g_isUsed_ymax = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "ribbon"
                        g_isUsed_x = True : g_isUsed_ymin = True : g_isUsed_ymax = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "rug"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "segment"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_xend = True : g_isUsed_yend = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "smooth"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "step"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "tile"
                        ' "tile" sets width and heigth along with x and y, while "raster" above
                        ' sets the same position flags without those two.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_width = True : g_isUsed_heigth = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "violin"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_linetype = True : g_isUsed_size = True : g_isUsed_weigth = True
                    Case "vline"
                        g_isUsed_xintercept = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "count"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_shape = True : g_isUsed_size = True : g_isUsed_stroke = True
                    Case "curve"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_xend = True : g_isUsed_yend = True : g_isUsed_group = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                    Case "label"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_label = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_angle = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_hjust = True : g_isUsed_vjust = True : g_isUsed_lineheight = True : g_isUsed_size = True
                    Case "label_repel"
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_label = True : g_isUsed_alpha = True : g_isUsed_color = True : g_isUsed_fill = True : g_isUsed_angle = True : g_isUsed_family = True : g_isUsed_fontface = True : g_isUsed_hjust = True : g_isUsed_vjust = True : g_isUsed_lineheight = True : g_isUsed_size = True
                    Case "spoke"
                        ' "spoke" pairs angle with radius and, unlike most line-drawing cases,
                        ' sets neither alpha nor fill.
                        g_isUsed_x = True : g_isUsed_y = True : g_isUsed_group = True : g_isUsed_angle = True : g_isUsed_radius = True : g_isUsed_color = True : g_isUsed_linetype = True : g_isUsed_size = True
                End Select

                ' These checks run after the table, so an applied flag always wins over what the
                ' name switched on. For example, Name = "line" with is_group_applied True gives x,
                ' y, alpha, color, linetype and size, and leaves group False. These checks only
                ' ever set False, so they cannot switch on a flag that the name did not set.
                If is_X_Applied Then g_isUsed_x = False
                If is_Y_Applied Then g_isUsed_y = False
                ' Only nine names set ymin or ymax: stepribbon, fit_text, boxplot, crossbar,
                ' errorbar, linerange, pointrange, rect and ribbon. For every other name these two
                ' checks leave the flags as they were.
                If is_Ymin_Applied Then g_isUsed_ymin = False
                If is_Ymax_Applied Then g_isUsed_ymax = False
                ' Since only "contour" sets z, this check clears a flag only for that name; for
                ' any other name z is already False.
                If is_Z_applied Then g_isUsed_z = False
                ' The group check affects most names; only abline, mosaic, fit_text, arc, arc_bar,
                ' spoke and the treemap cases never set group.
                If is_group_applied Then g_isUsed_group = False


            End Set
            Get
                ' Reading Name returns the stored string without recomputing any flag, so it does
                ' not reflect later changes to the is_..._Applied fields.
                Return m_Name
            End Get
        End Property

    End Class


End Class
