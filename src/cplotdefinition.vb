Imports System.Windows
Imports System.Windows.Controls
Imports Norvetix.DataClass
Partial Public Class cPlotDefinition
    Inherits UserControl

    ''' <summary>
    ''' Opens the property editor for the one element selected in lst_PlotObjects by placing a new
    ''' editor control in cProperties. The editor is chosen from the selected object's type name, so
    ''' each element class needs its own Case here. A class with no Case can still be selected, but
    ''' the editor area stays empty. An exception in this handler, such as a failure in an
    ''' editor's constructor or CurrentObject setter, leaves the editor area empty and shows a message.
    ''' </summary>
    Private Sub lst_PlotObjects_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The Try also covers the early exit and the ToString call that builds the match key. If
        ' an element class has its own ToString that throws, the message box shows the error
        ' instead of letting it escape the event handler.
        Try
            ' This exit runs before cProperties is cleared. So when the selection becomes empty,
            ' the editor shown last stays on screen and keeps the element it was given. Only a
            ' non-empty selection reaches the reset below.
            If IsNothing(lst_PlotObjects.SelectedItem) Then Exit Sub

            ' The area is cleared before the count check and before the type match. So a multiple
            ' selection, an element type with no Case below, or an exception while building the
            ' new editor all leave the area empty instead of showing the previous element's
            ' editor.
            cProperties.Child = Nothing
            ' With two or more elements selected no editor opens. SelectedItem would give only the
            ' first of them, so the count is checked separately from the null check above.
            If lst_PlotObjects.SelectedItems.Count = 1 Then
                ' The key is the object's ToString in lower case. For an element class that does
                ' not override ToString, this is its full type name. The "+" is how .NET writes a
                ' class nested inside another type, here Norvetix.DataClass. Every Case string
                ' below must therefore be entirely lower case, or it can never match. Renaming or
                ' moving an element class, or giving it its own ToString, stops its editor from
                ' opening without any build error, because nothing ties these strings to the
                ' classes.
                Select Case lst_PlotObjects.SelectedItem.ToString.ToLower
                    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                    Case "norvetix.dataclass+geom_blank"
                        ' Each Case body is its own block, so C can be declared again in every
                        ' branch with a different editor type. CurrentObject is set before the
                        ' editor is placed in cProperties, so the editor already holds the
                        ' selected element when it joins the visual tree. Every branch below keeps
                        ' this order.
                        Dim C As New prop_geom_blank
                        ' SelectedItem is typed As Object. If an editor declares CurrentObject
                        ' with a narrower type, this assignment compiles only with Option Strict
                        ' Off and is converted at run time. An element that editor cannot hold
                        ' then throws InvalidCastException, which reaches the Catch at the end
                        ' with the area already cleared.
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        ' The editor only becomes visible here; until then the area holds Nothing
                        ' from the reset above. A fresh editor is built on every selection change,
                        ' even when the user picks another element of the same type. No editor
                        ' instance is reused from one selection to the next.
                        cProperties.Child = C
                    ' Worked trace: a selected geom_point object with the default ToString gives
                    ' "Norvetix.DataClass+geom_point". ToLower turns that into
                    ' "norvetix.dataclass+geom_point", and this Case builds a prop_geom_point
                    ' holding that object. Select Case stops at the first Case that matches, so a
                    ' second Case with the same string further down would never run.
                    Case "norvetix.dataclass+geom_point"
                        Dim C As New prop_geom_point
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_abline, geom_hline and geom_vline each build a different editor class,
                    ' so this method gives the three no shared editor.
                    Case "norvetix.dataclass+geom_abline"
                        Dim C As New prop_geom_abline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_hline"
                        Dim C As New prop_geom_hline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_vline"
                        Dim C As New prop_geom_vline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_bar and geom_col are routed to two separate editors, prop_geom_bar and
                    ' prop_geom_col, and neither editor class is used by any other Case.
                    Case "norvetix.dataclass+geom_bar"
                        Dim C As New prop_geom_bar
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_col"
                        Dim C As New prop_geom_col
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The key is "geom_bin2d", with no underscore before "2d", while the stat
                    ' further down is "stat_bin_2d". Each Case string must follow its own class
                    ' name letter for letter, so the two keys do not share one spelling pattern.
                    Case "norvetix.dataclass+geom_bin2d"
                        Dim C As New prop_geom_bin2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_boxplot and stat_boxplot open different editors. The same holds for the
                    ' other geom and stat pairs with matching suffixes in this block and the stat
                    ' block below: contour, count, density, density_2d, quantile and smooth each
                    ' have one editor for the geom and another for the stat.
                    Case "norvetix.dataclass+geom_boxplot"
                        Dim C As New prop_geom_boxplot
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_contour"
                        Dim C As New prop_geom_contour
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_count"
                        Dim C As New prop_geom_count
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_crossbar"
                        Dim C As New prop_geom_crossbar
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_curve and geom_segment each build their own editor class, and neither
                    ' class appears in any other Case.
                    Case "norvetix.dataclass+geom_curve"
                        Dim C As New prop_geom_curve
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_segment"
                        Dim C As New prop_geom_segment
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_density"
                        Dim C As New prop_geom_density
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' Both the geom and the stat form of density_2d carry the "_2d" suffix in
                    ' their keys. This differs from the bin keys above, where only the stat has
                    ' the underscore.
                    Case "norvetix.dataclass+geom_density_2d"
                        Dim C As New prop_geom_density_2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_dotplot"
                        Dim C As New prop_geom_dotplot
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' Matching compares whole strings, not prefixes. So "geom_errorbar" does not
                    ' catch an errorbarh element, which needs its own Case and editor right below.
                    Case "norvetix.dataclass+geom_errorbar"
                        Dim C As New prop_geom_errorbar
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_errorbarh"
                        Dim C As New prop_geom_errorbarh
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_freqpoly and geom_histogram each open a separate editor, and stat_bin
                    ' further down has a third. No editor class is shared among these binned types
                    ' here.
                    Case "norvetix.dataclass+geom_freqpoly"
                        Dim C As New prop_geom_freqpoly
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_histogram"
                        Dim C As New prop_geom_histogram
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_hex has its own editor, apart from stat_bin_hex and stat_summary_hex
                    ' further down, which also have one editor each.
                    Case "norvetix.dataclass+geom_hex"
                        Dim C As New prop_geom_hex
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_label and geom_text get separate editors here. Their repel variants
                    ' later get two more, prop_geom_label_repel and prop_geom_text_repel. Because
                    ' the match is on the whole string, "geom_label" cannot catch a
                    ' geom_label_repel element.
                    Case "norvetix.dataclass+geom_label"
                        Dim C As New prop_geom_label
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_text"
                        Dim C As New prop_geom_text
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_area and geom_ribbon each build their own editor class, and neither
                    ' class is used by another Case.
                    Case "norvetix.dataclass+geom_area"
                        Dim C As New prop_geom_area
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_ribbon"
                        Dim C As New prop_geom_ribbon
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_line, geom_path and geom_step are three separate keys with three
                    ' separate editor classes. A change to one of these editors does not affect
                    ' the other two.
                    Case "norvetix.dataclass+geom_line"
                        Dim C As New prop_geom_line
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_path"
                        Dim C As New prop_geom_path
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_step"
                        Dim C As New prop_geom_step
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_polygon, geom_linerange and geom_pointrange each have an editor of
                    ' their own. geom_crossbar above and geom_errorbar also have separate editors.
                    Case "norvetix.dataclass+geom_polygon"
                        Dim C As New prop_geom_polygon
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_linerange"
                        Dim C As New prop_geom_linerange
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_pointrange"
                        Dim C As New prop_geom_pointrange
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_map opens prop_geom_map. coord_map further down opens prop_coord_map,
                    ' and theme_map opens the generic theme_ editor. The three keys share the word
                    ' map but no editor.
                    Case "norvetix.dataclass+geom_map"
                        Dim C As New prop_geom_map
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_quantile"
                        Dim C As New prop_geom_quantile
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_raster, geom_rect and geom_tile each open their own editor.
                    ' annotation_raster further down has yet another, prop_annotation_raster.
                    Case "norvetix.dataclass+geom_raster"
                        Dim C As New prop_geom_raster
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_rect"
                        Dim C As New prop_geom_rect
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_tile"
                        Dim C As New prop_geom_tile
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_rug and geom_smooth each have their own editor. stat_smooth in the stat
                    ' block opens a different one, prop_stat_smooth.
                    Case "norvetix.dataclass+geom_rug"
                        Dim C As New prop_geom_rug
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_smooth"
                        Dim C As New prop_geom_smooth
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_violin"
                        Dim C As New prop_geom_violin
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_spoke is the last geom in this block, but more geoms appear later,
                    ' scattered through the rest of the Select. Before adding a Case for a new
                    ' type, search the whole method for its key, since only the first matching
                    ' Case would ever run.
                    Case "norvetix.dataclass+geom_spoke"
                        Dim C As New prop_geom_spoke
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                        'stat >>>
                    Case "norvetix.dataclass+stat_bin"
                        ' Stat elements follow the same pattern as the geoms: one editor per stat
                        ' type, each given the selected object through CurrentObject.
                        Dim C As New prop_stat_bin
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_bin, stat_bin_2d and stat_bin_hex are three separate keys, each with
                    ' its own editor. stat_binline further down has a fourth, prop_stat_binline.
                    Case "norvetix.dataclass+stat_bin_2d"
                        Dim C As New prop_stat_bin_2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_bin_hex"
                        Dim C As New prop_stat_bin_hex
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_boxplot"
                        Dim C As New prop_stat_boxplot
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_contour"
                        Dim C As New prop_stat_contour
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_count"
                        Dim C As New prop_stat_count
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_density"
                        Dim C As New prop_stat_density
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_density_2d"
                        Dim C As New prop_stat_density_2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_ecdf, stat_ellipse, stat_function and stat_identity each build an
                    ' editor used by no other Case in this method.
                    Case "norvetix.dataclass+stat_ecdf"
                        Dim C As New prop_stat_ecdf
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_ellipse"
                        Dim C As New prop_stat_ellipse
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_function"
                        Dim C As New prop_stat_function
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_identity"
                        Dim C As New prop_stat_identity
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The key "stat_qq" matches only a stat_qq element. stat_qq_band, stat_qq_line
                    ' and stat_qq_point further down are distinct strings, each with an editor
                    ' class of its own.
                    Case "norvetix.dataclass+stat_qq"
                        Dim C As New prop_stat_qq
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_quantile"
                        Dim C As New prop_stat_quantile
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_smooth"
                        Dim C As New prop_stat_smooth
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_sum"
                        Dim C As New prop_stat_sum
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_summary, stat_summary_bin, stat_summary_hex and stat_summary_2d each
                    ' have a separate editor, and none of them reuses prop_stat_summary.
                    Case "norvetix.dataclass+stat_summary"
                        Dim C As New prop_stat_summary
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_summary_bin"
                        Dim C As New prop_stat_summary_bin
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_summary_hex"
                        Dim C As New prop_stat_summary_hex
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_summary_2d"
                        Dim C As New prop_stat_summary_2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_unique"
                        Dim C As New prop_stat_unique
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_ydensity closes this block of stats. Further stats, such as stat_chull,
                    ' stat_cor and stat_peaks, appear further down, each under its own Case.
                    Case "norvetix.dataclass+stat_ydensity"
                        Dim C As New prop_stat_ydensity
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                        '<< stat

                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------

                        ' theme >>>
                    Case "norvetix.dataclass+theme_grey"
                        ' The built-in themes share the generic theme_ editor: theme_grey through
                        ' theme_void here, and theme_base through theme_par further down. A change
                        ' to theme_ affects every one of them. Only customtheme gets the full
                        ' prop_theme editor.
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' Apart from the key, each built-in theme Case is identical: it builds a
                    ' theme_ and hands it the selected object. The only thing that tells the
                    ' editor whether it holds a grey, bw or other theme is the object it receives
                    ' through CurrentObject.
                    Case "norvetix.dataclass+theme_bw"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+theme_linedraw"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_light"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_minimal"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_classic"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_dark"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_void"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The key "customtheme" has no underscore, unlike the other theme keys, and it
                    ' must match that class name exactly. It is the only element type in this
                    ' method that reaches prop_theme.
                    Case "norvetix.dataclass+customtheme"
                        Dim C As New prop_theme
                        ' customtheme is the only theme routed to prop_theme.
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                        '<< theme

                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------

                        ' facet >>>
                    Case "norvetix.dataclass+facet_grid"
                        ' facet_grid and facet_wrap each have their own editor. The paginate, zoom
                        ' and geo facets are handled further down with editors of their own.
                        Dim C As New prop_facet_grid
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' facet_wrap gets prop_facet_wrap, and facet_wrap_paginate later gets
                    ' prop_facet_wrap_paginate. The whole-string match keeps the shorter key from
                    ' catching the paginate type.
                    Case "norvetix.dataclass+facet_wrap"
                        Dim C As New prop_facet_wrap
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                        '<< facet

                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------

                        ' coord >>>
                    Case "norvetix.dataclass+coord_cartesian"
                        Dim C As New prop_coord_cartesian
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' coord_fixed gets its own editor, prop_coord_fixed, and does not share
                    ' prop_coord_cartesian with the cartesian, flip and quickmap types.
                    Case "norvetix.dataclass+coord_fixed"
                        Dim C As New prop_coord_fixed
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+coord_flip"
                        ' coord_flip reuses prop_coord_cartesian, so that editor must handle a
                        ' coord_flip object as well as a coord_cartesian one. coord_quickmap below
                        ' is routed to it too.
                        Dim C As New prop_coord_cartesian
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' coord_trans and coord_polar each build an editor used by no other Case here.
                    Case "norvetix.dataclass+coord_trans"
                        Dim C As New prop_coord_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+coord_polar"
                        Dim C As New prop_coord_polar
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+coord_quickmap"
                        ' coord_quickmap is the third element type edited with
                        ' prop_coord_cartesian, alongside coord_cartesian and coord_flip.
                        Dim C As New prop_coord_cartesian
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' coord_map opens prop_coord_map. coord_proj, much further down, opens its own
                    ' prop_coord_proj, so the two map-style coordinate types do not share an
                    ' editor.
                    Case "norvetix.dataclass+coord_map"
                        Dim C As New prop_coord_map
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                        '<< coord

                        ' labs >>>
                    Case "norvetix.dataclass+labs"
                        ' labs is matched as "norvetix.dataclass+labs", the bare nested class name
                        ' after the plus sign with no group prefix. prop_labs serves only this
                        ' type.
                        Dim C As New prop_labs
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                        '<< labs

                        ' xlim/ylim >>>
                    Case "norvetix.dataclass+xlim"
                        ' Worked trace: an xlim element gives the key "norvetix.dataclass+xlim"
                        ' and opens prop_xlim. A ylim element gives "norvetix.dataclass+ylim" and
                        ' opens the same editor class, so prop_xlim receives both types through
                        ' CurrentObject.
                        Dim C As New prop_xlim
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+ylim"
                        ' ylim reuses prop_xlim, so the x and y limit elements share one editor
                        ' and any change to prop_xlim applies to both.
                        Dim C As New prop_xlim
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                        '<< xlim/ylim

                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                    Case "norvetix.dataclass+scale_x_discrete"
                        ' From here on, the x and y forms of a scale share the editor named after
                        ' the x form. Discrete, continuous, the transformed continuous scales,
                        ' date and datetime, and time each have one editor for both axes.
                        Dim C As New prop_scale_x_discrete
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_discrete"
                        ' scale_y_discrete opens the x discrete editor.
                        Dim C As New prop_scale_x_discrete
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' scale_x_continuous has its own editor, separate from the log10, reverse and
                    ' sqrt scales just below. Editing prop_scale_x_continuous does not change how
                    ' those transformed scales are edited.
                    Case "norvetix.dataclass+scale_x_continuous"
                        Dim C As New prop_scale_x_continuous
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_continuous"
                        ' scale_y_continuous opens the x continuous editor.
                        Dim C As New prop_scale_x_continuous
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_x_log10"
                        ' The log10, reverse and sqrt scales for both axes, six element types in
                        ' all, share prop_scale_x_continuous_trans.
                        Dim C As New prop_scale_x_continuous_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_log10"
                        Dim C As New prop_scale_x_continuous_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The reverse keys are listed between log10 and sqrt. Their order among
                    ' themselves has no effect, because every one of these six Cases builds the
                    ' same prop_scale_x_continuous_trans.
                    Case "norvetix.dataclass+scale_x_reverse"
                        Dim C As New prop_scale_x_continuous_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_reverse"
                        Dim C As New prop_scale_x_continuous_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_x_sqrt"
                        Dim C As New prop_scale_x_continuous_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_sqrt"
                        Dim C As New prop_scale_x_continuous_trans
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_x_date"
                        Dim C As New prop_scale_x_date
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_date"
                        ' scale_y_date opens the x date editor.
                        Dim C As New prop_scale_x_date
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_x_datetime"
                        ' The datetime scales also open prop_scale_x_date. That editor therefore
                        ' covers four element types: date and datetime, each on both axes.
                        Dim C As New prop_scale_x_date
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_datetime"
                        Dim C As New prop_scale_x_date
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The time scales have their own editor, prop_scale_x_time, and do not share
                    ' prop_scale_x_date with the date and datetime scales above.
                    Case "norvetix.dataclass+scale_x_time"
                        Dim C As New prop_scale_x_time
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_y_time"
                        ' scale_y_time opens the x time editor.
                        Dim C As New prop_scale_x_time
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' These scale keys spell "colour". A class whose name used another spelling
                    ' would give a different lower-case key and match none of the colour Cases,
                    ' leaving the area empty.
                    Case "norvetix.dataclass+scale_colour_gradient"
                        Dim C As New prop_scale_colour_gradient
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_gradient"
                        ' Fill scales open the editor named after the matching colour scale. This
                        ' holds for gradient, gradient2, gradientn, viridis, brewer, distiller,
                        ' grey, hue, identity and manual, so a change to any of those editors
                        ' changes both forms.
                        Dim C As New prop_scale_colour_gradient
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' Because matching is on the whole string, "scale_colour_gradient" catches
                    ' neither gradient2 nor gradientn. Each needs its own Case, and each of the
                    ' three has a separate editor class.
                    Case "norvetix.dataclass+scale_colour_gradient2"
                        Dim C As New prop_scale_colour_gradient2
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_gradient2"
                        Dim C As New prop_scale_colour_gradient2
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_gradientn"
                        Dim C As New prop_scale_colour_gradientn
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_gradientn"
                        Dim C As New prop_scale_colour_gradientn
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' viridis, brewer and distiller each have one editor, named after the colour
                    ' form, that also serves the matching fill form.
                    Case "norvetix.dataclass+scale_colour_viridis"
                        Dim C As New prop_scale_colour_viridis
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_viridis"
                        Dim C As New prop_scale_colour_viridis
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_brewer"
                        Dim C As New prop_scale_colour_brewer
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_brewer"
                        Dim C As New prop_scale_colour_brewer
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_distiller"
                        Dim C As New prop_scale_colour_distiller
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_distiller"
                        Dim C As New prop_scale_colour_distiller
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' grey and hue follow the same pairing: one editor class per scale family,
                    ' used for both its colour and its fill element.
                    Case "norvetix.dataclass+scale_colour_grey"
                        Dim C As New prop_scale_colour_grey
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_grey"
                        Dim C As New prop_scale_colour_grey
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_hue"
                        Dim C As New prop_scale_colour_hue
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_hue"
                        Dim C As New prop_scale_colour_hue
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_identity"
                        Dim C As New prop_scale_colour_identity
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_identity"
                        Dim C As New prop_scale_colour_identity
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' scale_colour_manual and scale_fill_manual share prop_scale_colour_manual.
                    ' scale_shape_manual and scale_linetype_manual below each have an editor of
                    ' their own, so the manual scales are split across three editor classes.
                    Case "norvetix.dataclass+scale_colour_manual"
                        Dim C As New prop_scale_colour_manual
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_manual"
                        Dim C As New prop_scale_colour_manual
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_shape_identity"
                        ' scale_shape_identity is edited with prop_scale_colour_identity, and so
                        ' is scale_linetype_identity below. That one editor covers the colour,
                        ' fill, shape and linetype identity scales, so it must accept all four
                        ' element types through CurrentObject.
                        Dim C As New prop_scale_colour_identity
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' scale_shape_discrete and scale_linetype_discrete each have their own editor,
                    ' although the shape and linetype identity scales both go to the colour
                    ' identity editor.
                    Case "norvetix.dataclass+scale_shape_discrete"
                        Dim C As New prop_scale_shape_discrete
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_shape_manual"
                        Dim C As New prop_scale_shape_manual
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_linetype_identity"
                        Dim C As New prop_scale_colour_identity
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_linetype_discrete"
                        Dim C As New prop_scale_linetype_discrete
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_linetype_manual"
                        Dim C As New prop_scale_linetype_manual
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' Alpha scales of every kind, continuous, discrete and manual, end up in
                    ' prop_scale_alpha_continuous. scale_alpha_cyclical further down goes to
                    ' prop_scale_cyclical instead.
                    Case "norvetix.dataclass+scale_alpha_continuous"
                        Dim C As New prop_scale_alpha_continuous
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_alpha_discrete"
                        ' scale_alpha_discrete opens prop_scale_alpha_continuous, and so does
                        ' scale_alpha_manual below. All three alpha scales share one editor.
                        Dim C As New prop_scale_alpha_continuous
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_alpha_manual"
                        Dim C As New prop_scale_alpha_continuous
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' scale_size and scale_radius build prop_scale_size. scale_size_cyclical
                    ' further down is sent to prop_scale_cyclical, not to this editor.
                    Case "norvetix.dataclass+scale_size"
                        Dim C As New prop_scale_size
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_radius"
                        ' scale_radius shares prop_scale_size with scale_size. scale_size_area
                        ' below has its own editor.
                        Dim C As New prop_scale_size
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_size_area"
                        Dim C As New prop_scale_size_area
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' expand_limits, guides and gg_custom each build an editor class used by no
                    ' other Case in this method.
                    Case "norvetix.dataclass+expand_limits"
                        Dim C As New prop_expand_limits
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+guides"
                        Dim C As New prop_guides
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+gg_custom"
                        Dim C As New prop_gg_custom
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' annotate opens prop_annotate, and annotate_textp further down opens
                    ' prop_annotate_textp. The whole-string match keeps them apart.
                    Case "norvetix.dataclass+annotate"
                        Dim C As New prop_annotate
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' annotation_custom, annotation_logticks and annotation_raster each have an
                    ' editor of their own. Nothing in this method routes two annotation types to
                    ' one editor.
                    Case "norvetix.dataclass+annotation_custom"
                        Dim C As New prop_annotation_custom
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+annotation_logticks"
                        Dim C As New prop_annotation_logticks
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+annotation_raster"
                        Dim C As New prop_annotation_raster
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The two repel keys are separate from geom_label and geom_text and from each
                    ' other, and each builds its own editor class.
                    Case "norvetix.dataclass+geom_label_repel"
                        Dim C As New prop_geom_label_repel
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_text_repel"
                        Dim C As New prop_geom_text_repel
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_chull, stat_compare_means, stat_cor, stat_mean and stat_stars each open
                    ' a separate editor, none of them shared with another key.
                    Case "norvetix.dataclass+stat_chull"
                        Dim C As New prop_stat_chull
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_compare_means"
                        Dim C As New prop_stat_compare_means
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_cor"
                        Dim C As New prop_stat_cor
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_mean"
                        Dim C As New prop_stat_mean
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_stars"
                        Dim C As New prop_stat_stars
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_density_ridges"
                        ' All six ridgeline geoms share prop_geom_joy: the three density_ridges
                        ' variants, geom_ridgeline, geom_vridgeline and geom_ridgeline_gradient.
                        ' The stat_density_ridges stat uses the separate prop_stat_joy.
                        Dim C As New prop_geom_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_density_ridges2 and geom_density_ridges_gradient are separate keys from
                    ' geom_density_ridges because matching is on the whole string, yet all three
                    ' build the same prop_geom_joy.
                    Case "norvetix.dataclass+geom_density_ridges2"
                        Dim C As New prop_geom_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_density_ridges_gradient"
                        Dim C As New prop_geom_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_ridgeline"
                        Dim C As New prop_geom_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_vridgeline"
                        Dim C As New prop_geom_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_ridgeline_gradient"
                        Dim C As New prop_geom_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_density_ridges uses prop_stat_joy, the only Case that builds that
                    ' editor, while the ridgeline geoms above all use prop_geom_joy.
                    Case "norvetix.dataclass+stat_density_ridges"
                        Dim C As New prop_stat_joy
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_binline"
                        Dim C As New prop_stat_binline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_treemap and the subgroup border type both land in prop_geom_treemap, so
                    ' that editor receives two element types through CurrentObject.
                    Case "norvetix.dataclass+geom_treemap"
                        Dim C As New prop_geom_treemap
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_treemap_subgroup_border"
                        ' The subgroup border shares prop_geom_treemap with geom_treemap. The
                        ' subgroup text and geom_treemap_text both use prop_geom_treemap_text.
                        Dim C As New prop_geom_treemap
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_treemap_subgroup_text"
                        Dim C As New prop_geom_treemap_text
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_treemap_text"
                        Dim C As New prop_geom_treemap_text
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_fit_text and geom_mosaic each have their own editor, separate from
                    ' geom_text and from the treemap text editor.
                    Case "norvetix.dataclass+geom_fit_text"
                        Dim C As New prop_geom_fit_text
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_mosaic"
                        Dim C As New prop_geom_mosaic
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_alpha_cyclical"
                        ' All five cyclical scales (alpha, colour, fill, linetype and size) share
                        ' prop_scale_cyclical.
                        Dim C As New prop_scale_cyclical
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' The colour, fill, linetype and size cyclical Cases below repeat the alpha
                    ' one exactly, differing only in the key.
                    Case "norvetix.dataclass+scale_colour_cyclical"
                        Dim C As New prop_scale_cyclical
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_cyclical"
                        Dim C As New prop_scale_cyclical
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_linetype_cyclical"
                        Dim C As New prop_scale_cyclical
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_size_cyclical"
                        Dim C As New prop_scale_cyclical
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' north and scalebar are matched by their bare class names after the plus
                    ' sign, and each has its own editor class.
                    Case "norvetix.dataclass+north"
                        Dim C As New prop_north
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scalebar"
                        Dim C As New prop_scalebar
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    ' geom_encircle opens prop_geom_encircle, an editor used by no other Case
                    ' here.
                    Case "norvetix.dataclass+geom_encircle"
                        Dim C As New prop_geom_encircle
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+annotate_textp"
                        Dim C As New prop_annotate_textp
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    ' coord_proj stands apart from the coord group earlier in this Select. A
                    ' search for coord Cases must therefore cover the whole method.
                    Case "norvetix.dataclass+coord_proj"
                        Dim C As New prop_coord_proj
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_dumbbell and geom_lollipop each build their own editor class.
                    Case "norvetix.dataclass+geom_dumbbell"
                        Dim C As New prop_geom_dumbbell
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_lollipop"
                        Dim C As New prop_geom_lollipop
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_xspline and stat_xspline open different editors. Here too the geom and
                    ' the stat of one name do not share an editor.
                    Case "norvetix.dataclass+geom_xspline"
                        Dim C As New prop_geom_xspline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_xspline"
                        Dim C As New prop_stat_xspline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+geom_emoji"
                        ' geom_emoji and geom_fontawesome both open prop_add_emoji. Its name does
                        ' not follow the prop_geom_ pattern used by the other geoms.
                        Dim C As New prop_add_emoji
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_fontawesome"
                        Dim C As New prop_add_emoji
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' bkde has four keys and four editors: geom_bkde, stat_bkde, geom_bkde2d and
                    ' stat_bkde2d. Since the match is on the whole string, "geom_bkde" does not
                    ' catch "geom_bkde2d".
                    Case "norvetix.dataclass+geom_bkde"
                        Dim C As New prop_geom_bkde
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+stat_bkde"
                        Dim C As New prop_stat_bkde
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+geom_bkde2d"
                        Dim C As New prop_geom_bkde2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+stat_bkde2d"
                        Dim C As New prop_stat_bkde2d
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_ash opens prop_stat_ash, which no other key uses.
                    Case "norvetix.dataclass+stat_ash"
                        Dim C As New prop_stat_ash
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    ' stat_stepribbon, stat_steamgraph and stat_waterfall each have their own
                    ' editor class.
                    Case "norvetix.dataclass+stat_stepribbon"
                        Dim C As New prop_stat_stepribbon
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_steamgraph"
                        Dim C As New prop_stat_steamgraph
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_waterfall"
                        Dim C As New prop_stat_waterfall
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_peaks builds prop_stat_peaks. The next Case sends stat_valleys to the
                    ' same class, so that editor must handle both element types.
                    Case "norvetix.dataclass+stat_peaks"
                        Dim C As New prop_stat_peaks
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_valleys"
                        ' stat_valleys is edited with prop_stat_peaks, the same editor as
                        ' stat_peaks.
                        Dim C As New prop_stat_peaks
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    ' stat_poly_eq opens prop_stat_poly_eq, which serves only this key.
                    Case "norvetix.dataclass+stat_poly_eq"
                        Dim C As New prop_stat_poly_eq
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' A stat_dens2d_filter element gives the key
                    ' "norvetix.dataclass+stat_dens2d_filter", which this Case matches whole. The
                    ' "_g" form two Cases down is a different string and does not fall in here.
                    Case "norvetix.dataclass+stat_dens2d_filter"
                        Dim C As New prop_stat_dens2d_filter
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_dens2d_filter_g"
                        ' stat_dens2d_filter_g shares prop_stat_dens2d_filter with
                        ' stat_dens2d_filter.
                        Dim C As New prop_stat_dens2d_filter
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_fit_deviations has its own editor, apart from stat_poly_eq above.
                    Case "norvetix.dataclass+stat_fit_deviations"
                        Dim C As New prop_stat_fit_deviations
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_pp_band, stat_pp_line and stat_pp_point each build a separate editor,
                    ' as do the three stat_qq variants that follow.
                    Case "norvetix.dataclass+stat_pp_band"
                        Dim C As New prop_stat_pp_band
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_pp_line"
                        Dim C As New prop_stat_pp_line
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_pp_point"
                        Dim C As New prop_stat_pp_point
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_qq_band"
                        Dim C As New prop_stat_qq_band
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_qq_line"
                        Dim C As New prop_stat_qq_line
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_qq_point"
                        Dim C As New prop_stat_qq_point
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_horizon and geom_horizon open different editors, prop_stat_horizon and
                    ' prop_geom_horizon.
                    Case "norvetix.dataclass+stat_horizon"
                        Dim C As New prop_stat_horizon
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_horizon"
                        Dim C As New prop_geom_horizon
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_arc and geom_arc_bar are separate keys with separate editors.
                    ' "geom_arc" is matched whole and does not catch the bar variant.
                    Case "norvetix.dataclass+geom_arc"
                        Dim C As New prop_geom_arc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_arc_bar"
                        Dim C As New prop_geom_arc_bar
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' bezier, bspline and bspline_closed each come as a stat and a geom, and each
                    ' of the six keys builds its own editor class.
                    Case "norvetix.dataclass+stat_bezier"
                        Dim C As New prop_stat_bezier
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_bezier"
                        Dim C As New prop_geom_bezier
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_bspline"
                        Dim C As New prop_stat_bspline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_bspline"
                        Dim C As New prop_geom_bspline
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' "stat_bspline" is matched whole, so a stat_bspline_closed element reaches
                    ' this Case and not the one above.
                    Case "norvetix.dataclass+stat_bspline_closed"
                        Dim C As New prop_stat_bspline_closed
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_bspline_closed"
                        Dim C As New prop_geom_bspline_closed
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_link builds prop_geom_link, and the geom_link2 Case right after sends
                    ' its element type to the same editor.
                    Case "norvetix.dataclass+geom_link"
                        Dim C As New prop_geom_link
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_link2"
                        ' geom_link2 shares prop_geom_link with geom_link.
                        Dim C As New prop_geom_link
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' stat_circle and geom_circle open different editors, as do stat_sina and
                    ' geom_sina below.
                    Case "norvetix.dataclass+stat_circle"
                        Dim C As New prop_stat_circle
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_circle"
                        Dim C As New prop_geom_circle
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_sina"
                        Dim C As New prop_stat_sina
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_sina"
                        Dim C As New prop_geom_sina
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_voronoi_tile builds prop_geom_voronoi_tile. stat_delvor_summary below
                    ' has its own prop_stat_delvor_summary and does not share the tile editor.
                    Case "norvetix.dataclass+geom_voronoi_tile"
                        Dim C As New prop_geom_voronoi_tile
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_delaunay_tile"
                        ' geom_delaunay_tile shares prop_geom_voronoi_tile with geom_voronoi_tile.
                        Dim C As New prop_geom_voronoi_tile
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+stat_delvor_summary"
                        Dim C As New prop_stat_delvor_summary
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' geom_mark_circle, geom_mark_ellipsis, geom_mark_rect and geom_mark_hull each
                    ' have their own editor. Each key must match its class name exactly, including
                    ' "ellipsis".
                    Case "norvetix.dataclass+geom_mark_circle"
                        Dim C As New prop_geom_mark_circle
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_mark_ellipsis"
                        Dim C As New prop_geom_mark_ellipsis
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_mark_rect"
                        Dim C As New prop_geom_mark_rect
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_mark_hull"
                        Dim C As New prop_geom_mark_hull
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+facet_grid_paginate"
                        ' The paginate facets use their own editors, not those of facet_grid and
                        ' facet_wrap.
                        Dim C As New prop_facet_grid_paginate
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+facet_wrap_paginate"
                        Dim C As New prop_facet_wrap_paginate
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' facet_zoom and facet_geo each build their own editor, separate from
                    ' facet_grid, facet_wrap and the paginate facets.
                    Case "norvetix.dataclass+facet_zoom"
                        Dim C As New prop_facet_zoom
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+facet_geo"
                        Dim C As New prop_facet_geo
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    ' geom_beeswarm and geom_quasirandom each open a separate editor class.
                    Case "norvetix.dataclass+geom_beeswarm"
                        Dim C As New prop_geom_beeswarm
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+geom_quasirandom"
                        Dim C As New prop_geom_quasirandom
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+theme_base"
                        ' theme_base through theme_par open the generic theme_ editor, the same as
                        ' the built-in themes earlier in this Select.
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_calc"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_few"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_fivethirtyeight goes to theme_, whereas scale_colour_fivethirtyeight
                    ' further down goes to prop_scale_colour_calc. A theme and a scale of the same
                    ' name do not share an editor here.
                    Case "norvetix.dataclass+theme_fivethirtyeight"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_foundation"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_gdocs and theme_igray also open theme_. The gdocs colour and fill
                    ' scales further down use prop_scale_colour_calc instead.
                    Case "norvetix.dataclass+theme_gdocs"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_igray"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_map builds theme_, unrelated to the prop_geom_map and prop_coord_map
                    ' editors used by the other keys ending in map.
                    Case "norvetix.dataclass+theme_map"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_par"
                        Dim C As New theme_
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                    Case "norvetix.dataclass+theme_economist"
                        ' Unlike the themes just above, the themes from here on each have their
                        ' own editor class.
                        Dim C As New prop_theme_economist
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' "theme_economist" is matched whole, so it does not catch
                    ' theme_economist_white. The two keys open different editor classes.
                    Case "norvetix.dataclass+theme_economist_white"
                        Dim C As New prop_theme_economist_white
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_excel and theme_hc each have their own editor, and their colour scales
                    ' further down have two more, prop_scale_colour_excel and
                    ' prop_scale_colour_hc.
                    Case "norvetix.dataclass+theme_excel"
                        Dim C As New prop_theme_excel
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_hc"
                        Dim C As New prop_theme_hc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_pander has its own editor, but scale_colour_pander and
                    ' scale_fill_pander further down go to prop_scale_colour_calc.
                    Case "norvetix.dataclass+theme_pander"
                        Dim C As New prop_theme_pander
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_solarized"
                        Dim C As New prop_theme_solarized
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_solarized_2"
                        ' theme_solarized_2 shares prop_theme_solarized with theme_solarized.
                        Dim C As New prop_theme_solarized
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_solid, theme_stata, theme_tufte and theme_wsj each build an editor
                    ' class used by no other theme key.
                    Case "norvetix.dataclass+theme_solid"
                        Dim C As New prop_theme_solid
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_stata"
                        Dim C As New prop_theme_stata
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_tufte"
                        Dim C As New prop_theme_tufte
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+theme_wsj"
                        Dim C As New prop_theme_wsj
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C


                    Case "norvetix.dataclass+scale_colour_calc"
                        ' Colour and fill forms of the calc scale both open
                        ' prop_scale_colour_calc, which several later scale types also reuse.
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_calc"
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' canva, economist, excel, few and hc scales each have one editor, named after
                    ' the colour form and shared with the matching fill form.
                    Case "norvetix.dataclass+scale_colour_canva"
                        Dim C As New prop_scale_colour_canva
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_canva"
                        Dim C As New prop_scale_colour_canva
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_colorblind"
                        ' scale_colour_colorblind is edited with prop_scale_colour_calc. So are
                        ' the fivethirtyeight, gdocs, pander and ptol scales below. That editor
                        ' therefore serves twelve element types: calc, colorblind,
                        ' fivethirtyeight, gdocs, pander and ptol, each in a colour and a fill
                        ' form.
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_colorblind"
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_economist"
                        Dim C As New prop_scale_colour_economist
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_economist"
                        Dim C As New prop_scale_colour_economist
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_excel"
                        Dim C As New prop_scale_colour_excel
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_excel"
                        Dim C As New prop_scale_colour_excel
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' theme_few opens the generic theme_ editor, while the few colour and fill
                    ' scales here open prop_scale_colour_few.
                    Case "norvetix.dataclass+scale_colour_few"
                        Dim C As New prop_scale_colour_few
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_few"
                        Dim C As New prop_scale_colour_few
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_fivethirtyeight"
                        ' The fivethirtyeight colour scale also uses prop_scale_colour_calc.
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_fivethirtyeight"
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_gdocs"
                        ' The gdocs colour scale also uses prop_scale_colour_calc.
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_gdocs"
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_hc"
                        Dim C As New prop_scale_colour_hc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_hc"
                        Dim C As New prop_scale_colour_hc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_pander"
                        ' The pander colour scale also uses prop_scale_colour_calc.
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_pander"
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_ptol"
                        ' The ptol colour scale also uses prop_scale_colour_calc.
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_ptol"
                        Dim C As New prop_scale_colour_calc
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' solarized, stata, tableau and wsj scales follow the same pairing: one editor
                    ' class per family, used for both the colour and the fill key.
                    Case "norvetix.dataclass+scale_colour_solarized"
                        Dim C As New prop_scale_colour_solarized
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_solarized"
                        Dim C As New prop_scale_colour_solarized
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_stata"
                        Dim C As New prop_scale_colour_stata
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_stata"
                        Dim C As New prop_scale_colour_stata
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_tableau"
                        Dim C As New prop_scale_colour_tableau
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_tableau"
                        Dim C As New prop_scale_colour_tableau
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_colour_wsj"
                        Dim C As New prop_scale_colour_wsj
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    Case "norvetix.dataclass+scale_fill_wsj"
                        Dim C As New prop_scale_colour_wsj
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C


                    ' geom_rangeframe and geom_tufteboxplot each build their own editor, apart
                    ' from geom_boxplot and theme_tufte.
                    Case "norvetix.dataclass+geom_rangeframe"
                        Dim C As New prop_geom_rangeframe
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C
                    ' This is the last Case. There is no Case Else, so an element type missing
                    ' from the list falls out of the Select with nothing done. The area keeps the
                    ' Nothing set before the count check, and no message is shown.
                    Case "norvetix.dataclass+geom_tufteboxplot"
                        Dim C As New prop_geom_tufteboxplot
                        C.CurrentObject = lst_PlotObjects.SelectedItem
                        cProperties.Child = C

                End Select
            End If
        Catch ee As Exception
            ' Only the exception's Message is shown, in a modal box titled "Error" with a single
            ' OK button. The exception is not rethrown, so the handler then returns normally and
            ' the list keeps the selection the user made.
            MessageBox.Show(ee.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub


End Class
