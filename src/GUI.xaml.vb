Imports Norvetix.DataClass
Imports System.Windows


Partial Public Class win_PairsPlot_Panel
    Inherits Window

    ''' <summary>
    ''' Handler shared by every add-element menu entry. The entry's Tag string picks which plot
    ''' element is created and added to CurrentPlot.Objects, and then the panel is redrawn. Nothing
    ''' checks whether an element of the same kind is already in the list, so choosing the same
    ''' entry twice adds two instances.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Any exception from building the element, adding it or refreshing the panel is caught and
        ' shown in a message box. If the failure comes before Add,
        ' CurrentPlot is unchanged. If it comes from RefreshPanel, the element is already added
        ' but the panel is not redrawn.
        Try
            ' sender is typed as Object, so Tag is read by late binding. A sender without a Tag
            ' member raises an exception that the Catch below reports. The match is against the
            ' exact Tag text set on the menu item. A tag changed on the menu side must be changed
            ' here too, or the entry silently does nothing. A tag that matches no Case adds
            ' nothing but still reaches RefreshPanel.
            Select Case CStr(sender.Tag)

                ' Layer types receive CurrentPlot in their constructor. Statistics, themes,
                ' scales, facets, coordinate systems and annotations are built with no arguments.
                ' A new Case must follow whichever shape the class's own constructor has, not the
                ' prefix of its name.
                Case "geom_blank"
                    ' New runs before Add, so a constructor that throws leaves Objects untouched.
                    CurrentPlot.Objects.Add(New DataClass.geom_blank(CurrentPlot))
                Case "geom_point"
                    CurrentPlot.Objects.Add(New DataClass.geom_point(CurrentPlot))
                ' geom_line and geom_path, further down, are separate tags and classes. Each entry
                ' creates only its own element.
                Case "geom_line"
                    CurrentPlot.Objects.Add(New DataClass.geom_line(CurrentPlot))
                ' geom_bar and geom_col each have their own Case. Picking one never adds the
                ' other, and picking both adds two independent elements in click order.
                Case "geom_bar"
                    CurrentPlot.Objects.Add(New DataClass.geom_bar(CurrentPlot))
                ' The constructor gets CurrentPlot while the new object is not yet in
                ' CurrentPlot.Objects. A constructor that counts or scans Objects sees the list
                ' without itself: with three elements already present it sees Count 3, and the
                ' list holds 4 only after Add returns.
                Case "geom_col"
                    CurrentPlot.Objects.Add(New DataClass.geom_col(CurrentPlot))
                ' Each Case here has the same two steps: construct, then Add to the end of
                ' Objects. The new element therefore lands last, and the parent assignment after
                ' RefreshPanel relies on that.
                Case "geom_area"
                    CurrentPlot.Objects.Add(New DataClass.geom_area(CurrentPlot))
                ' geom_text and geom_label are distinct tags, as are geom_text_repel and
                ' geom_label_repel further down. No Case tests a prefix, so the longer tags never
                ' fall into these shorter ones.
                Case "geom_text"
                    CurrentPlot.Objects.Add(New DataClass.geom_text(CurrentPlot))
                Case "geom_polygon"
                    CurrentPlot.Objects.Add(New DataClass.geom_polygon(CurrentPlot))
                ' geom_abline, geom_hline and geom_vline are separate entries spread through the
                ' list rather than grouped, so finding one does not put the others next to it.
                Case "geom_abline"
                    CurrentPlot.Objects.Add(New DataClass.geom_abline(CurrentPlot))
                ' The tag and the class name differ here, with an underscore before 2d only in the
                ' tag. Renaming either one without the other breaks this entry.
                Case "geom_bin_2d"
                    CurrentPlot.Objects.Add(New DataClass.geom_bin2d(CurrentPlot))
                Case "geom_boxplot"
                    CurrentPlot.Objects.Add(New DataClass.geom_boxplot(CurrentPlot))
                Case "geom_contour"
                    CurrentPlot.Objects.Add(New DataClass.geom_contour(CurrentPlot))
                Case "geom_crossbar"
                    CurrentPlot.Objects.Add(New DataClass.geom_crossbar(CurrentPlot))
                ' geom_density here and geom_density_2d below are separate exact tags. The plain
                ' name does not match the _2d tag, so each menu entry must carry its full text.
                Case "geom_density"
                    CurrentPlot.Objects.Add(New DataClass.geom_density(CurrentPlot))
                ' Unlike geom_bin2d, this class keeps the underscore before 2d, so its tag and
                ' class name are identical.
                Case "geom_density_2d"
                    CurrentPlot.Objects.Add(New DataClass.geom_density_2d(CurrentPlot))
                Case "geom_dotplot"
                    CurrentPlot.Objects.Add(New DataClass.geom_dotplot(CurrentPlot))
                Case "geom_errorbar"
                    CurrentPlot.Objects.Add(New DataClass.geom_errorbar(CurrentPlot))
                ' The geom_errorbarh tag begins with the full text of geom_errorbar, but Select
                ' Case compares whole strings. Each tag reaches only its own Case, and the order
                ' of these two Cases does not matter.
                Case "geom_errorbarh"
                    CurrentPlot.Objects.Add(New DataClass.geom_errorbarh(CurrentPlot))
                Case "geom_freqpoly"
                    CurrentPlot.Objects.Add(New DataClass.geom_freqpoly(CurrentPlot))
                Case "geom_hex"
                    CurrentPlot.Objects.Add(New DataClass.geom_hex(CurrentPlot))
                ' geom_histogram and geom_freqpoly are independent entries. Each click adds one
                ' element, and none replaces another.
                Case "geom_histogram"
                    CurrentPlot.Objects.Add(New DataClass.geom_histogram(CurrentPlot))
                Case "geom_hline"
                    CurrentPlot.Objects.Add(New DataClass.geom_hline(CurrentPlot))
                Case "geom_linerange"
                    CurrentPlot.Objects.Add(New DataClass.geom_linerange(CurrentPlot))
                ' geom_map gets CurrentPlot like the other layers. The coord_map, coord_quickmap
                ' and coord_proj entries are built without it and are added as separate elements.
                Case "geom_map"
                    CurrentPlot.Objects.Add(New DataClass.geom_map(CurrentPlot))
                Case "geom_path"
                    CurrentPlot.Objects.Add(New DataClass.geom_path(CurrentPlot))
                Case "geom_pointrange"
                    CurrentPlot.Objects.Add(New DataClass.geom_pointrange(CurrentPlot))
                Case "geom_quantile"
                    CurrentPlot.Objects.Add(New DataClass.geom_quantile(CurrentPlot))
                Case "geom_raster"
                    CurrentPlot.Objects.Add(New DataClass.geom_raster(CurrentPlot))
                Case "geom_rect"
                    CurrentPlot.Objects.Add(New DataClass.geom_rect(CurrentPlot))
                Case "geom_ribbon"
                    CurrentPlot.Objects.Add(New DataClass.geom_ribbon(CurrentPlot))
                Case "geom_rug"
                    CurrentPlot.Objects.Add(New DataClass.geom_rug(CurrentPlot))
                Case "geom_segment"
                    CurrentPlot.Objects.Add(New DataClass.geom_segment(CurrentPlot))
                ' geom_smooth and stat_smooth are two entries. Choosing both leaves a layer built
                ' with CurrentPlot and a statistic built with no arguments side by side in
                ' Objects.
                Case "geom_smooth"
                    CurrentPlot.Objects.Add(New DataClass.geom_smooth(CurrentPlot))
                Case "geom_step"
                    CurrentPlot.Objects.Add(New DataClass.geom_step(CurrentPlot))
                Case "geom_tile"
                    CurrentPlot.Objects.Add(New DataClass.geom_tile(CurrentPlot))
                Case "geom_violin"
                    CurrentPlot.Objects.Add(New DataClass.geom_violin(CurrentPlot))
                Case "geom_vline"
                    CurrentPlot.Objects.Add(New DataClass.geom_vline(CurrentPlot))
                ' Position within Select Case only matters for tags that repeat, and none of the
                ' tags in this block repeat. Cases can be reordered or regrouped without changing
                ' which element a tag creates.
                Case "geom_count"
                    CurrentPlot.Objects.Add(New DataClass.geom_count(CurrentPlot))
                Case "geom_curve"
                    CurrentPlot.Objects.Add(New DataClass.geom_curve(CurrentPlot))
                Case "geom_label"
                    CurrentPlot.Objects.Add(New DataClass.geom_label(CurrentPlot))
                Case "geom_spoke"
                    CurrentPlot.Objects.Add(New DataClass.geom_spoke(CurrentPlot))
                ' From here on, statistics are built with empty argument lists. The only link to
                ' the plot they get from this handler is the parent assignment after RefreshPanel.
                ' Until that line runs, a new statistic holds no reference to CurrentPlot from
                ' here.
                Case "stat_bin"
                    CurrentPlot.Objects.Add(New DataClass.stat_bin())
                ' Compare geom_bin_2d above. Here the tag and class are both stat_bin_2d, while
                ' that layer uses class geom_bin2d. Copying the layer Case as a template for a new
                ' 2d entry would carry that naming difference over.
                Case "stat_bin_2d"
                    CurrentPlot.Objects.Add(New DataClass.stat_bin_2d())
                ' stat_bin_hex and geom_hex are related by name only. Adding one does not add the
                ' other.
                Case "stat_bin_hex"
                    CurrentPlot.Objects.Add(New DataClass.stat_bin_hex())
                Case "stat_boxplot"
                    CurrentPlot.Objects.Add(New DataClass.stat_boxplot())
                Case "stat_contour"
                    CurrentPlot.Objects.Add(New DataClass.stat_contour())
                Case "stat_count"
                    CurrentPlot.Objects.Add(New DataClass.stat_count())
                Case "stat_density"
                    CurrentPlot.Objects.Add(New DataClass.stat_density())
                Case "stat_density_2d"
                    CurrentPlot.Objects.Add(New DataClass.stat_density_2d())
                Case "stat_ecdf"
                    CurrentPlot.Objects.Add(New DataClass.stat_ecdf())
                Case "stat_ellipse"
                    CurrentPlot.Objects.Add(New DataClass.stat_ellipse())
                Case "stat_function"
                    CurrentPlot.Objects.Add(New DataClass.stat_function())
                Case "stat_identity"
                    CurrentPlot.Objects.Add(New DataClass.stat_identity())
                ' stat_qq is a single tag. stat_qq_band, stat_qq_line and stat_qq_point further
                ' down are separate Cases, and whole-string matching keeps them apart from this
                ' one.
                Case "stat_qq"
                    CurrentPlot.Objects.Add(New DataClass.stat_qq())
                Case "stat_quantile"
                    CurrentPlot.Objects.Add(New DataClass.stat_quantile())
                Case "stat_smooth"
                    CurrentPlot.Objects.Add(New DataClass.stat_smooth())
                Case "stat_sum"
                    CurrentPlot.Objects.Add(New DataClass.stat_sum())
                ' stat_summary, stat_summary_bin, stat_summary_hex and stat_summary_2d share a
                ' prefix, but each has its own exact tag and class. stat_sum above is also a
                ' prefix of all four and still matches only itself.
                Case "stat_summary"
                    CurrentPlot.Objects.Add(New DataClass.stat_summary())
                Case "stat_summary_bin"
                    CurrentPlot.Objects.Add(New DataClass.stat_summary_bin())
                Case "stat_summary_hex"
                    CurrentPlot.Objects.Add(New DataClass.stat_summary_hex())
                Case "stat_summary_2d"
                    CurrentPlot.Objects.Add(New DataClass.stat_summary_2d())
                Case "stat_unique"
                    CurrentPlot.Objects.Add(New DataClass.stat_unique())
                Case "stat_ydensity"
                    CurrentPlot.Objects.Add(New DataClass.stat_ydensity())
                ' The "theme_grey" and "theme_gray" spellings both create a theme_grey element, so
                ' a menu item may carry either tag.
                Case "theme_grey"
                    CurrentPlot.Objects.Add(New DataClass.theme_grey())
                Case "theme_gray"
                    CurrentPlot.Objects.Add(New DataClass.theme_grey())
                ' Themes are appended like every other element. This handler only adds, so
                ' choosing theme_dark and then theme_bw leaves both in Objects, with theme_bw at
                ' the end. How two themes combine is up to the code that reads Objects.
                Case "theme_bw"
                    CurrentPlot.Objects.Add(New DataClass.theme_bw())
                Case "theme_linedraw"
                    CurrentPlot.Objects.Add(New DataClass.theme_linedraw())
                Case "theme_light"
                    CurrentPlot.Objects.Add(New DataClass.theme_light())
                Case "theme_minimal"
                    CurrentPlot.Objects.Add(New DataClass.theme_minimal())
                Case "theme_classic"
                    CurrentPlot.Objects.Add(New DataClass.theme_classic())
                Case "theme_dark"
                    CurrentPlot.Objects.Add(New DataClass.theme_dark())
                Case "theme_void"
                    CurrentPlot.Objects.Add(New DataClass.theme_void())
                ' The bare "theme" tag creates a CustomTheme. This class name does not follow the
                ' tag, so a search by tag text will not find the class.
                Case "theme"
                    CurrentPlot.Objects.Add(New DataClass.CustomTheme())
                ' facet_grid and facet_wrap can both be added, because this method does not check
                ' for an existing facet. The paginate variants, facet_zoom and facet_geo come much
                ' later in the list.
                Case "facet_grid"
                    CurrentPlot.Objects.Add(New DataClass.facet_grid())
                Case "facet_wrap"
                    CurrentPlot.Objects.Add(New DataClass.facet_wrap())
                ' The coordinate-system entries take no arguments, like the themes. Each click
                ' appends one more, and any earlier coordinate element stays in the list.
                Case "coord_cartesian"
                    CurrentPlot.Objects.Add(New DataClass.coord_cartesian())
                Case "coord_fixed"
                    CurrentPlot.Objects.Add(New DataClass.coord_fixed())
                Case "coord_flip"
                    CurrentPlot.Objects.Add(New DataClass.coord_flip())
                Case "coord_trans"
                    CurrentPlot.Objects.Add(New DataClass.coord_trans())
                Case "coord_polar"
                    CurrentPlot.Objects.Add(New DataClass.coord_polar())
                Case "coord_quickmap"
                    CurrentPlot.Objects.Add(New DataClass.coord_quickmap())
                Case "coord_map"
                    CurrentPlot.Objects.Add(New DataClass.coord_map())
                ' labs, xlim and ylim are built with no arguments, so nothing from the plot or the
                ' menu item goes into them here.
                Case "labs"
                    CurrentPlot.Objects.Add(New DataClass.labs())
                Case "xlim"
                    CurrentPlot.Objects.Add(New DataClass.xlim())
                Case "ylim"
                    CurrentPlot.Objects.Add(New DataClass.ylim())
                ' Scales come in x and y pairs, each pair being two separate tags and classes.
                ' Choosing scale_x_discrete does nothing for the y axis, so each axis needs its
                ' own menu item.
                Case "scale_x_discrete"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_discrete())
                Case "scale_y_discrete"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_discrete())
                Case "scale_x_continuous"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_continuous())
                Case "scale_y_continuous"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_continuous())
                ' The log10, reverse and sqrt forms exist once per axis. For example, scale_y_sqrt
                ' adds a y element and leaves x alone.
                Case "scale_x_log10"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_log10())
                Case "scale_y_log10"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_log10())
                Case "scale_x_reverse"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_reverse())
                Case "scale_y_reverse"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_reverse())
                Case "scale_x_sqrt"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_sqrt())
                Case "scale_y_sqrt"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_sqrt())
                ' scale_x_date is a prefix of scale_x_datetime, and the same holds for the y pair.
                ' Whole-string comparison still sends each tag only to its own Case.
                Case "scale_x_date"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_date())
                Case "scale_y_date"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_date())
                Case "scale_x_time"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_time())
                Case "scale_y_time"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_time())
                Case "scale_x_datetime"
                    CurrentPlot.Objects.Add(New DataClass.scale_x_datetime())
                Case "scale_y_datetime"
                    CurrentPlot.Objects.Add(New DataClass.scale_y_datetime())
                ' Colour scales use the spelling colour in both tag and class. A tag written as
                ' scale_color_gradient matches no Case: nothing is added and RefreshPanel still
                ' runs.
                Case "scale_colour_gradient"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_gradient())
                Case "scale_fill_gradient"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_gradient())
                ' gradient, gradient2 and gradientn differ only at the end. Each tag matches just
                ' its own Case because the whole string is compared.
                Case "scale_colour_gradient2"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_gradient2())
                Case "scale_fill_gradient2"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_gradient2())
                Case "scale_colour_gradientn"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_gradientn())
                Case "scale_fill_gradientn"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_gradientn())
                ' Each colour entry is followed by its fill twin. The two are independent classes,
                ' so adding one does not add the other.
                Case "scale_colour_viridis"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_viridis())
                Case "scale_fill_viridis"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_viridis())
                Case "scale_colour_brewer"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_brewer())
                Case "scale_fill_brewer"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_brewer())
                Case "scale_colour_distiller"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_distiller())
                Case "scale_fill_distiller"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_distiller())
                ' scale_colour_grey and scale_fill_grey build their own classes. They share only
                ' part of a name with the theme_grey entries above.
                Case "scale_colour_grey"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_grey())
                Case "scale_fill_grey"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_grey())
                Case "scale_colour_hue"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_hue())
                Case "scale_fill_hue"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_hue())
                Case "scale_colour_identity"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_identity())
                Case "scale_fill_identity"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_identity())
                Case "scale_colour_manual"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_manual())
                Case "scale_fill_manual"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_manual())
                ' Shape and linetype scales come in identity, discrete and manual forms. Alpha,
                ' just below, has continuous, discrete and manual forms instead.
                Case "scale_shape_identity"
                    CurrentPlot.Objects.Add(New DataClass.scale_shape_identity())
                Case "scale_shape_discrete"
                    CurrentPlot.Objects.Add(New DataClass.scale_shape_discrete())
                Case "scale_shape_manual"
                    CurrentPlot.Objects.Add(New DataClass.scale_shape_manual())
                Case "scale_linetype_identity"
                    CurrentPlot.Objects.Add(New DataClass.scale_linetype_identity())
                Case "scale_linetype_discrete"
                    CurrentPlot.Objects.Add(New DataClass.scale_linetype_discrete())
                Case "scale_linetype_manual"
                    CurrentPlot.Objects.Add(New DataClass.scale_linetype_manual())
                Case "scale_alpha_continuous"
                    CurrentPlot.Objects.Add(New DataClass.scale_alpha_continuous())
                Case "scale_alpha_discrete"
                    CurrentPlot.Objects.Add(New DataClass.scale_alpha_discrete())
                Case "scale_alpha_manual"
                    CurrentPlot.Objects.Add(New DataClass.scale_alpha_manual())
                ' scale_size is a prefix of scale_size_area and of scale_size_cyclical further
                ' down. Whole-string matching keeps the three apart.
                Case "scale_size"
                    CurrentPlot.Objects.Add(New DataClass.scale_size())
                Case "scale_size_area"
                    CurrentPlot.Objects.Add(New DataClass.scale_size_area())
                Case "scale_radius"
                    CurrentPlot.Objects.Add(New DataClass.scale_radius())
                ' expand_limits and guides are built with no arguments, like the scales before
                ' them.
                Case "expand_limits"
                    CurrentPlot.Objects.Add(New DataClass.expand_limits())
                Case "guides"
                    CurrentPlot.Objects.Add(New DataClass.guides())
                ' gg_custom, like CustomTheme, takes no constructor arguments. Unlike CustomTheme,
                ' its tag and class name are the same text.
                Case "gg_custom"
                    CurrentPlot.Objects.Add(New DataClass.gg_custom())
                ' annotate is matched exactly, so the later annotate_textp tag never lands here.
                Case "annotate"
                    CurrentPlot.Objects.Add(New DataClass.annotate())
                ' annotation_custom, annotation_logticks and annotation_raster take no arguments
                ' and are appended like the rest.
                Case "annotation_custom"
                    CurrentPlot.Objects.Add(New DataClass.annotation_custom())
                Case "annotation_logticks"
                    CurrentPlot.Objects.Add(New DataClass.annotation_logticks())
                Case "annotation_raster"
                    CurrentPlot.Objects.Add(New DataClass.annotation_raster())

                ' Blank lines here only group related cases and have no effect on matching. Select
                ' Case runs the first equal Case, and each tag appears once in this list.
                Case "geom_text_repel"
                    ' The repel layers take CurrentPlot, keeping the layer constructor shape even
                    ' though they start a block that mixes layers and statistics.
                    CurrentPlot.Objects.Add(New DataClass.geom_text_repel(CurrentPlot))
                Case "geom_label_repel"
                    CurrentPlot.Objects.Add(New DataClass.geom_label_repel(CurrentPlot))
                ' This run of statistics takes no arguments. stat_mean is its own tag and is not
                ' reached by stat_summary or stat_sum above.
                Case "stat_chull"
                    CurrentPlot.Objects.Add(New DataClass.stat_chull())
                Case "stat_compare_means"
                    CurrentPlot.Objects.Add(New DataClass.stat_compare_means())
                Case "stat_cor"
                    CurrentPlot.Objects.Add(New DataClass.stat_cor())
                Case "stat_mean"
                    CurrentPlot.Objects.Add(New DataClass.stat_mean())
                Case "stat_stars"
                    CurrentPlot.Objects.Add(New DataClass.stat_stars())

                ' The ridge entries mix layers and statistics: the geom_ ones get CurrentPlot,
                ' while stat_density_ridges and stat_binline do not. geom_density_ridges is a
                ' prefix of geom_density_ridges_gradient and geom_density_ridges2, yet each of the
                ' three matches only itself.
                Case "geom_density_ridges"
                    CurrentPlot.Objects.Add(New DataClass.geom_density_ridges(CurrentPlot))
                Case "geom_density_ridges_gradient"
                    CurrentPlot.Objects.Add(New DataClass.geom_density_ridges_gradient(CurrentPlot))
                Case "geom_density_ridges2"
                    CurrentPlot.Objects.Add(New DataClass.geom_density_ridges2(CurrentPlot))
                Case "geom_ridgeline"
                    CurrentPlot.Objects.Add(New DataClass.geom_ridgeline(CurrentPlot))
                Case "geom_ridgeline_gradient"
                    CurrentPlot.Objects.Add(New DataClass.geom_ridgeline_gradient(CurrentPlot))
                Case "stat_density_ridges"
                    CurrentPlot.Objects.Add(New DataClass.stat_density_ridges())
                Case "stat_binline"
                    CurrentPlot.Objects.Add(New DataClass.stat_binline())

                ' Every treemap tag in this block passes CurrentPlot. geom_treemap_subgroup_border
                ' and geom_treemap_subgroup_text share a long prefix, so a menu tag with a slip
                ' near its end matches nothing rather than its sibling.
                Case "geom_treemap"
                    CurrentPlot.Objects.Add(New DataClass.geom_treemap(CurrentPlot))
                Case "geom_treemap_subgroup_border"
                    CurrentPlot.Objects.Add(New DataClass.geom_treemap_subgroup_border(CurrentPlot))
                Case "geom_treemap_subgroup_text"
                    CurrentPlot.Objects.Add(New DataClass.geom_treemap_subgroup_text(CurrentPlot))
                Case "geom_treemap_text"
                    CurrentPlot.Objects.Add(New DataClass.geom_treemap_text(CurrentPlot))
                ' geom_fit_text and geom_mosaic are layers and take CurrentPlot.
                Case "geom_fit_text"
                    CurrentPlot.Objects.Add(New DataClass.geom_fit_text(CurrentPlot))
                Case "geom_mosaic"
                    CurrentPlot.Objects.Add(New DataClass.geom_mosaic(CurrentPlot))

                ' The cyclical scales take no arguments. Their tags end in _cyclical, which keeps
                ' scale_size_cyclical apart from scale_size.
                Case "scale_alpha_cyclical"
                    CurrentPlot.Objects.Add(New DataClass.scale_alpha_cyclical())
                Case "scale_colour_cyclical"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_cyclical())
                Case "scale_fill_cyclical"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_cyclical())
                Case "scale_linetype_cyclical"
                    CurrentPlot.Objects.Add(New DataClass.scale_linetype_cyclical())
                Case "scale_size_cyclical"
                    CurrentPlot.Objects.Add(New DataClass.scale_size_cyclical())

                ' north and scalebar have no geom_, stat_ or scale_ prefix. Like the other
                ' non-layer entries, they are built with no arguments.
                Case "north"
                    CurrentPlot.Objects.Add(New DataClass.north())
                Case "scalebar"
                    CurrentPlot.Objects.Add(New DataClass.scalebar())
                ' geom_encircle sits between non-layer entries but still takes CurrentPlot.
                Case "geom_encircle"
                    CurrentPlot.Objects.Add(New DataClass.geom_encircle(CurrentPlot))
                Case "annotate_textp"
                    CurrentPlot.Objects.Add(New DataClass.annotate_textp())
                ' coord_proj takes no arguments, like coord_map and coord_quickmap.
                Case "coord_proj"
                    CurrentPlot.Objects.Add(New DataClass.coord_proj())

                ' geom_dumbbell and geom_lollipop are layers and take CurrentPlot.
                Case "geom_dumbbell"
                    CurrentPlot.Objects.Add(New DataClass.geom_dumbbell(CurrentPlot))
                Case "geom_lollipop"
                    CurrentPlot.Objects.Add(New DataClass.geom_lollipop(CurrentPlot))
                ' geom_xspline and stat_xspline are a layer and a statistic added by separate
                ' entries. Only the layer gets CurrentPlot at construction.
                Case "geom_xspline"
                    CurrentPlot.Objects.Add(New DataClass.geom_xspline(CurrentPlot))
                Case "stat_xspline"
                    CurrentPlot.Objects.Add(New DataClass.stat_xspline())
                ' These two layer types are built without CurrentPlot, unlike the other geom_
                ' cases. Keep each call matched to its class's constructor.
                Case "geom_emoji"
                    CurrentPlot.Objects.Add(New DataClass.geom_emoji())
                Case "geom_fontawesome"
                    CurrentPlot.Objects.Add(New DataClass.geom_fontawesome())

                ' stat_bkde and stat_bkde2d are built empty, while geom_bkde and geom_bkde2d get
                ' CurrentPlot. stat_bkde is a prefix of stat_bkde2d, but whole-string matching
                ' keeps them apart.
                Case "stat_bkde"
                    CurrentPlot.Objects.Add(New DataClass.stat_bkde())
                Case "geom_bkde"
                    CurrentPlot.Objects.Add(New DataClass.geom_bkde(CurrentPlot))
                Case "stat_bkde2d"
                    CurrentPlot.Objects.Add(New DataClass.stat_bkde2d())
                Case "geom_bkde2d"
                    CurrentPlot.Objects.Add(New DataClass.geom_bkde2d(CurrentPlot))

                Case "stat_ash"
                    CurrentPlot.Objects.Add(New DataClass.stat_ash())

                ' stat_stepribbon, stat_steamgraph, stat_waterfall, stat_peaks and stat_valleys
                ' take no arguments, and each is added as its own element.
                Case "stat_stepribbon"
                    CurrentPlot.Objects.Add(New DataClass.stat_stepribbon())
                Case "stat_steamgraph"
                    CurrentPlot.Objects.Add(New DataClass.stat_steamgraph())

                Case "stat_waterfall"
                    CurrentPlot.Objects.Add(New DataClass.stat_waterfall())

                Case "stat_peaks"
                    CurrentPlot.Objects.Add(New DataClass.stat_peaks())
                Case "stat_valleys"
                    CurrentPlot.Objects.Add(New DataClass.stat_valleys())

                ' stat_poly_eq and stat_fit_deviations take no arguments, so nothing from the
                ' plot's data reaches them in this handler.
                Case "stat_poly_eq"
                    CurrentPlot.Objects.Add(New DataClass.stat_poly_eq())

                ' stat_dens2d_filter is a prefix of stat_dens2d_filter_g. The two are separate
                ' classes, each reached by its own exact tag.
                Case "stat_dens2d_filter"
                    CurrentPlot.Objects.Add(New DataClass.stat_dens2d_filter())
                Case "stat_dens2d_filter_g"
                    CurrentPlot.Objects.Add(New DataClass.stat_dens2d_filter_g())

                Case "stat_fit_deviations"
                    CurrentPlot.Objects.Add(New DataClass.stat_fit_deviations())

                ' The pp and qq families each have band, line and point tags. Choosing all three
                ' adds three elements, and Objects keeps them in click order.
                Case "stat_pp_band"
                    CurrentPlot.Objects.Add(New DataClass.stat_pp_band())
                Case "stat_pp_line"
                    CurrentPlot.Objects.Add(New DataClass.stat_pp_line())
                Case "stat_pp_point"
                    CurrentPlot.Objects.Add(New DataClass.stat_pp_point())

                Case "stat_qq_band"
                    CurrentPlot.Objects.Add(New DataClass.stat_qq_band())
                Case "stat_qq_line"
                    CurrentPlot.Objects.Add(New DataClass.stat_qq_line())
                Case "stat_qq_point"
                    CurrentPlot.Objects.Add(New DataClass.stat_qq_point())

                ' stat_horizon is built empty and geom_horizon gets CurrentPlot, matching each
                ' class's constructor.
                Case "stat_horizon"
                    CurrentPlot.Objects.Add(New DataClass.stat_horizon())
                Case "geom_horizon"
                    CurrentPlot.Objects.Add(New DataClass.geom_horizon(CurrentPlot))

                ' geom_arc is a prefix of geom_arc_bar. Both are layers with CurrentPlot.
                Case "geom_arc"
                    CurrentPlot.Objects.Add(New DataClass.geom_arc(CurrentPlot))
                Case "geom_arc_bar"
                    CurrentPlot.Objects.Add(New DataClass.geom_arc_bar(CurrentPlot))


                ' In the bezier and bspline pairs, the geom takes CurrentPlot and the stat takes
                ' nothing. The closed variants below are their own tags and classes.
                Case "geom_bezier"
                    CurrentPlot.Objects.Add(New DataClass.geom_bezier(CurrentPlot))
                Case "stat_bezier"
                    CurrentPlot.Objects.Add(New DataClass.stat_bezier())


                Case "geom_bspline"
                    CurrentPlot.Objects.Add(New DataClass.geom_bspline(CurrentPlot))
                Case "stat_bspline"
                    CurrentPlot.Objects.Add(New DataClass.stat_bspline())

                Case "geom_bspline_closed"
                    CurrentPlot.Objects.Add(New DataClass.geom_bspline_closed(CurrentPlot))
                Case "stat_bspline_closed"
                    CurrentPlot.Objects.Add(New DataClass.stat_bspline_closed())

                ' geom_link and geom_link2 differ only by a trailing 2, and each matches only its
                ' own tag.
                Case "geom_link"
                    CurrentPlot.Objects.Add(New DataClass.geom_link(CurrentPlot))
                Case "geom_link2"
                    CurrentPlot.Objects.Add(New DataClass.geom_link2(CurrentPlot))

                ' The circle and sina pairs split the same way: the layer gets the plot and the
                ' statistic gets no arguments.
                Case "geom_circle"
                    CurrentPlot.Objects.Add(New DataClass.geom_circle(CurrentPlot))
                Case "stat_circle"
                    CurrentPlot.Objects.Add(New DataClass.stat_circle())

                Case "geom_sina"
                    CurrentPlot.Objects.Add(New DataClass.geom_sina(CurrentPlot))
                Case "stat_sina"
                    CurrentPlot.Objects.Add(New DataClass.stat_sina())

                ' geom_voronoi_tile and geom_delaunay_tile get CurrentPlot. stat_delvor_summary
                ' takes no arguments.
                Case "geom_voronoi_tile"
                    CurrentPlot.Objects.Add(New DataClass.geom_voronoi_tile(CurrentPlot))
                Case "geom_delaunay_tile"
                    CurrentPlot.Objects.Add(New DataClass.geom_delaunay_tile(CurrentPlot))
                Case "stat_delvor_summary"
                    CurrentPlot.Objects.Add(New DataClass.stat_delvor_summary())

                ' The four geom_mark_ layers each take CurrentPlot, and their tags differ only
                ' after geom_mark_.
                Case "geom_mark_circle"
                    CurrentPlot.Objects.Add(New DataClass.geom_mark_circle(CurrentPlot))
                Case "geom_mark_ellipsis"
                    CurrentPlot.Objects.Add(New DataClass.geom_mark_ellipsis(CurrentPlot))
                Case "geom_mark_rect"
                    CurrentPlot.Objects.Add(New DataClass.geom_mark_rect(CurrentPlot))
                Case "geom_mark_hull"
                    CurrentPlot.Objects.Add(New DataClass.geom_mark_hull(CurrentPlot))

                ' These facet entries take no arguments, like facet_grid and facet_wrap above.
                ' facet_grid_paginate is matched in full, so it never falls into the facet_grid
                ' Case.
                Case "facet_grid_paginate"
                    CurrentPlot.Objects.Add(New DataClass.facet_grid_paginate())
                Case "facet_wrap_paginate"
                    CurrentPlot.Objects.Add(New DataClass.facet_wrap_paginate())
                Case "facet_zoom"
                    CurrentPlot.Objects.Add(New DataClass.facet_zoom())
                Case "facet_geo"
                    CurrentPlot.Objects.Add(New DataClass.facet_geo())

                ' geom_beeswarm and geom_quasirandom are layers and take CurrentPlot.
                Case "geom_beeswarm"
                    CurrentPlot.Objects.Add(New DataClass.geom_beeswarm(CurrentPlot))
                Case "geom_quasirandom"
                    CurrentPlot.Objects.Add(New DataClass.geom_quasirandom(CurrentPlot))


                ' This is a second block of themes. As with the first, each click appends and
                ' earlier themes stay. theme_economist is a prefix of theme_economist_white, and
                ' theme_solarized of theme_solarized_2, yet each matches only its own Case.
                Case "theme_base"
                    CurrentPlot.Objects.Add(New DataClass.theme_base())
                Case "theme_calc"
                    CurrentPlot.Objects.Add(New DataClass.theme_calc())
                Case "theme_economist"
                    CurrentPlot.Objects.Add(New DataClass.theme_economist())
                Case "theme_economist_white"
                    CurrentPlot.Objects.Add(New DataClass.theme_economist_white())
                Case "theme_excel"
                    CurrentPlot.Objects.Add(New DataClass.theme_excel())
                Case "theme_few"
                    CurrentPlot.Objects.Add(New DataClass.theme_few())
                Case "theme_fivethirtyeight"
                    CurrentPlot.Objects.Add(New DataClass.theme_fivethirtyeight())
                Case "theme_foundation"
                    CurrentPlot.Objects.Add(New DataClass.theme_foundation())
                Case "theme_gdocs"
                    CurrentPlot.Objects.Add(New DataClass.theme_gdocs())
                Case "theme_hc"
                    CurrentPlot.Objects.Add(New DataClass.theme_hc())
                Case "theme_igray"
                    CurrentPlot.Objects.Add(New DataClass.theme_igray())
                Case "theme_map"
                    CurrentPlot.Objects.Add(New DataClass.theme_map())
                Case "theme_pander"
                    CurrentPlot.Objects.Add(New DataClass.theme_pander())
                Case "theme_par"
                    CurrentPlot.Objects.Add(New DataClass.theme_par())
                Case "theme_solarized"
                    CurrentPlot.Objects.Add(New DataClass.theme_solarized())
                Case "theme_solarized_2"
                    CurrentPlot.Objects.Add(New DataClass.theme_solarized_2())
                Case "theme_solid"
                    CurrentPlot.Objects.Add(New DataClass.theme_solid())
                Case "theme_stata"
                    CurrentPlot.Objects.Add(New DataClass.theme_stata())
                Case "theme_tufte"
                    CurrentPlot.Objects.Add(New DataClass.theme_tufte())
                Case "theme_wsj"
                    CurrentPlot.Objects.Add(New DataClass.theme_wsj())

                ' These palette scales come in colour and fill pairs and take no arguments. The
                ' colour spelling applies here as in the earlier scales.
                Case "scale_colour_calc"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_calc())
                Case "scale_fill_calc"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_calc())
                Case "scale_colour_canva"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_canva())
                Case "scale_fill_canva"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_canva())
                Case "scale_colour_colorblind"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_colorblind())
                Case "scale_fill_colorblind"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_colorblind())
                Case "scale_colour_economist"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_economist())
                Case "scale_fill_economist"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_economist())
                Case "scale_colour_excel"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_excel())
                Case "scale_fill_excel"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_excel())
                Case "scale_colour_few"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_few())
                Case "scale_fill_few"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_few())
                Case "scale_colour_fivethirtyeight"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_fivethirtyeight())
                Case "scale_fill_fivethirtyeight"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_fivethirtyeight())
                Case "scale_colour_gdocs"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_gdocs())
                Case "scale_fill_gdocs"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_gdocs())
                Case "scale_colour_hc"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_hc())
                Case "scale_fill_hc"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_hc())
                Case "scale_colour_pander"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_pander())
                Case "scale_fill_pander"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_pander())
                Case "scale_colour_ptol"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_ptol())
                Case "scale_fill_ptol"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_ptol())
                Case "scale_colour_solarized"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_solarized())
                Case "scale_fill_solarized"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_solarized())
                Case "scale_colour_stata"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_stata())
                Case "scale_fill_stata"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_stata())
                Case "scale_colour_tableau"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_tableau())
                Case "scale_fill_tableau"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_tableau())
                Case "scale_colour_wsj"
                    CurrentPlot.Objects.Add(New DataClass.scale_colour_wsj())
                Case "scale_fill_wsj"
                    CurrentPlot.Objects.Add(New DataClass.scale_fill_wsj())
                ' These two sit after the theme and palette cases but are layers, and they still
                ' take CurrentPlot like the other geom_ cases.
                Case "geom_rangeframe"
                    CurrentPlot.Objects.Add(New DataClass.geom_rangeframe(CurrentPlot))
                Case "geom_tufteboxplot"
                    CurrentPlot.Objects.Add(New DataClass.geom_tufteboxplot(CurrentPlot))

            End Select

            ' Runs after the Select for every tag, matched or not, so the panel shows the list as
            ' it now stands. It is skipped when the constructor or Add throws, because control
            ' jumps straight to the Catch.
            RefreshPanel()
            ' As in Functions.AddGeomToPlot, the element just added (the last one) gets the plot as
            ' parent; stat panels read parent when they load.
            CurrentPlot.Objects(CurrentPlot.Objects.Count - 1).parent = CurrentPlot

        Catch ex As Exception
            ' Only ex.Message is shown, not the exception type or stack trace. Nothing is
            ' rethrown, so the method returns normally once the box is closed and a later click
            ' starts from the current Objects. The parent assignment sits after RefreshPanel
            ' inside the Try, so if RefreshPanel throws, this handler leaves the new element in
            ' Objects without setting its parent.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub


End Class
