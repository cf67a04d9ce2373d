Imports System.Data.OleDb
Imports unvell.ReoGrid
Imports unvell.ReoGrid.DataFormat
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Reflection
Imports System.Math
Imports System.Net.Mail
Imports System.Management
Imports Norvetix.DataClass

Partial Module Functions

#Region "PLOT ADJUSTMENT"
    ''' <summary>
    ''' Adds the chart part named by GeomType to the current plot, then redraws the plot. GeomType
    ''' is matched exactly against the names in the Select Case below. Unregistered copies are first
    ''' limited to a few basic geoms, with no "stat_" layers and no "gg_custom".
    ''' </summary>
    Public Sub AddGeomToPlot(ByVal GeomType As String)
        ' Everything below, including the cast of the main window, runs inside this Try. A failure
        ' anywhere shows a message box and the method then returns normally, so the caller gets no
        ' exception and no result telling it whether a layer was added.
        Try
            ' The plot definition is taken from the application's main window, so this must run
            ' while that window is a MainWindow.
            Dim myDef As cPlotDefinition = CType(My.Application.MainWindow, MainWindow).myPlotDefinition

            ' With no current plot there is nothing to add a layer to. The user is told and the
            ' method returns before any licence check or change.
            If IsNothing(myDef.CurrentPlot) Then
                ' WPF's MessageBox.Show is modal, so execution waits here until the user presses
                ' OK. With only an OK button there is no answer to read back.
                MessageBox.Show("Select or create any plot.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                ' Leaving the Try block this way runs no handler, because the Catch below runs
                ' only when an exception is thrown.
                Exit Sub
            End If

            ' Each check below can only clear this flag, never set it back. The three tests look
            ' at different prefixes, so at most one of them matches a given name and the user sees
            ' one message.
            Dim TrueToContinue As Boolean = True
            ' Registered copies skip every restriction, so any name in the Select Case below can
            ' be added.
            If run.isRegistered = False Then

                ' Only names starting with "geom_" are checked against this allow list, and the
                ' match is exact. So variants such as geom_text_repel, geom_label_repel or
                ' geom_label are refused in the free edition even though a plain text geom is
                ' allowed. Names with other prefixes (theme_, scale_, coord_, facet_, annotate,
                ' labs, xlim, guides, north and so on) are never refused here.
                If GeomType.StartsWith("geom_") AndAlso
                    GeomType <> "geom_point" And
                    GeomType <> "geom_bar" And
                    GeomType <> "geom_col" And
                    GeomType <> "geom_text" And
                    GeomType <> "geom_line" And
                    GeomType <> "geom_path" Then
                    ' The message repeats the six names from the condition above by hand. A change
                    ' to the allow list needs the same change in this text, or users are shown a
                    ' list that differs from the one enforced.
                    MessageBox.Show("In free version you can use only following geometries - geom_point, geom_bar, geom_col, geom_text, geom_line and geom_path.", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
                    ' Clearing the flag does not stop the checks below from running. They still
                    ' test the name, but no geom name also starts with "stat_" or equals
                    ' "gg_custom", so no second message appears.
                    TrueToContinue = False
                End If

                ' Every statistical layer is refused in the free edition, whatever follows the
                ' prefix.
                If GeomType.StartsWith("stat_") Then
                    ' Here the flag is cleared before the message, the reverse of the geom check.
                    ' The order has no effect, because the flag is only read after all three
                    ' checks.
                    TrueToContinue = False
                    ' For example, "stat_bin" and "stat_bezier" both land here. The geom check
                    ' above passed over them because neither begins with "geom_".
                    MessageBox.Show("In free version you can not use statistical layers.", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
                End If

                ' Custom objects are refused by exact name. This name has neither prefix, so the
                ' two checks above do not catch it.
                If GeomType = "gg_custom" Then
                    ' Example: in the free edition "gg_custom" clears the flag here, while "theme"
                    ' and "annotate" pass all three tests untouched.
                    TrueToContinue = False
                    ' This is the last restriction. Any name not stopped by now goes on to the
                    ' Select Case, even one that matches no Case there.
                    MessageBox.Show("In free version you can not use custom objects and layers.", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
                End If

            End If

            ' Returning here happens before anything is added to the plot or redrawn, so a refused
            ' name leaves the current plot unchanged.
            If TrueToContinue = False Then Exit Sub

            ' Geoms are built with the current plot passed to their constructor. Stats, themes,
            ' scales, coords, facets and annotations are built without arguments. A name that
            ' matches no Case adds nothing to Objects.
            Select Case GeomType
                ' "geom_blank" begins with "geom_" and is not on the allow list, so only
                ' registered copies reach this Case. The same holds for every geom name below
                ' except the six allowed ones.
                Case "geom_blank" : myDef.CurrentPlot.Objects.Add(New geom_blank(myDef.CurrentPlot))
                ' "geom_point" is one of the six geoms open to every edition. Each call builds a
                ' new object, and nothing checks Objects for an existing point layer, so choosing
                ' it twice gives two separate layers.
                Case "geom_point" : myDef.CurrentPlot.Objects.Add(New geom_point(myDef.CurrentPlot))
                ' Open to every edition. It shares the allow list with geom_path further down, and
                ' each of the two is listed separately there.
                Case "geom_line" : myDef.CurrentPlot.Objects.Add(New geom_line(myDef.CurrentPlot))
                ' geom_bar and geom_col are separate entries on the allow list, so removing one
                ' from the list would not affect the other.
                Case "geom_bar" : myDef.CurrentPlot.Objects.Add(New geom_bar(myDef.CurrentPlot))
                Case "geom_col" : myDef.CurrentPlot.Objects.Add(New geom_col(myDef.CurrentPlot))
                ' Free edition example: "geom_area" starts with "geom_" and fails all six
                ' comparisons, so the warning lists the allowed names and the method exits before
                ' this line.
                Case "geom_area" : myDef.CurrentPlot.Objects.Add(New geom_area(myDef.CurrentPlot))
                ' "geom_text" is allowed, but "geom_text_repel" further down is not, because the
                ' allow list compares whole names rather than prefixes.
                Case "geom_text" : myDef.CurrentPlot.Objects.Add(New geom_text(myDef.CurrentPlot))
                Case "geom_polygon" : myDef.CurrentPlot.Objects.Add(New geom_polygon(myDef.CurrentPlot))
                ' Like every geom built with an argument here, this object gets CurrentPlot as a
                ' constructor argument. After LoadPlot it is also assigned CurrentPlot as parent,
                ' so both links name the same plot.
                Case "geom_abline" : myDef.CurrentPlot.Objects.Add(New geom_abline(myDef.CurrentPlot))
                ' The picker name "geom_bin_2d" maps to the class geom_bin2d, so the name and the
                ' class differ here.
                Case "geom_bin_2d" : myDef.CurrentPlot.Objects.Add(New geom_bin2d(myDef.CurrentPlot))
                ' "geom_boxplot" and "stat_boxplot" below are separate Cases that build different
                ' classes. The geom gets the plot in its constructor, and the stat does not.
                Case "geom_boxplot" : myDef.CurrentPlot.Objects.Add(New geom_boxplot(myDef.CurrentPlot))
                Case "geom_contour" : myDef.CurrentPlot.Objects.Add(New geom_contour(myDef.CurrentPlot))
                Case "geom_crossbar" : myDef.CurrentPlot.Objects.Add(New geom_crossbar(myDef.CurrentPlot))
                ' "geom_density" and "geom_density_2d" on the next line are distinct exact
                ' matches, so neither Case catches the other's name.
                Case "geom_density" : myDef.CurrentPlot.Objects.Add(New geom_density(myDef.CurrentPlot))
                Case "geom_density_2d" : myDef.CurrentPlot.Objects.Add(New geom_density_2d(myDef.CurrentPlot))
                Case "geom_dotplot" : myDef.CurrentPlot.Objects.Add(New geom_dotplot(myDef.CurrentPlot))
                Case "geom_errorbar" : myDef.CurrentPlot.Objects.Add(New geom_errorbar(myDef.CurrentPlot))
                Case "geom_errorbarh" : myDef.CurrentPlot.Objects.Add(New geom_errorbarh(myDef.CurrentPlot))
                Case "geom_freqpoly" : myDef.CurrentPlot.Objects.Add(New geom_freqpoly(myDef.CurrentPlot))
                Case "geom_hex" : myDef.CurrentPlot.Objects.Add(New geom_hex(myDef.CurrentPlot))
                ' Registered copies only. The name is not one of the six free geoms, so a free
                ' copy exits at the flag test above.
                Case "geom_histogram" : myDef.CurrentPlot.Objects.Add(New geom_histogram(myDef.CurrentPlot))
                Case "geom_hline" : myDef.CurrentPlot.Objects.Add(New geom_hline(myDef.CurrentPlot))
                Case "geom_linerange" : myDef.CurrentPlot.Objects.Add(New geom_linerange(myDef.CurrentPlot))
                ' "geom_map" here and "coord_map" further down are different names and classes.
                ' Only the geom is restricted, because "coord_" is not a gated prefix.
                Case "geom_map" : myDef.CurrentPlot.Objects.Add(New geom_map(myDef.CurrentPlot))
                Case "geom_path" : myDef.CurrentPlot.Objects.Add(New geom_path(myDef.CurrentPlot))
                Case "geom_pointrange" : myDef.CurrentPlot.Objects.Add(New geom_pointrange(myDef.CurrentPlot))
                Case "geom_quantile" : myDef.CurrentPlot.Objects.Add(New geom_quantile(myDef.CurrentPlot))
                Case "geom_raster" : myDef.CurrentPlot.Objects.Add(New geom_raster(myDef.CurrentPlot))
                Case "geom_rect" : myDef.CurrentPlot.Objects.Add(New geom_rect(myDef.CurrentPlot))
                Case "geom_ribbon" : myDef.CurrentPlot.Objects.Add(New geom_ribbon(myDef.CurrentPlot))
                Case "geom_rug" : myDef.CurrentPlot.Objects.Add(New geom_rug(myDef.CurrentPlot))
                Case "geom_segment" : myDef.CurrentPlot.Objects.Add(New geom_segment(myDef.CurrentPlot))
                ' The geom and "stat_smooth" further down are separate objects. Choosing one adds
                ' only that one, never its counterpart.
                Case "geom_smooth" : myDef.CurrentPlot.Objects.Add(New geom_smooth(myDef.CurrentPlot))
                Case "geom_step" : myDef.CurrentPlot.Objects.Add(New geom_step(myDef.CurrentPlot))
                Case "geom_tile" : myDef.CurrentPlot.Objects.Add(New geom_tile(myDef.CurrentPlot))
                Case "geom_violin" : myDef.CurrentPlot.Objects.Add(New geom_violin(myDef.CurrentPlot))
                Case "geom_vline" : myDef.CurrentPlot.Objects.Add(New geom_vline(myDef.CurrentPlot))
                Case "geom_count" : myDef.CurrentPlot.Objects.Add(New geom_count(myDef.CurrentPlot))
                Case "geom_curve" : myDef.CurrentPlot.Objects.Add(New geom_curve(myDef.CurrentPlot))
                ' "geom_label" is refused in the free edition even though "geom_text" is allowed,
                ' since only the six listed names pass.
                Case "geom_label" : myDef.CurrentPlot.Objects.Add(New geom_label(myDef.CurrentPlot))
                ' This is the last Case of the first geom group. Further geoms appear lower down,
                ' such as the repel, ridge and treemap kinds, and they follow the same rules.
                Case "geom_spoke" : myDef.CurrentPlot.Objects.Add(New geom_spoke(myDef.CurrentPlot))

                ' Every "stat_" name from here on can only be reached by registered copies,
                ' because all of them are refused earlier for unregistered ones.
                Case "stat_bin" : myDef.CurrentPlot.Objects.Add(New stat_bin())
                ' Here the name and the class agree (stat_bin_2d). The geom Case for "geom_bin_2d"
                ' above instead builds geom_bin2d.
                Case "stat_bin_2d" : myDef.CurrentPlot.Objects.Add(New stat_bin_2d())
                Case "stat_bin_hex" : myDef.CurrentPlot.Objects.Add(New stat_bin_hex())
                Case "stat_boxplot" : myDef.CurrentPlot.Objects.Add(New stat_boxplot())
                Case "stat_contour" : myDef.CurrentPlot.Objects.Add(New stat_contour())
                Case "stat_count" : myDef.CurrentPlot.Objects.Add(New stat_count())
                Case "stat_density" : myDef.CurrentPlot.Objects.Add(New stat_density())
                Case "stat_density_2d" : myDef.CurrentPlot.Objects.Add(New stat_density_2d())
                Case "stat_ecdf" : myDef.CurrentPlot.Objects.Add(New stat_ecdf())
                Case "stat_ellipse" : myDef.CurrentPlot.Objects.Add(New stat_ellipse())
                Case "stat_function" : myDef.CurrentPlot.Objects.Add(New stat_function())
                Case "stat_identity" : myDef.CurrentPlot.Objects.Add(New stat_identity())
                ' "stat_qq" and the "stat_qq_band", "stat_qq_line" and "stat_qq_point" names
                ' further down are separate exact names, each adding its own object.
                Case "stat_qq" : myDef.CurrentPlot.Objects.Add(New stat_qq())
                Case "stat_quantile" : myDef.CurrentPlot.Objects.Add(New stat_quantile())
                Case "stat_smooth" : myDef.CurrentPlot.Objects.Add(New stat_smooth())
                Case "stat_sum" : myDef.CurrentPlot.Objects.Add(New stat_sum())
                Case "stat_summary" : myDef.CurrentPlot.Objects.Add(New stat_summary())
                Case "stat_summary_bin" : myDef.CurrentPlot.Objects.Add(New stat_summary_bin())
                Case "stat_summary_hex" : myDef.CurrentPlot.Objects.Add(New stat_summary_hex())
                Case "stat_summary_2d" : myDef.CurrentPlot.Objects.Add(New stat_summary_2d())
                Case "stat_unique" : myDef.CurrentPlot.Objects.Add(New stat_unique())
                ' This ends the first stat group. Every entry in it needed registration to get
                ' past the prefix check.
                Case "stat_ydensity" : myDef.CurrentPlot.Objects.Add(New stat_ydensity())

                ' Adding a theme never removes an earlier one. Nothing in this method takes items
                ' out of Objects, so two theme picks leave two theme objects in the list.
                Case "theme_grey" : myDef.CurrentPlot.Objects.Add(New theme_grey())
                ' Both spellings create the same theme_grey class, so either name from the picker
                ' gives the same layer.
                Case "theme_gray" : myDef.CurrentPlot.Objects.Add(New theme_grey())
                ' All theme_ names pass the free-edition checks, which look only at the "geom_"
                ' and "stat_" prefixes and the exact name "gg_custom".
                Case "theme_bw" : myDef.CurrentPlot.Objects.Add(New theme_bw())
                Case "theme_linedraw" : myDef.CurrentPlot.Objects.Add(New theme_linedraw())
                Case "theme_light" : myDef.CurrentPlot.Objects.Add(New theme_light())
                Case "theme_minimal" : myDef.CurrentPlot.Objects.Add(New theme_minimal())
                Case "theme_classic" : myDef.CurrentPlot.Objects.Add(New theme_classic())
                Case "theme_dark" : myDef.CurrentPlot.Objects.Add(New theme_dark())
                Case "theme_void" : myDef.CurrentPlot.Objects.Add(New theme_void())
                ' The bare name "theme" creates a CustomTheme. It has no "theme_" prefix and is
                ' not "gg_custom", so the free edition allows it.
                Case "theme" : myDef.CurrentPlot.Objects.Add(New CustomTheme())

                ' Facet names are not gated, so every edition can add facet_grid and facet_wrap.
                Case "facet_grid" : myDef.CurrentPlot.Objects.Add(New facet_grid())
                Case "facet_wrap" : myDef.CurrentPlot.Objects.Add(New facet_wrap())

                ' Coord names are open to every edition. As with themes, a second coord is
                ' appended rather than replacing the first.
                Case "coord_cartesian" : myDef.CurrentPlot.Objects.Add(New coord_cartesian())
                Case "coord_fixed" : myDef.CurrentPlot.Objects.Add(New coord_fixed())
                Case "coord_flip" : myDef.CurrentPlot.Objects.Add(New coord_flip())
                Case "coord_trans" : myDef.CurrentPlot.Objects.Add(New coord_trans())
                Case "coord_polar" : myDef.CurrentPlot.Objects.Add(New coord_polar())
                Case "coord_quickmap" : myDef.CurrentPlot.Objects.Add(New coord_quickmap())
                ' coord_map takes no arguments, unlike geom_map above, which receives the plot.
                Case "coord_map" : myDef.CurrentPlot.Objects.Add(New coord_map())

                ' These names have no prefix and are not gated in the free edition.
                Case "labs" : myDef.CurrentPlot.Objects.Add(New labs())
                Case "xlim" : myDef.CurrentPlot.Objects.Add(New xlim())
                Case "ylim" : myDef.CurrentPlot.Objects.Add(New ylim())

                ' No scale_ name is gated, because the checks look only at the "geom_" and "stat_"
                ' prefixes and the exact name "gg_custom".
                Case "scale_x_discrete" : myDef.CurrentPlot.Objects.Add(New scale_x_discrete())
                Case "scale_y_discrete" : myDef.CurrentPlot.Objects.Add(New scale_y_discrete())
                Case "scale_x_continuous" : myDef.CurrentPlot.Objects.Add(New scale_x_continuous())
                Case "scale_y_continuous" : myDef.CurrentPlot.Objects.Add(New scale_y_continuous())
                Case "scale_x_log10" : myDef.CurrentPlot.Objects.Add(New scale_x_log10())
                Case "scale_y_log10" : myDef.CurrentPlot.Objects.Add(New scale_y_log10())
                Case "scale_x_reverse" : myDef.CurrentPlot.Objects.Add(New scale_x_reverse())
                Case "scale_y_reverse" : myDef.CurrentPlot.Objects.Add(New scale_y_reverse())
                Case "scale_x_sqrt" : myDef.CurrentPlot.Objects.Add(New scale_x_sqrt())
                Case "scale_y_sqrt" : myDef.CurrentPlot.Objects.Add(New scale_y_sqrt())
                ' Each axis has its own date, time and datetime Case, so an x scale and a y scale
                ' are two separate objects added by two calls.
                Case "scale_x_date" : myDef.CurrentPlot.Objects.Add(New scale_x_date())
                Case "scale_y_date" : myDef.CurrentPlot.Objects.Add(New scale_y_date())
                Case "scale_x_time" : myDef.CurrentPlot.Objects.Add(New scale_x_time())
                Case "scale_y_time" : myDef.CurrentPlot.Objects.Add(New scale_y_time())
                Case "scale_x_datetime" : myDef.CurrentPlot.Objects.Add(New scale_x_datetime())
                Case "scale_y_datetime" : myDef.CurrentPlot.Objects.Add(New scale_y_datetime())

                ' Colour and fill versions are separate names and classes. Only the spelling
                ' "colour" is handled, so a name such as "scale_color_gradient" matches no Case
                ' and adds nothing.
                Case "scale_colour_gradient" : myDef.CurrentPlot.Objects.Add(New scale_colour_gradient())
                Case "scale_fill_gradient" : myDef.CurrentPlot.Objects.Add(New scale_fill_gradient())
                Case "scale_colour_gradient2" : myDef.CurrentPlot.Objects.Add(New scale_colour_gradient2())
                Case "scale_fill_gradient2" : myDef.CurrentPlot.Objects.Add(New scale_fill_gradient2())
                Case "scale_colour_gradientn" : myDef.CurrentPlot.Objects.Add(New scale_colour_gradientn())
                Case "scale_fill_gradientn" : myDef.CurrentPlot.Objects.Add(New scale_fill_gradientn())

                ' The viridis, brewer, distiller, grey, hue, identity and manual scales below
                ' follow the same colour and fill pairing.
                Case "scale_colour_viridis" : myDef.CurrentPlot.Objects.Add(New scale_colour_viridis())
                Case "scale_fill_viridis" : myDef.CurrentPlot.Objects.Add(New scale_fill_viridis())
                Case "scale_colour_brewer" : myDef.CurrentPlot.Objects.Add(New scale_colour_brewer())
                Case "scale_fill_brewer" : myDef.CurrentPlot.Objects.Add(New scale_fill_brewer())
                Case "scale_colour_distiller" : myDef.CurrentPlot.Objects.Add(New scale_colour_distiller())
                Case "scale_fill_distiller" : myDef.CurrentPlot.Objects.Add(New scale_fill_distiller())
                Case "scale_colour_grey" : myDef.CurrentPlot.Objects.Add(New scale_colour_grey())
                Case "scale_fill_grey" : myDef.CurrentPlot.Objects.Add(New scale_fill_grey())
                Case "scale_colour_hue" : myDef.CurrentPlot.Objects.Add(New scale_colour_hue())
                Case "scale_fill_hue" : myDef.CurrentPlot.Objects.Add(New scale_fill_hue())
                Case "scale_colour_identity" : myDef.CurrentPlot.Objects.Add(New scale_colour_identity())
                Case "scale_fill_identity" : myDef.CurrentPlot.Objects.Add(New scale_fill_identity())
                Case "scale_colour_manual" : myDef.CurrentPlot.Objects.Add(New scale_colour_manual())
                Case "scale_fill_manual" : myDef.CurrentPlot.Objects.Add(New scale_fill_manual())

                ' The shape, linetype, alpha and size scales that follow take no arguments and are
                ' open to every edition.
                Case "scale_shape_identity" : myDef.CurrentPlot.Objects.Add(New scale_shape_identity())
                Case "scale_shape_discrete" : myDef.CurrentPlot.Objects.Add(New scale_shape_discrete())
                Case "scale_shape_manual" : myDef.CurrentPlot.Objects.Add(New scale_shape_manual())

                Case "scale_linetype_identity" : myDef.CurrentPlot.Objects.Add(New scale_linetype_identity())
                Case "scale_linetype_discrete" : myDef.CurrentPlot.Objects.Add(New scale_linetype_discrete())
                Case "scale_linetype_manual" : myDef.CurrentPlot.Objects.Add(New scale_linetype_manual())

                Case "scale_alpha_continuous" : myDef.CurrentPlot.Objects.Add(New scale_alpha_continuous())
                Case "scale_alpha_discrete" : myDef.CurrentPlot.Objects.Add(New scale_alpha_discrete())
                Case "scale_alpha_manual" : myDef.CurrentPlot.Objects.Add(New scale_alpha_manual())

                ' "scale_size", "scale_size_area" and "scale_radius" are three exact names.
                ' "scale_size_area" is matched only by its own Case, not by the shorter one.
                Case "scale_size" : myDef.CurrentPlot.Objects.Add(New scale_size())
                Case "scale_size_area" : myDef.CurrentPlot.Objects.Add(New scale_size_area())
                Case "scale_radius" : myDef.CurrentPlot.Objects.Add(New scale_radius())

                ' These are not gated in the free edition.
                Case "expand_limits" : myDef.CurrentPlot.Objects.Add(New expand_limits())
                Case "guides" : myDef.CurrentPlot.Objects.Add(New guides())

                ' This is reachable only when registered, because the same name is refused for the
                ' free edition above.
                Case "gg_custom" : myDef.CurrentPlot.Objects.Add(New gg_custom())

                ' Annotation names do not start with "geom_" or "stat_", so every edition can add
                ' them.
                Case "annotate" : myDef.CurrentPlot.Objects.Add(New annotate())
                Case "annotation_custom" : myDef.CurrentPlot.Objects.Add(New annotation_custom())
                Case "annotation_logticks" : myDef.CurrentPlot.Objects.Add(New annotation_logticks())
                Case "annotation_raster" : myDef.CurrentPlot.Objects.Add(New annotation_raster())

                ' These repel geoms take the plot like the other geoms, but they are not on the
                ' free allow list, so only registered copies reach them.
                Case "geom_text_repel" : myDef.CurrentPlot.Objects.Add(New geom_text_repel(myDef.CurrentPlot))
                Case "geom_label_repel" : myDef.CurrentPlot.Objects.Add(New geom_label_repel(myDef.CurrentPlot))

                ' The "stat_" prefix puts this stat and every stat name below behind registration,
                ' wherever it sits in this list.
                Case "stat_chull" : myDef.CurrentPlot.Objects.Add(New stat_chull())
                Case "stat_compare_means" : myDef.CurrentPlot.Objects.Add(New stat_compare_means())
                ' "stat_cor" is matched whole, so it does not collide with any longer stat name.
                Case "stat_cor" : myDef.CurrentPlot.Objects.Add(New stat_cor())
                Case "stat_mean" : myDef.CurrentPlot.Objects.Add(New stat_mean())
                Case "stat_stars" : myDef.CurrentPlot.Objects.Add(New stat_stars())

                ' "geom_density_ridges" and "geom_density_ridges2" are two exact names, and the
                ' second does not fall into this first Case.
                Case "geom_density_ridges" : myDef.CurrentPlot.Objects.Add(New geom_density_ridges(myDef.CurrentPlot))
                Case "geom_density_ridges2" : myDef.CurrentPlot.Objects.Add(New geom_density_ridges2(myDef.CurrentPlot))
                ' The gradient ridge geoms are restricted like the others, because the free allow
                ' list has no ridge names.
                Case "geom_density_ridges_gradient" : myDef.CurrentPlot.Objects.Add(New geom_density_ridges_gradient(myDef.CurrentPlot))
                Case "geom_ridgeline" : myDef.CurrentPlot.Objects.Add(New geom_ridgeline(myDef.CurrentPlot))
                Case "geom_vridgeline" : myDef.CurrentPlot.Objects.Add(New geom_vridgeline(myDef.CurrentPlot))
                Case "geom_ridgeline_gradient" : myDef.CurrentPlot.Objects.Add(New geom_ridgeline_gradient(myDef.CurrentPlot))
                ' "stat_density_ridges" is separate from "stat_density" above. Exact matching
                ' keeps the two apart.
                Case "stat_density_ridges" : myDef.CurrentPlot.Objects.Add(New stat_density_ridges())

                Case "stat_binline" : myDef.CurrentPlot.Objects.Add(New stat_binline())

                ' Each treemap name adds one object. Choosing "geom_treemap" does not also add the
                ' border or text layers, which need their own calls.
                Case "geom_treemap" : myDef.CurrentPlot.Objects.Add(New geom_treemap(myDef.CurrentPlot))
                Case "geom_treemap_subgroup_border" : myDef.CurrentPlot.Objects.Add(New geom_treemap_subgroup_border(myDef.CurrentPlot))
                Case "geom_treemap_subgroup_text" : myDef.CurrentPlot.Objects.Add(New geom_treemap_subgroup_text(myDef.CurrentPlot))
                Case "geom_treemap_text" : myDef.CurrentPlot.Objects.Add(New geom_treemap_text(myDef.CurrentPlot))
                Case "geom_fit_text" : myDef.CurrentPlot.Objects.Add(New geom_fit_text(myDef.CurrentPlot))
                ' Registered copies only, like every geom name outside the six on the allow list.
                Case "geom_mosaic" : myDef.CurrentPlot.Objects.Add(New geom_mosaic(myDef.CurrentPlot))

                ' These cyclical scales begin with "scale_", so the free edition can add them even
                ' though they come after restricted entries.
                Case "scale_alpha_cyclical" : myDef.CurrentPlot.Objects.Add(New scale_alpha_cyclical())
                Case "scale_colour_cyclical" : myDef.CurrentPlot.Objects.Add(New scale_colour_cyclical())
                Case "scale_fill_cyclical" : myDef.CurrentPlot.Objects.Add(New scale_fill_cyclical())
                Case "scale_linetype_cyclical" : myDef.CurrentPlot.Objects.Add(New scale_linetype_cyclical())
                Case "scale_size_cyclical" : myDef.CurrentPlot.Objects.Add(New scale_size_cyclical())

                ' These are not gated in the free edition.
                Case "north" : myDef.CurrentPlot.Objects.Add(New north())
                Case "scalebar" : myDef.CurrentPlot.Objects.Add(New scalebar())

                ' Registered only. The constructor receives the plot, as with the other geoms in
                ' this block.
                Case "geom_encircle" : myDef.CurrentPlot.Objects.Add(New geom_encircle(myDef.CurrentPlot))
                ' "annotate_textp" begins with neither gated prefix, so every edition can add it,
                ' as with "annotate".
                Case "annotate_textp" : myDef.CurrentPlot.Objects.Add(New annotate_textp())

                ' "coord_proj" is open to every edition, like the other coord names.
                Case "coord_proj" : myDef.CurrentPlot.Objects.Add(New coord_proj())

                ' The dumbbell and lollipop geoms both need registration, since neither is on the
                ' allow list.
                Case "geom_dumbbell" : myDef.CurrentPlot.Objects.Add(New geom_dumbbell(myDef.CurrentPlot))
                Case "geom_lollipop" : myDef.CurrentPlot.Objects.Add(New geom_lollipop(myDef.CurrentPlot))

                ' geom_xspline and stat_xspline on the next line are separate names. The geom is
                ' built with the plot, and the stat is built without it.
                Case "geom_xspline" : myDef.CurrentPlot.Objects.Add(New geom_xspline(myDef.CurrentPlot))
                Case "stat_xspline" : myDef.CurrentPlot.Objects.Add(New stat_xspline())

                ' Unlike the other geoms, these two are constructed without the plot. Their link
                ' to it comes only from the parent assignment after LoadPlot.
                Case "geom_emoji" : myDef.CurrentPlot.Objects.Add(New geom_emoji())
                ' Both of these still begin with "geom_" and are off the allow list, so the free
                ' edition refuses them before this point.
                Case "geom_fontawesome" : myDef.CurrentPlot.Objects.Add(New geom_fontawesome())

                ' "stat_bkde" and "stat_bkde2d" are distinct exact names, so "stat_bkde2d" does
                ' not fall into this Case.
                Case "stat_bkde" : myDef.CurrentPlot.Objects.Add(New stat_bkde())
                Case "geom_bkde" : myDef.CurrentPlot.Objects.Add(New geom_bkde(myDef.CurrentPlot))
                Case "stat_bkde2d" : myDef.CurrentPlot.Objects.Add(New stat_bkde2d())
                Case "geom_bkde2d" : myDef.CurrentPlot.Objects.Add(New geom_bkde2d(myDef.CurrentPlot))

                ' Registered only, through the "stat_" prefix check.
                Case "stat_ash" : myDef.CurrentPlot.Objects.Add(New stat_ash())

                ' The three stats here each add a single argument-free object and need
                ' registration.
                Case "stat_stepribbon" : myDef.CurrentPlot.Objects.Add(New stat_stepribbon())
                Case "stat_steamgraph" : myDef.CurrentPlot.Objects.Add(New stat_steamgraph())
                Case "stat_waterfall" : myDef.CurrentPlot.Objects.Add(New stat_waterfall())

                ' "stat_peaks" and "stat_valleys" are separate Cases. Adding both takes two calls.
                Case "stat_peaks" : myDef.CurrentPlot.Objects.Add(New stat_peaks())
                Case "stat_valleys" : myDef.CurrentPlot.Objects.Add(New stat_valleys())

                Case "stat_poly_eq" : myDef.CurrentPlot.Objects.Add(New stat_poly_eq())

                ' "stat_dens2d_filter_g" is matched by its own Case, not by this shorter one,
                ' because Case strings compare whole values.
                Case "stat_dens2d_filter" : myDef.CurrentPlot.Objects.Add(New stat_dens2d_filter())
                Case "stat_dens2d_filter_g" : myDef.CurrentPlot.Objects.Add(New stat_dens2d_filter_g())

                Case "stat_fit_deviations" : myDef.CurrentPlot.Objects.Add(New stat_fit_deviations())

                ' The pp band, line and point stats are three separate objects. Each call adds
                ' exactly one of them.
                Case "stat_pp_band" : myDef.CurrentPlot.Objects.Add(New stat_pp_band())
                Case "stat_pp_line" : myDef.CurrentPlot.Objects.Add(New stat_pp_line())
                Case "stat_pp_point" : myDef.CurrentPlot.Objects.Add(New stat_pp_point())

                ' These three qq stats are distinct from the plain "stat_qq" earlier in the list.
                Case "stat_qq_band" : myDef.CurrentPlot.Objects.Add(New stat_qq_band())
                Case "stat_qq_line" : myDef.CurrentPlot.Objects.Add(New stat_qq_line())
                Case "stat_qq_point" : myDef.CurrentPlot.Objects.Add(New stat_qq_point())

                ' "stat_horizon" and "geom_horizon" form a pair. Only the geom receives the plot
                ' in its constructor.
                Case "stat_horizon" : myDef.CurrentPlot.Objects.Add(New stat_horizon())
                Case "geom_horizon" : myDef.CurrentPlot.Objects.Add(New geom_horizon(myDef.CurrentPlot))

                ' "geom_arc" and "geom_arc_bar" are matched separately, so the longer name never
                ' reaches this Case.
                Case "geom_arc" : myDef.CurrentPlot.Objects.Add(New geom_arc(myDef.CurrentPlot))
                Case "geom_arc_bar" : myDef.CurrentPlot.Objects.Add(New geom_arc_bar(myDef.CurrentPlot))

                ' The geom gets the plot, and the stat on the following line does not, the same
                ' split as the other geom and stat pairs.
                Case "geom_bezier" : myDef.CurrentPlot.Objects.Add(New geom_bezier(myDef.CurrentPlot))
                ' "New stat_bezier" without parentheses calls the same parameterless constructor
                ' as "New stat_bezier()".
                Case "stat_bezier" : myDef.CurrentPlot.Objects.Add(New stat_bezier)

                ' The open and closed bspline names each have a geom and a stat Case, four objects
                ' in all, one per call.
                Case "geom_bspline" : myDef.CurrentPlot.Objects.Add(New geom_bspline(myDef.CurrentPlot))
                Case "stat_bspline" : myDef.CurrentPlot.Objects.Add(New stat_bspline)
                Case "geom_bspline_closed" : myDef.CurrentPlot.Objects.Add(New geom_bspline_closed(myDef.CurrentPlot))
                Case "stat_bspline_closed" : myDef.CurrentPlot.Objects.Add(New stat_bspline_closed)

                ' "geom_link" and "geom_link2" are separate exact names.
                Case "geom_link" : myDef.CurrentPlot.Objects.Add(New geom_link(myDef.CurrentPlot))
                Case "geom_link2" : myDef.CurrentPlot.Objects.Add(New geom_link2(myDef.CurrentPlot))

                ' "geom_circle" is built with the plot, and "stat_circle" without it.
                Case "geom_circle" : myDef.CurrentPlot.Objects.Add(New geom_circle(myDef.CurrentPlot))
                Case "stat_circle" : myDef.CurrentPlot.Objects.Add(New stat_circle)

                ' The sina geom and stat follow the same pattern. Both need registration.
                Case "geom_sina" : myDef.CurrentPlot.Objects.Add(New geom_sina(myDef.CurrentPlot))
                Case "stat_sina" : myDef.CurrentPlot.Objects.Add(New stat_sina)

                ' The two tile geoms and the summary stat each need registration, one because of
                ' "geom_" and the other because of "stat_".
                Case "geom_voronoi_tile" : myDef.CurrentPlot.Objects.Add(New geom_voronoi_tile(myDef.CurrentPlot))
                Case "geom_delaunay_tile" : myDef.CurrentPlot.Objects.Add(New geom_delaunay_tile(myDef.CurrentPlot))
                Case "stat_delvor_summary" : myDef.CurrentPlot.Objects.Add(New stat_delvor_summary)

                ' None of the four mark geoms is on the allow list, so each needs registration.
                Case "geom_mark_circle" : myDef.CurrentPlot.Objects.Add(New geom_mark_circle(myDef.CurrentPlot))
                Case "geom_mark_ellipsis" : myDef.CurrentPlot.Objects.Add(New geom_mark_ellipsis(myDef.CurrentPlot))
                Case "geom_mark_rect" : myDef.CurrentPlot.Objects.Add(New geom_mark_rect(myDef.CurrentPlot))
                Case "geom_mark_hull" : myDef.CurrentPlot.Objects.Add(New geom_mark_hull(myDef.CurrentPlot))

                ' These four facet names are not gated, so the free edition can add them even
                ' though nearby geoms are refused.
                Case "facet_grid_paginate" : myDef.CurrentPlot.Objects.Add(New facet_grid_paginate)
                Case "facet_wrap_paginate" : myDef.CurrentPlot.Objects.Add(New facet_wrap_paginate)
                Case "facet_zoom" : myDef.CurrentPlot.Objects.Add(New facet_zoom)
                Case "facet_geo" : myDef.CurrentPlot.Objects.Add(New facet_geo)

                ' The beeswarm and quasirandom geoms are restricted like every geom outside the
                ' allow list.
                Case "geom_beeswarm" : myDef.CurrentPlot.Objects.Add(New geom_beeswarm(myDef.CurrentPlot))
                Case "geom_quasirandom" : myDef.CurrentPlot.Objects.Add(New geom_quasirandom(myDef.CurrentPlot))

                ' Every theme in this block passes the free-edition checks, because only geoms,
                ' stats and "gg_custom" are restricted.
                Case "theme_base" : myDef.CurrentPlot.Objects.Add(New theme_base())
                Case "theme_calc" : myDef.CurrentPlot.Objects.Add(New theme_calc())
                Case "theme_economist" : myDef.CurrentPlot.Objects.Add(New theme_economist())
                Case "theme_economist_white" : myDef.CurrentPlot.Objects.Add(New theme_economist_white())
                Case "theme_excel" : myDef.CurrentPlot.Objects.Add(New theme_excel())
                Case "theme_few" : myDef.CurrentPlot.Objects.Add(New theme_few())
                Case "theme_fivethirtyeight" : myDef.CurrentPlot.Objects.Add(New theme_fivethirtyeight())
                Case "theme_foundation" : myDef.CurrentPlot.Objects.Add(New theme_foundation())
                Case "theme_gdocs" : myDef.CurrentPlot.Objects.Add(New theme_gdocs())
                Case "theme_hc" : myDef.CurrentPlot.Objects.Add(New theme_hc())
                Case "theme_igray" : myDef.CurrentPlot.Objects.Add(New theme_igray())
                Case "theme_map" : myDef.CurrentPlot.Objects.Add(New theme_map())
                Case "theme_pander" : myDef.CurrentPlot.Objects.Add(New theme_pander())
                Case "theme_par" : myDef.CurrentPlot.Objects.Add(New theme_par())
                Case "theme_solarized" : myDef.CurrentPlot.Objects.Add(New theme_solarized())
                Case "theme_solarized_2" : myDef.CurrentPlot.Objects.Add(New theme_solarized_2())
                Case "theme_solid" : myDef.CurrentPlot.Objects.Add(New theme_solid())
                Case "theme_stata" : myDef.CurrentPlot.Objects.Add(New theme_stata())
                Case "theme_tufte" : myDef.CurrentPlot.Objects.Add(New theme_tufte())
                Case "theme_wsj" : myDef.CurrentPlot.Objects.Add(New theme_wsj())

                ' Colour and fill versions come in pairs here too. Each name adds a single scale,
                ' so setting both aesthetics takes two calls.
                Case "scale_colour_calc" : myDef.CurrentPlot.Objects.Add(New scale_colour_calc())
                Case "scale_fill_calc" : myDef.CurrentPlot.Objects.Add(New scale_fill_calc())
                Case "scale_colour_canva" : myDef.CurrentPlot.Objects.Add(New scale_colour_canva())
                Case "scale_fill_canva" : myDef.CurrentPlot.Objects.Add(New scale_fill_canva())
                Case "scale_colour_colorblind" : myDef.CurrentPlot.Objects.Add(New scale_colour_colorblind())
                Case "scale_fill_colorblind" : myDef.CurrentPlot.Objects.Add(New scale_fill_colorblind())
                Case "scale_colour_economist" : myDef.CurrentPlot.Objects.Add(New scale_colour_economist())
                Case "scale_fill_economist" : myDef.CurrentPlot.Objects.Add(New scale_fill_economist())
                Case "scale_colour_excel" : myDef.CurrentPlot.Objects.Add(New scale_colour_excel())
                Case "scale_fill_excel" : myDef.CurrentPlot.Objects.Add(New scale_fill_excel())
                Case "scale_colour_few" : myDef.CurrentPlot.Objects.Add(New scale_colour_few())
                Case "scale_fill_few" : myDef.CurrentPlot.Objects.Add(New scale_fill_few())
                Case "scale_colour_fivethirtyeight" : myDef.CurrentPlot.Objects.Add(New scale_colour_fivethirtyeight())
                Case "scale_fill_fivethirtyeight" : myDef.CurrentPlot.Objects.Add(New scale_fill_fivethirtyeight())
                Case "scale_colour_gdocs" : myDef.CurrentPlot.Objects.Add(New scale_colour_gdocs())
                Case "scale_fill_gdocs" : myDef.CurrentPlot.Objects.Add(New scale_fill_gdocs())
                Case "scale_colour_hc" : myDef.CurrentPlot.Objects.Add(New scale_colour_hc())
                Case "scale_fill_hc" : myDef.CurrentPlot.Objects.Add(New scale_fill_hc())
                Case "scale_colour_pander" : myDef.CurrentPlot.Objects.Add(New scale_colour_pander())
                Case "scale_fill_pander" : myDef.CurrentPlot.Objects.Add(New scale_fill_pander())
                Case "scale_colour_ptol" : myDef.CurrentPlot.Objects.Add(New scale_colour_ptol())
                Case "scale_fill_ptol" : myDef.CurrentPlot.Objects.Add(New scale_fill_ptol())
                Case "scale_colour_solarized" : myDef.CurrentPlot.Objects.Add(New scale_colour_solarized())
                Case "scale_fill_solarized" : myDef.CurrentPlot.Objects.Add(New scale_fill_solarized())
                Case "scale_colour_stata" : myDef.CurrentPlot.Objects.Add(New scale_colour_stata())
                Case "scale_fill_stata" : myDef.CurrentPlot.Objects.Add(New scale_fill_stata())
                Case "scale_colour_tableau" : myDef.CurrentPlot.Objects.Add(New scale_colour_tableau())
                Case "scale_fill_tableau" : myDef.CurrentPlot.Objects.Add(New scale_fill_tableau())
                Case "scale_colour_wsj" : myDef.CurrentPlot.Objects.Add(New scale_colour_wsj())
                Case "scale_fill_wsj" : myDef.CurrentPlot.Objects.Add(New scale_fill_wsj())

                ' geom_rangeframe and geom_tufteboxplot are the last Cases, and both need
                ' registration. A name that matches none of the Cases leaves the Select with
                ' Objects unchanged.
                Case "geom_rangeframe" : myDef.CurrentPlot.Objects.Add(New geom_rangeframe(myDef.CurrentPlot))
                Case "geom_tufteboxplot" : myDef.CurrentPlot.Objects.Add(New geom_tufteboxplot(myDef.CurrentPlot))
            End Select

            ' The plot is reloaded after the new object is in Objects, so the redraw includes it.
            myDef.LoadPlot(Nothing)
            ' This relies on Add appending, so the last item is the object created by the Select
            ' Case above. Parent is set here for every kind, including the geoms that already
            ' received the plot in their constructor and those, such as geom_emoji, that did not.
            myDef.CurrentPlot.Objects(myDef.CurrentPlot.Objects.Count - 1).parent = myDef.CurrentPlot

        Catch ex As Exception
            ' Only the message text reaches the user. If the failure comes from LoadPlot or from
            ' the parent assignment, the object added by the Select Case stays in Objects, because
            ' nothing here removes it.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)

        End Try

    End Sub
#End Region
End Module
