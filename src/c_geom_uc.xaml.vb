' Fills the geom editor control from its m_geom object the first time the control is loaded. The
' Loaded handler builds a sorted list of geom type names for cb_Geom and selects the current one.
' It then copies each value of m_geom into its input: plain text boxes take the value through
' Text, while composite inputs get it in their inner txt_T box and also receive m_geom through
' Obj. Next, each g_isAES_ flag decides whether the matching cb_ selector is shown and the input
' is tinted, and most flags also set a lbl_ toggle. RefreshGUI runs last, and FirstLoad is cleared
' only after every earlier step has succeeded, so a failed pass runs again on a later Loaded
' event.
Imports Norvetix.Geoms
Imports System.IO
Imports System.Windows
Imports System.Windows.Media

Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' WPF can raise Loaded more than once for the same control, for example when it is removed
    ''' from the visual tree and added back. The FirstLoad test limits the fill to one successful
    ''' pass, so later loads leave the inputs as they are instead of refilling them from m_geom.
    ''' </summary>
    Private Sub c_geom_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Any exception in the block is caught and dropped without a message. Because FirstLoad is
        ' cleared only at the very end, a failure part way through leaves some inputs filled, the
        ' rest untouched, and FirstLoad still True.
        Try
            If FirstLoad Then

                ' A fresh list is built on each pass and handed to cb_Geom as its item source. The
                ' order of the Add calls has no effect on what the user sees, because the Sort
                ' below reorders everything.
                Dim lst_tip_geoma As New List(Of String)

                ' An entry must equal m_geom.Name exactly, including case and underscores, for the
                ' selection below to find it. An entry added twice would appear twice in the combo
                ' box.
                lst_tip_geoma.Add("abline")
                lst_tip_geoma.Add("area")
                lst_tip_geoma.Add("bar")
                lst_tip_geoma.Add("bin_2d")
                lst_tip_geoma.Add("blank")
                lst_tip_geoma.Add("boxplot")
                lst_tip_geoma.Add("contour")
                lst_tip_geoma.Add("count")
                lst_tip_geoma.Add("crossbar")
                lst_tip_geoma.Add("curve")
                lst_tip_geoma.Add("density")
                lst_tip_geoma.Add("density_2d")
                lst_tip_geoma.Add("dotplot")
                lst_tip_geoma.Add("errorbar")
                lst_tip_geoma.Add("errorbarh")
                lst_tip_geoma.Add("freqpoly")
                lst_tip_geoma.Add("hex")
                lst_tip_geoma.Add("histogram")
                lst_tip_geoma.Add("hline")
                lst_tip_geoma.Add("label")
                lst_tip_geoma.Add("line")
                lst_tip_geoma.Add("linerange")
                lst_tip_geoma.Add("map")
                lst_tip_geoma.Add("path")
                lst_tip_geoma.Add("point")
                lst_tip_geoma.Add("pointrange")
                lst_tip_geoma.Add("polygon")
                lst_tip_geoma.Add("quantile")
                lst_tip_geoma.Add("raster")
                lst_tip_geoma.Add("rect")
                lst_tip_geoma.Add("ribbon")
                lst_tip_geoma.Add("rug")
                lst_tip_geoma.Add("segment")
                lst_tip_geoma.Add("smooth")
                lst_tip_geoma.Add("spoke")
                lst_tip_geoma.Add("step")
                lst_tip_geoma.Add("text")
                lst_tip_geoma.Add("tile")
                lst_tip_geoma.Add("violin")
                lst_tip_geoma.Add("vline")
                lst_tip_geoma.Add("mosaic")
                lst_tip_geoma.Add("text_repel")
                lst_tip_geoma.Add("label_repel")
                lst_tip_geoma.Add("density_ridges")
                lst_tip_geoma.Add("density_ridges_gradient")
                lst_tip_geoma.Add("density_ridges2")
                lst_tip_geoma.Add("ridgeline")
                lst_tip_geoma.Add("vridgeline")
                lst_tip_geoma.Add("ridgeline_gradient")
                lst_tip_geoma.Add("fit_text")
                lst_tip_geoma.Add("treemap")
                lst_tip_geoma.Add("treemap_text")
                lst_tip_geoma.Add("treemap_subgroup_border")
                lst_tip_geoma.Add("treemap_subgroup_text")
                lst_tip_geoma.Add("encircle")
                lst_tip_geoma.Add("lollipop")
                lst_tip_geoma.Add("dumbbell")
                lst_tip_geoma.Add("xspline")
                lst_tip_geoma.Add("bkde")
                lst_tip_geoma.Add("bkde2d")
                lst_tip_geoma.Add("horizon")
                lst_tip_geoma.Add("arc")
                lst_tip_geoma.Add("arc_bar")

                ' These entries come after the main block in the code, but the Sort still places
                ' them among the others alphabetically. For example, "bezier" lands between "bar"
                ' and "bin_2d".
                lst_tip_geoma.Add("bezier")
                lst_tip_geoma.Add("bspline")
                lst_tip_geoma.Add("bspline_closed")
                lst_tip_geoma.Add("circle")
                lst_tip_geoma.Add("sina")
                lst_tip_geoma.Add("voronoi_tile")
                lst_tip_geoma.Add("delaunay_tile")
                lst_tip_geoma.Add("delvor_summary")

                ' List.Sort with no comparer uses the default culture-aware string comparison. So
                ' "violin" comes before "vline", "vline" before "voronoi_tile" and "vridgeline" (i
                ' < l < o < r), and "xspline" ends up last.
                lst_tip_geoma.Sort()

                ' ItemsSource is assigned before SelectedItem so that the name being selected is
                ' already among the items when the selection is set.
                cb_Geom.ItemsSource = lst_tip_geoma

                ' Only a name that is present in the sorted list can become the selection.
                cb_Geom.SelectedItem = m_geom.Name

                ' Plain TextBox inputs take their m_geom value directly through Text. Nothing in
                ' this handler links them back to m_geom, so these lines only set what is shown at
                ' load.
                txt_group.Text = m_geom.group
                txt_x.Text = m_geom.x
                txt_xend.Text = m_geom.xend
                txt_xmax.Text = m_geom.xmax
                txt_xmin.Text = m_geom.xmin
                txt_xintercept.Text = m_geom.xintercept
                txt_yintercept.Text = m_geom.yintercept
                txt_slope.Text = m_geom.slope
                txt_intercept.Text = m_geom.intercept
                txt_y.Text = m_geom.y
                txt_yend.Text = m_geom.yend
                txt_ymax.Text = m_geom.ymax
                txt_ymin.Text = m_geom.ymin
                txt_z.Text = m_geom.z
                txt_lower.Text = m_geom.lower
                txt_middle.Text = m_geom.middle
                txt_upper.Text = m_geom.upper

                ' Composite inputs are filled in two steps: the value goes into the inner txt_T
                ' box, and m_geom is handed over through Obj. The same pattern repeats for colour,
                ' fill, size, stroke, shape, linetype, label, family, fontface, hjust, vjust,
                ' weigth, width and heigth.
                txt_alpha.txt_T.Text = m_geom.alpha
                txt_alpha.Obj = m_geom

                ' The member is spelled colour on m_geom, while the input, its toggle and its flag
                ' use color (txt_color, lbl_color, g_isAES_color).
                txt_color.txt_T.Text = m_geom.colour
                txt_color.Obj = m_geom

                txt_fill.txt_T.Text = m_geom.fill
                txt_fill.Obj = m_geom

                txt_size.txt_T.Text = m_geom.size
                txt_size.Obj = m_geom

                txt_stroke.txt_T.Text = m_geom.stroke
                txt_stroke.Obj = m_geom

                ' lineheight sits among the composite inputs but is a plain box: only Text is set
                ' and no Obj is assigned. The same holds for angle and radius further down.
                txt_lineheight.Text = m_geom.lineheight

                txt_shape.txt_T.Text = m_geom.shape
                txt_shape.Obj = m_geom

                txt_linetype.txt_T.Text = m_geom.linetype
                txt_linetype.Obj = m_geom

                txt_label.txt_T.Text = m_geom.label
                txt_label.Obj = m_geom

                txt_family.txt_T.Text = m_geom.family
                txt_family.Obj = m_geom

                txt_fontface.txt_T.Text = m_geom.fontface
                txt_fontface.Obj = m_geom

                txt_hjust.txt_T.Text = m_geom.hjust
                txt_hjust.Obj = m_geom

                txt_vjust.txt_T.Text = m_geom.vjust
                txt_vjust.Obj = m_geom

                txt_angle.Text = m_geom.angle

                ' weigth and heigth are spelled this way both on the controls and on m_geom, so
                ' renaming either side also means changing these lines and the matching flag
                ' blocks.
                txt_weigth.txt_T.Text = m_geom.weigth
                txt_weigth.Obj = m_geom

                txt_width.txt_T.Text = m_geom.width
                txt_width.Obj = m_geom

                txt_heigth.txt_T.Text = m_geom.heigth
                txt_heigth.Obj = m_geom

                txt_radius.Text = m_geom.radius

                ' mode is assigned only for txt_family, after its text and Obj are already set; no
                ' other composite input gets a mode in this handler.
                txt_family.mode = "family"

                txt_scale.Text = m_geom.scale

                txt_rel_min_height.Text = m_geom.rel_min_height

                txt_min_height.Text = m_geom.min_height
                txt_min_width.Text = m_geom.min_width

                txt_area.Text = m_geom.area
                txt_subgroup.Text = m_geom.subgroup

                txt_conds.Text = m_geom.conds

                txt_x0.Text = m_geom.x0
                txt_y0.Text = m_geom.y0
                txt_r.Text = m_geom.r
                txt_r0.Text = m_geom.r0
                ' The box, toggle and selector named expand are paired with the explode member and
                ' the g_isAES_explode flag.
                txt_expand.Text = m_geom.explode
                txt_start.Text = m_geom.start
                ' The end value comes from the member _end, while its box, toggle, selector and
                ' flag use the plain name end.
                txt_end.Text = m_geom._end

                ' From here on, each flag drives up to three things for its input: the lbl_ toggle
                ' mirrors the flag, the cb_ selector is visible only when the flag is True, and a
                ' True flag also gives the input the highlight background. For example,
                ' g_isAES_xintercept = True checks lbl_xintercept, makes cb_xintercept Visible and
                ' tints txt_xintercept. False unchecks the toggle and collapses cb_xintercept.
                lbl_xintercept.IsChecked = m_geom.g_isAES_xintercept
                If m_geom.g_isAES_xintercept = True Then
                    cb_xintercept.Visibility = Visibility.Visible

                    ' A new brush is built for each flagged input from the same ARGB string.
                    ' ColorConverter.ConvertFromString returns an Object, which reaches the
                    ' SolidColorBrush constructor as a Color through Visual Basic's implicit
                    ' conversion.
                    txt_xintercept.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    ' The False branch only collapses the selector and leaves the background
                    ' untouched. The tint is never removed in this handler, which matters only if
                    ' the block were made to run more than once.
                    cb_xintercept.Visibility = Visibility.Collapsed
                End If

                lbl_yintercept.IsChecked = m_geom.g_isAES_yintercept
                If m_geom.g_isAES_yintercept = True Then
                    cb_yintercept.Visibility = Visibility.Visible
                    txt_yintercept.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_yintercept.Visibility = Visibility.Collapsed
                End If
                lbl_slope.IsChecked = m_geom.g_isAES_slope
                If m_geom.g_isAES_slope = True Then
                    cb_slope.Visibility = Visibility.Visible
                    txt_slope.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_slope.Visibility = Visibility.Collapsed
                End If
                lbl_intercept.IsChecked = m_geom.g_isAES_intercept
                If m_geom.g_isAES_intercept = True Then
                    cb_intercept.Visibility = Visibility.Visible
                    txt_intercept.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_intercept.Visibility = Visibility.Collapsed
                End If
                lbl_lower.IsChecked = m_geom.g_isAES_lower
                If m_geom.g_isAES_lower = True Then
                    cb_lower.Visibility = Visibility.Visible
                    txt_lower.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_lower.Visibility = Visibility.Collapsed
                End If

                lbl_middle.IsChecked = m_geom.g_isAES_middle
                If m_geom.g_isAES_middle = True Then
                    cb_middle.Visibility = Visibility.Visible
                    txt_middle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_middle.Visibility = Visibility.Collapsed
                End If

                lbl_upper.IsChecked = m_geom.g_isAES_upper
                If m_geom.g_isAES_upper = True Then
                    cb_upper.Visibility = Visibility.Visible
                    txt_upper.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_upper.Visibility = Visibility.Collapsed
                End If

                lbl_alpha.IsChecked = m_geom.g_isAES_alpha
                If m_geom.g_isAES_alpha = True Then
                    cb_alpha.Visibility = Visibility.Visible
                    ' For composite inputs the tint goes on the inner txt_T box, not on the
                    ' composite control itself.
                    txt_alpha.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_alpha.Visibility = Visibility.Collapsed
                End If
                lbl_color.IsChecked = m_geom.g_isAES_color
                If m_geom.g_isAES_color = True Then
                    cb_color.Visibility = Visibility.Visible
                    txt_color.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_color.Visibility = Visibility.Collapsed
                End If

                lbl_fill.IsChecked = m_geom.g_isAES_fill
                If m_geom.g_isAES_fill = True Then
                    cb_fill.Visibility = Visibility.Visible
                    txt_fill.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_fill.Visibility = Visibility.Collapsed
                End If

                lbl_size.IsChecked = m_geom.g_isAES_size
                If m_geom.g_isAES_size = True Then
                    cb_size.Visibility = Visibility.Visible
                    txt_size.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_size.Visibility = Visibility.Collapsed
                End If

                lbl_stroke.IsChecked = m_geom.g_isAES_stroke
                If m_geom.g_isAES_stroke = True Then
                    cb_stroke.Visibility = Visibility.Visible
                    txt_stroke.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_stroke.Visibility = Visibility.Collapsed
                End If
                lbl_lineheight.IsChecked = m_geom.g_isAES_lineheight
                If m_geom.g_isAES_lineheight = True Then
                    cb_lineheight.Visibility = Visibility.Visible
                    txt_lineheight.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_lineheight.Visibility = Visibility.Collapsed
                End If
                lbl_shape.IsChecked = m_geom.g_isAES_shape
                If m_geom.g_isAES_shape = True Then
                    cb_shape.Visibility = Visibility.Visible
                    txt_shape.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_shape.Visibility = Visibility.Collapsed
                End If
                lbl_linetype.IsChecked = m_geom.g_isAES_linetype
                If m_geom.g_isAES_linetype = True Then
                    cb_linetype.Visibility = Visibility.Visible
                    txt_linetype.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_linetype.Visibility = Visibility.Collapsed
                End If
                lbl_label.IsChecked = m_geom.g_isAES_label
                If m_geom.g_isAES_label = True Then
                    cb_label.Visibility = Visibility.Visible
                    txt_label.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_label.Visibility = Visibility.Collapsed
                End If
                lbl_family.IsChecked = m_geom.g_isAES_family
                If m_geom.g_isAES_family = True Then
                    cb_family.Visibility = Visibility.Visible
                    txt_family.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_family.Visibility = Visibility.Collapsed
                End If
                lbl_fontface.IsChecked = m_geom.g_isAES_fontface
                If m_geom.g_isAES_fontface = True Then
                    cb_fontface.Visibility = Visibility.Visible
                    txt_fontface.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_fontface.Visibility = Visibility.Collapsed
                End If
                lbl_hjust.IsChecked = m_geom.g_isAES_hjust
                If m_geom.g_isAES_hjust = True Then
                    cb_hjust.Visibility = Visibility.Visible
                    txt_hjust.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_hjust.Visibility = Visibility.Collapsed
                End If
                lbl_vjust.IsChecked = m_geom.g_isAES_vjust
                If m_geom.g_isAES_vjust = True Then
                    cb_vjust.Visibility = Visibility.Visible
                    txt_vjust.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_vjust.Visibility = Visibility.Collapsed
                End If
                lbl_angle.IsChecked = m_geom.g_isAES_angle
                If m_geom.g_isAES_angle = True Then
                    cb_angle.Visibility = Visibility.Visible
                    txt_angle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_angle.Visibility = Visibility.Collapsed
                End If
                lbl_weigth.IsChecked = m_geom.g_isAES_weigth
                If m_geom.g_isAES_weigth = True Then
                    cb_weigth.Visibility = Visibility.Visible
                    txt_weigth.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_weigth.Visibility = Visibility.Collapsed
                End If
                lbl_width.IsChecked = m_geom.g_isAES_width
                If m_geom.g_isAES_width = True Then
                    cb_width.Visibility = Visibility.Visible
                    txt_width.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_width.Visibility = Visibility.Collapsed
                End If
                lbl_heigth.IsChecked = m_geom.g_isAES_heigth
                If m_geom.g_isAES_heigth = True Then
                    cb_heigth.Visibility = Visibility.Visible
                    txt_heigth.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_heigth.Visibility = Visibility.Collapsed
                End If
                lbl_radius.IsChecked = m_geom.g_isAES_radius
                If m_geom.g_isAES_radius = True Then
                    cb_radius.Visibility = Visibility.Visible
                    txt_radius.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_radius.Visibility = Visibility.Collapsed
                End If

                ' Seven flags (scale, rel_min_height, min_height, min_width, area, subgroup and
                ' conds) only switch their cb_ selector and tint. No lbl_ toggle is set for them
                ' here.
                If m_geom.g_isAES_scale = True Then
                    cb_scale.Visibility = Visibility.Visible
                    txt_scale.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_scale.Visibility = Visibility.Collapsed
                End If

                If m_geom.g_isAES_rel_min_height = True Then
                    cb_rel_min_height.Visibility = Visibility.Visible
                    txt_rel_min_height.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_rel_min_height.Visibility = Visibility.Collapsed
                End If

                If m_geom.g_isAES_min_height = True Then
                    cb_min_height.Visibility = Visibility.Visible
                    txt_min_height.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_min_height.Visibility = Visibility.Collapsed
                End If
                If m_geom.g_isAES_min_width = True Then
                    cb_min_width.Visibility = Visibility.Visible
                    txt_min_width.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_min_width.Visibility = Visibility.Collapsed
                End If
                If m_geom.g_isAES_area = True Then
                    cb_area.Visibility = Visibility.Visible
                    txt_area.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_area.Visibility = Visibility.Collapsed
                End If

                If m_geom.g_isAES_subgroup = True Then
                    cb_subgroup.Visibility = Visibility.Visible
                    txt_subgroup.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_subgroup.Visibility = Visibility.Collapsed
                End If

                If m_geom.g_isAES_conds = True Then
                    cb_conds.Visibility = Visibility.Visible
                    txt_conds.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_conds.Visibility = Visibility.Collapsed
                End If

                ' The x0, y0, r, start, end, r0 and expand inputs go back to the full pattern with
                ' lbl_ toggles. They are handled in a different order from the one used when their
                ' values were loaded: here r0 comes after end, while above it came right after r.
                lbl_x0.IsChecked = m_geom.g_isAES_x0
                If m_geom.g_isAES_x0 = True Then
                    cb_x0.Visibility = Visibility.Visible
                    txt_x0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_x0.Visibility = Visibility.Collapsed
                End If
                lbl_y0.IsChecked = m_geom.g_isAES_y0
                If m_geom.g_isAES_y0 = True Then
                    cb_y0.Visibility = Visibility.Visible
                    txt_y0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_y0.Visibility = Visibility.Collapsed
                End If
                lbl_r.IsChecked = m_geom.g_isAES_r
                If m_geom.g_isAES_r = True Then
                    cb_r.Visibility = Visibility.Visible
                    txt_r.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_r.Visibility = Visibility.Collapsed
                End If
                lbl_start.IsChecked = m_geom.g_isAES_start
                If m_geom.g_isAES_start = True Then
                    cb_start.Visibility = Visibility.Visible
                    txt_start.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_start.Visibility = Visibility.Collapsed
                End If
                lbl_end.IsChecked = m_geom.g_isAES_end
                If m_geom.g_isAES_end = True Then
                    cb_end.Visibility = Visibility.Visible
                    txt_end.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_end.Visibility = Visibility.Collapsed
                End If
                lbl_r0.IsChecked = m_geom.g_isAES_r0
                If m_geom.g_isAES_r0 = True Then
                    cb_r0.Visibility = Visibility.Visible
                    txt_r0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_r0.Visibility = Visibility.Collapsed
                End If
                lbl_expand.IsChecked = m_geom.g_isAES_explode
                If m_geom.g_isAES_explode = True Then
                    cb_expand.Visibility = Visibility.Visible
                    txt_expand.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
                Else
                    cb_expand.Visibility = Visibility.Collapsed
                End If

                ' RefreshGUI is called only after all values and flags are in place, and before
                ' FirstLoad is cleared. If it throws, the empty catch leaves FirstLoad True, and
                ' the whole fill repeats on the next Loaded event.
                RefreshGUI()
                ' Clearing FirstLoad marks the single full pass as done, so every later Loaded
                ' event skips the block.
                FirstLoad = False

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
