Imports Microsoft.VisualBasic
Imports System.Windows.Controls

Partial Public Class win_PairsPlot_Panel
    Inherits System.Windows.Window

    ''' <summary>
    ''' Swaps the editor shown in cProperties for one bound to the single selected plot element. The
    ''' editor is picked by the element's type name, so each element type needs its own Case below.
    ''' The panel ends up empty when several items are selected, when the type has no Case, or when
    ''' a branch throws.
    ''' </summary>
    Private Sub lst_PlotObjects_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        ' Any exception raised while building or binding an editor ends the handler with a message. A
        ' failed CType cast is one such exception. Because the panel is cleared before any branch
        ' runs, it then stays empty rather than showing a partly built editor.
        Try

            ' The handler returns before the panel is cleared, so an empty selection leaves the last
            ' editor on screen. A removal empties the selection through RefreshPanel, which then
            ' replaces that editor.
            If IsNothing(lst_PlotObjects.SelectedItem) Then Exit Sub


            ' The panel is cleared first so that multi-selection, an unmatched type or a failing
            ' branch never leaves a stale editor bound to the previous element.
            cProperties.Child = Nothing

            ' When more than one item is selected, SelectedItem is only the first of them. Editing
            ' starts only for exactly one selection, and in every other case the panel stays
            ' blank.
            If lst_PlotObjects.SelectedItems.Count = 1 Then


                ' Every Case string is lower case because the key is the item's ToString text
                ' passed through ToLower. When a class nested in DataClass does not override
                ' ToString, ToString returns the full type name with "+" between DataClass and the
                ' nested class. An instance of DataClass.geom_point therefore gives the text
                ' ending in "DataClass+geom_point", which lower-cases to the geom_point key below.
                ' Select Case tests the keys from top to bottom and runs only the first match.
                ' With no Case Else, a key that matches nothing runs no branch and leaves the
                ' panel as cleared above.
                Select Case lst_PlotObjects.SelectedItem.ToString().ToLower()

                    ' Every branch follows the same order: build a fresh editor, hand it the
                    ' selected element through CurrentObject, then place it in the panel. No
                    ' editor instance is reused between selections.
                    Case Is = "norvetix.dataclass+geom_blank"

                        ' Dim without an As clause infers the editor class from the New
                        ' expression, so the variable is typed as prop_geom_blank, not Object.
                        ' Because a Case block is its own scope, the local lives only until the
                        ' next Case.
                        Dim prop_geom_blank = New prop_geom_blank()

                        ' CType checks the item against the named class. If the item is not of
                        ' that class, an InvalidCastException goes to the Catch and the panel
                        ' stays empty.
                        prop_geom_blank.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_blank)

                        ' Child holds a single element, so this assignment both places the new
                        ' editor and drops any reference the panel had. Because the panel was set
                        ' to Nothing above, this is the only child placed during the call.
                        cProperties.Child = prop_geom_blank


                    ' An item reaches this branch only when its lowered ToString text equals this
                    ' key character for character. A different namespace segment or any extra
                    ' character sends it past every Case.
                    Case Is = "norvetix.dataclass+geom_point"

                        ' A fresh editor is created on every selection, so nothing typed into an
                        ' earlier geom_point editor carries over except what that editor wrote
                        ' back to its element.
                        Dim prop_geom_point = New prop_geom_point()

                        ' The cast target names the same nested class the key was built from. If a
                        ' key and its cast named different classes, every matching item would
                        ' throw InvalidCastException, and the panel would stay blank with an error
                        ' message.
                        prop_geom_point.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_point)

                        ' The editor receives its element before it is put into the panel. Any
                        ' editor code that runs once the editor joins the visual tree therefore
                        ' already finds CurrentObject set.
                        cProperties.Child = prop_geom_point

                    ' geom_abline pairs one to one with prop_geom_abline. The cast below hands
                    ' that editor a reference typed as DataClass.geom_abline rather than Object.
                    Case Is = "norvetix.dataclass+geom_abline"

                        Dim prop_geom_abline = New prop_geom_abline()

                        ' The item is read from SelectedItem a second time here. The shown code
                        ' does not change the selection between the Select Case read and this
                        ' read, so both refer to the same element.
                        prop_geom_abline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_abline)

                        cProperties.Child = prop_geom_abline

                    ' The hline and vline keys each get their own editor and cast, unlike the x
                    ' and y scale pairs further down, which share one editor.
                    Case Is = "norvetix.dataclass+geom_hline"

                        Dim prop_geom_hline = New prop_geom_hline()

                        ' CType on a reference type does not copy the element. The editor gets the
                        ' same object that sits in the list, so any property it sets lands on that
                        ' list item.
                        prop_geom_hline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_hline)

                        cProperties.Child = prop_geom_hline

                    ' The key must keep the exact "dataclass+" prefix. Lower-casing applies only
                    ' to the item's text, so a key written with capitals could never match.
                    Case Is = "norvetix.dataclass+geom_vline"

                        Dim prop_geom_vline = New prop_geom_vline()

                        ' The cast succeeds only if the selected object is a DataClass.geom_vline
                        ' or a type derived from it. Otherwise InvalidCastException goes to the
                        ' Catch at the end.
                        prop_geom_vline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_vline)

                        cProperties.Child = prop_geom_vline

                    ' Case Is = "..." is the relational form of a Case clause. For strings it
                    ' matches exactly as Case "..." would, using the module's comparison mode on
                    ' text that is already lower case.
                    Case Is = "norvetix.dataclass+geom_bar"

                        Dim prop_geom_bar = New prop_geom_bar()

                        ' A bar element gets its own typed editor. The cast is where a type
                        ' mismatch would surface, before the editor is placed in the panel.
                        prop_geom_bar.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bar)

                        cProperties.Child = prop_geom_bar

                    ' The col key is matched as a whole string, so a key that is a prefix of
                    ' another, such as geom_col against a longer name, cannot catch the longer
                    ' one.
                    Case Is = "norvetix.dataclass+geom_col"

                        Dim prop_geom_col = New prop_geom_col()

                        ' If this cast threw, the prop_geom_col instance built on the line above
                        ' would be left unreferenced, because the panel assignment that follows
                        ' never runs.
                        prop_geom_col.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_col)

                        cProperties.Child = prop_geom_col

                    ' The "2d" suffix is part of the lower-cased class name, so this key only
                    ' matches the class DataClass.geom_bin2d and not geom_bin or stat_bin_2d.
                    Case Is = "norvetix.dataclass+geom_bin2d"

                        Dim prop_geom_bin2d = New prop_geom_bin2d()

                        ' The editor and the cast both name geom_bin2d. Adding a new element type
                        ' means adding a Case that repeats these three steps with the new class
                        ' name in all three places.
                        prop_geom_bin2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bin2d)

                        cProperties.Child = prop_geom_bin2d

                    ' geom_boxplot and stat_boxplot further down are distinct keys with distinct
                    ' editors. The "geom_" and "stat_" prefixes are part of the class name being
                    ' matched.
                    Case Is = "norvetix.dataclass+geom_boxplot"

                        Dim prop_geom_boxplot = New prop_geom_boxplot()

                        ' The cast gives prop_geom_boxplot its element typed as
                        ' DataClass.geom_boxplot. A stat_boxplot item never reaches here because
                        ' its key differs.
                        prop_geom_boxplot.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_boxplot)

                        cProperties.Child = prop_geom_boxplot


                    ' The contour element has its own typed editor. stat_contour, matched further
                    ' down, uses a different editor.
                    Case Is = "norvetix.dataclass+geom_contour"

                        Dim prop_geom_contour = New prop_geom_contour()

                        ' When CurrentObject is set, the editor is not yet in the panel. The panel
                        ' still shows nothing until the assignment below.
                        prop_geom_contour.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_contour)

                        cProperties.Child = prop_geom_contour

                    ' geom_count and stat_count are separate Cases below each other's key ranges.
                    ' The first key equal to the item text decides the editor.
                    Case Is = "norvetix.dataclass+geom_count"

                        Dim prop_geom_count = New prop_geom_count()

                        ' The cast here is the only type check on this path. The key match alone
                        ' does not prove the item is a DataClass.geom_count when ToString is
                        ' overridden.
                        prop_geom_count.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_count)

                        cProperties.Child = prop_geom_count


                    ' crossbar gets a single typed editor. The branch shape matches every other
                    ' cast branch: construct, assign CurrentObject, place.
                    Case Is = "norvetix.dataclass+geom_crossbar"

                        Dim prop_geom_crossbar = New prop_geom_crossbar()

                        ' An exception thrown by the CurrentObject setter is caught like a failed
                        ' cast. The message text shown is the exception's Message, and the panel
                        ' stays blank.
                        prop_geom_crossbar.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_crossbar)

                        cProperties.Child = prop_geom_crossbar

                    ' geom_curve and geom_segment, matched next, each have their own editor even
                    ' though both end in one typed assignment.
                    Case Is = "norvetix.dataclass+geom_curve"

                        Dim prop_geom_curve = New prop_geom_curve()

                        ' The cast target here is DataClass.geom_curve. Renaming that class
                        ' changes both its ToString text and this cast target, so the key above
                        ' would have to follow.
                        prop_geom_curve.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_curve)

                        cProperties.Child = prop_geom_curve

                    ' Keys are compared only to the item's text, never to the editor name. The
                    ' editor named in the branch is what determines what the user sees.
                    Case Is = "norvetix.dataclass+geom_segment"

                        Dim prop_geom_segment = New prop_geom_segment()

                        ' The segment editor is given a strongly typed element, so a non-segment
                        ' object fails here and not later inside the editor.
                        prop_geom_segment.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_segment)

                        cProperties.Child = prop_geom_segment

                    ' The density key matches only the exact name geom_density. geom_density_2d
                    ' and the ridge classes have their own keys further on.
                    Case Is = "norvetix.dataclass+geom_density"

                        Dim prop_geom_density = New prop_geom_density()

                        ' The cast confines this branch to DataClass.geom_density instances. The
                        ' editor is never placed if the cast fails.
                        prop_geom_density.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_density)

                        cProperties.Child = prop_geom_density

                    ' The underscore before "2d" is part of this key, unlike geom_bin2d above.
                    ' Each key copies its class name exactly as written.
                    Case Is = "norvetix.dataclass+geom_density_2d"

                        Dim prop_geom_density_2d = New prop_geom_density_2d()

                        ' The same three-step order holds: the editor owns a reference to the
                        ' element from this line on, and the panel receives the editor only
                        ' afterwards.
                        prop_geom_density_2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_density_2d)

                        cProperties.Child = prop_geom_density_2d

                    ' The dotplot element has a single dedicated editor and a typed cast.
                    Case Is = "norvetix.dataclass+geom_dotplot"

                        Dim prop_geom_dotplot = New prop_geom_dotplot()

                        ' Since the panel was cleared before the Select, an exception here leaves
                        ' it empty rather than showing the previous element's editor.
                        prop_geom_dotplot.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_dotplot)

                        cProperties.Child = prop_geom_dotplot


                    ' The errorbar key and the errorbarh key below differ only by a trailing "h".
                    ' Exact string matching keeps them apart regardless of their order in the
                    ' Select.
                    Case Is = "norvetix.dataclass+geom_errorbar"

                        Dim prop_geom_errorbar = New prop_geom_errorbar()

                        ' The cast target DataClass.geom_errorbar must stay in step with this key.
                        ' The h variant uses its own cast.
                        prop_geom_errorbar.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_errorbar)

                        cProperties.Child = prop_geom_errorbar


                    ' The horizontal error bar type is routed to its own editor, not to
                    ' prop_geom_errorbar.
                    Case Is = "norvetix.dataclass+geom_errorbarh"

                        Dim prop_geom_errorbarh = New prop_geom_errorbarh()

                        ' If an errorbar item somehow produced this key, the cast to
                        ' DataClass.geom_errorbarh would throw and the panel would stay empty.
                        prop_geom_errorbarh.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_errorbarh)

                        cProperties.Child = prop_geom_errorbarh

                    ' The freqpoly element gets a dedicated typed editor.
                    Case Is = "norvetix.dataclass+geom_freqpoly"

                        Dim prop_geom_freqpoly = New prop_geom_freqpoly()

                        ' The editor is built before the cast is attempted. A failed cast
                        ' therefore discards an already constructed control.
                        prop_geom_freqpoly.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_freqpoly)

                        cProperties.Child = prop_geom_freqpoly

                    ' The histogram key maps to prop_geom_histogram. stat_bin, matched later, is a
                    ' separate key with a separate editor.
                    Case Is = "norvetix.dataclass+geom_histogram"

                        Dim prop_geom_histogram = New prop_geom_histogram()

                        ' The typed cast is what lets this branch assign to CurrentObject,
                        ' whatever type that property declares in prop_geom_histogram.
                        prop_geom_histogram.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_histogram)

                        cProperties.Child = prop_geom_histogram

                    ' The hex key matches only geom_hex. stat_bin_hex and stat_summary_hex further
                    ' down have keys of their own.
                    Case Is = "norvetix.dataclass+geom_hex"

                        Dim prop_geom_hex = New prop_geom_hex()

                        prop_geom_hex.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_hex)

                        cProperties.Child = prop_geom_hex

                    ' geom_label, geom_text and their repel variants each have their own key and
                    ' their own editor. No sharing happens between them.
                    Case Is = "norvetix.dataclass+geom_label"

                        Dim prop_geom_label = New prop_geom_label()

                        ' The label element is cast to DataClass.geom_label. geom_label_repel
                        ' instances reach a different Case and are cast to their own class.
                        prop_geom_label.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_label)

                        cProperties.Child = prop_geom_label

                    ' geom_text is matched exactly, so geom_text_repel and geom_treemap_text,
                    ' whose texts merely contain this name, never land here.
                    Case Is = "norvetix.dataclass+geom_text"

                        Dim prop_geom_text = New prop_geom_text()

                        prop_geom_text.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_text)

                        cProperties.Child = prop_geom_text

                    ' Area and ribbon are matched as separate keys with separate typed editors.
                    Case Is = "norvetix.dataclass+geom_area"

                        Dim prop_geom_area = New prop_geom_area()

                        prop_geom_area.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_area)

                        cProperties.Child = prop_geom_area

                    ' The ribbon editor is bound through a typed cast, like most geom branches in
                    ' this block.
                    Case Is = "norvetix.dataclass+geom_ribbon"

                        Dim prop_geom_ribbon = New prop_geom_ribbon()

                        prop_geom_ribbon.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_ribbon)

                        cProperties.Child = prop_geom_ribbon


                    ' Line, path and step each map to their own editor. None of the three reuses
                    ' another's editor.
                    Case Is = "norvetix.dataclass+geom_line"

                        Dim prop_geom_line = New prop_geom_line()

                        ' The cast to DataClass.geom_line runs after the editor's constructor. Any
                        ' exception raised by either ends the handler through the Catch.
                        prop_geom_line.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_line)

                        cProperties.Child = prop_geom_line

                    ' The path key matches only the exact class name geom_path.
                    Case Is = "norvetix.dataclass+geom_path"

                        Dim prop_geom_path = New prop_geom_path()

                        prop_geom_path.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_path)

                        cProperties.Child = prop_geom_path


                    ' The step element uses prop_geom_step with a typed cast.
                    Case Is = "norvetix.dataclass+geom_step"

                        Dim prop_geom_step = New prop_geom_step()

                        prop_geom_step.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_step)

                        cProperties.Child = prop_geom_step

                    ' The polygon key is matched exactly and sent to its own editor.
                    Case Is = "norvetix.dataclass+geom_polygon"

                        Dim prop_geom_polygon = New prop_geom_polygon()

                        prop_geom_polygon.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_polygon)

                        cProperties.Child = prop_geom_polygon

                    ' linerange and pointrange are separate keys. Both follow the cast-then-place
                    ' order.
                    Case Is = "norvetix.dataclass+geom_linerange"

                        Dim prop_geom_linerange = New prop_geom_linerange()

                        prop_geom_linerange.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_linerange)

                        cProperties.Child = prop_geom_linerange

                    ' The pointrange element gets its own typed editor. The cast fails unless the
                    ' item is a DataClass.geom_pointrange.
                    Case Is = "norvetix.dataclass+geom_pointrange"

                        Dim prop_geom_pointrange = New prop_geom_pointrange()

                        prop_geom_pointrange.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_pointrange)

                        cProperties.Child = prop_geom_pointrange


                    ' geom_map here and coord_map further down are distinct keys with different
                    ' editors. Only the full lowered type text decides.
                    Case Is = "norvetix.dataclass+geom_map"

                        Dim prop_geom_map = New prop_geom_map()

                        prop_geom_map.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_map)

                        cProperties.Child = prop_geom_map

                    ' geom_quantile and stat_quantile are separate Cases with separate editors.
                    Case Is = "norvetix.dataclass+geom_quantile"

                        Dim prop_geom_quantile = New prop_geom_quantile()

                        prop_geom_quantile.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_quantile)

                        cProperties.Child = prop_geom_quantile

                    ' raster, rect and tile each get a dedicated editor with a typed cast.
                    Case Is = "norvetix.dataclass+geom_raster"

                        Dim prop_geom_raster = New prop_geom_raster()

                        prop_geom_raster.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_raster)

                        cProperties.Child = prop_geom_raster

                    ' The rect key is an exact match. geom_mark_rect, which ends in the same word,
                    ' has its own Case.
                    Case Is = "norvetix.dataclass+geom_rect"

                        Dim prop_geom_rect = New prop_geom_rect()

                        prop_geom_rect.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_rect)

                        cProperties.Child = prop_geom_rect

                    ' The tile key does not catch geom_voronoi_tile or geom_delaunay_tile, because
                    ' matching is on the full string.
                    Case Is = "norvetix.dataclass+geom_tile"

                        Dim prop_geom_tile = New prop_geom_tile()

                        prop_geom_tile.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_tile)

                        cProperties.Child = prop_geom_tile

                    ' The rug element is bound to prop_geom_rug through a typed cast.
                    Case Is = "norvetix.dataclass+geom_rug"

                        Dim prop_geom_rug = New prop_geom_rug()

                        prop_geom_rug.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_rug)

                        cProperties.Child = prop_geom_rug

                    ' geom_smooth and stat_smooth are separate keys with separate editors.
                    Case Is = "norvetix.dataclass+geom_smooth"

                        Dim prop_geom_smooth = New prop_geom_smooth()

                        prop_geom_smooth.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_smooth)

                        cProperties.Child = prop_geom_smooth


                    ' The violin element uses its own typed editor.
                    Case Is = "norvetix.dataclass+geom_violin"

                        Dim prop_geom_violin = New prop_geom_violin()

                        prop_geom_violin.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_violin)

                        cProperties.Child = prop_geom_violin


                    ' The spoke element follows the same construct, cast and place order as the
                    ' other geom branches.
                    Case Is = "norvetix.dataclass+geom_spoke"

                        Dim prop_geom_spoke = New prop_geom_spoke()

                        prop_geom_spoke.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_spoke)

                        cProperties.Child = prop_geom_spoke

                    ' From here the keys with a stat_ prefix are matched. Each has its own editor
                    ' unless a comment says otherwise.
                    Case Is = "norvetix.dataclass+stat_bin"

                        Dim prop_stat_bin = New prop_stat_bin()

                        ' The cast target DataClass.stat_bin must match the key. stat_bin_2d and
                        ' stat_bin_hex are separate Cases.
                        prop_stat_bin.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bin)

                        cProperties.Child = prop_stat_bin

                    ' The underscore form "stat_bin_2d" is copied exactly from the class name. The
                    ' key would fail if the class were spelled stat_bin2d.
                    Case Is = "norvetix.dataclass+stat_bin_2d"

                        Dim prop_stat_bin_2d = New prop_stat_bin_2d()

                        prop_stat_bin_2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bin_2d)

                        cProperties.Child = prop_stat_bin_2d

                    ' The stat_bin_hex element is bound to its own editor through a typed cast.
                    Case Is = "norvetix.dataclass+stat_bin_hex"

                        Dim prop_stat_bin_hex = New prop_stat_bin_hex()

                        prop_stat_bin_hex.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bin_hex)

                        cProperties.Child = prop_stat_bin_hex

                    ' stat_boxplot is cast to its own class, distinct from geom_boxplot above.
                    Case Is = "norvetix.dataclass+stat_boxplot"

                        Dim prop_stat_boxplot = New prop_stat_boxplot()

                        prop_stat_boxplot.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_boxplot)

                        cProperties.Child = prop_stat_boxplot

                    ' The stat contour element gets prop_stat_contour, not the geom contour
                    ' editor.
                    Case Is = "norvetix.dataclass+stat_contour"

                        Dim prop_stat_contour = New prop_stat_contour()

                        prop_stat_contour.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_contour)

                        cProperties.Child = prop_stat_contour

                    ' stat_count is separate from geom_count. Each key reaches only the editor
                    ' named in its branch.
                    Case Is = "norvetix.dataclass+stat_count"

                        Dim prop_stat_count = New prop_stat_count()

                        prop_stat_count.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_count)

                        cProperties.Child = prop_stat_count

                    ' stat_density and stat_density_2d are different keys, each with a typed cast
                    ' to its own class.
                    Case Is = "norvetix.dataclass+stat_density"

                        Dim prop_stat_density = New prop_stat_density()

                        prop_stat_density.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_density)

                        cProperties.Child = prop_stat_density

                    Case Is = "norvetix.dataclass+stat_density_2d"

                        Dim prop_stat_density_2d = New prop_stat_density_2d()

                        prop_stat_density_2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_density_2d)

                        cProperties.Child = prop_stat_density_2d


                    ' The ecdf element gets a dedicated editor.
                    Case Is = "norvetix.dataclass+stat_ecdf"

                        Dim prop_stat_ecdf = New prop_stat_ecdf()

                        prop_stat_ecdf.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_ecdf)

                        cProperties.Child = prop_stat_ecdf

                    ' The ellipse element is bound to prop_stat_ellipse with a typed cast.
                    Case Is = "norvetix.dataclass+stat_ellipse"

                        Dim prop_stat_ellipse = New prop_stat_ellipse()

                        prop_stat_ellipse.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_ellipse)

                        cProperties.Child = prop_stat_ellipse

                    ' stat_function gets its own editor. The cast rejects any other class that
                    ' yields this key.
                    Case Is = "norvetix.dataclass+stat_function"

                        Dim prop_stat_function = New prop_stat_function()

                        prop_stat_function.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_function)

                        cProperties.Child = prop_stat_function

                    ' stat_identity is cast to its own class and given prop_stat_identity.
                    Case Is = "norvetix.dataclass+stat_identity"

                        Dim prop_stat_identity = New prop_stat_identity()

                        prop_stat_identity.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_identity)

                        cProperties.Child = prop_stat_identity

                    ' stat_qq is an exact key. stat_qq_band, stat_qq_line and stat_qq_point have
                    ' Cases of their own further down.
                    Case Is = "norvetix.dataclass+stat_qq"

                        Dim prop_stat_qq = New prop_stat_qq()

                        prop_stat_qq.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_qq)

                        cProperties.Child = prop_stat_qq


                    ' stat_quantile maps to prop_stat_quantile, separate from geom_quantile above.
                    Case Is = "norvetix.dataclass+stat_quantile"

                        Dim prop_stat_quantile = New prop_stat_quantile()

                        prop_stat_quantile.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_quantile)

                        cProperties.Child = prop_stat_quantile

                    ' stat_smooth has its own editor, distinct from geom_smooth.
                    Case Is = "norvetix.dataclass+stat_smooth"

                        Dim prop_stat_smooth = New prop_stat_smooth()

                        prop_stat_smooth.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_smooth)

                        cProperties.Child = prop_stat_smooth


                    ' stat_sum is matched exactly. The longer stat_summary keys below are not
                    ' caught by it.
                    Case Is = "norvetix.dataclass+stat_sum"

                        Dim prop_stat_sum = New prop_stat_sum()

                        prop_stat_sum.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_sum)

                        cProperties.Child = prop_stat_sum


                    ' stat_summary and its bin, hex and 2d variants each map to a separate editor.
                    Case Is = "norvetix.dataclass+stat_summary"

                        Dim prop_stat_summary = New prop_stat_summary()

                        prop_stat_summary.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_summary)

                        cProperties.Child = prop_stat_summary

                    ' The bin variant of stat_summary gets its own typed editor.
                    Case Is = "norvetix.dataclass+stat_summary_bin"

                        Dim prop_stat_summary_bin = New prop_stat_summary_bin()

                        prop_stat_summary_bin.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_summary_bin)

                        cProperties.Child = prop_stat_summary_bin

                    ' The hex variant of stat_summary is matched exactly and cast to its own
                    ' class.
                    Case Is = "norvetix.dataclass+stat_summary_hex"

                        Dim prop_stat_summary_hex = New prop_stat_summary_hex()

                        prop_stat_summary_hex.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_summary_hex)
                        ' As in every branch, the editor reaches the panel only after
                        ' CurrentObject has been set.
                        cProperties.Child = prop_stat_summary_hex


                    ' The 2d variant of stat_summary is a separate key and editor.
                    Case Is = "norvetix.dataclass+stat_summary_2d"

                        Dim prop_stat_summary_2d = New prop_stat_summary_2d()

                        prop_stat_summary_2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_summary_2d)

                        cProperties.Child = prop_stat_summary_2d

                    ' stat_unique is bound to prop_stat_unique through a typed cast.
                    Case Is = "norvetix.dataclass+stat_unique"

                        Dim prop_stat_unique = New prop_stat_unique()

                        prop_stat_unique.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_unique)

                        cProperties.Child = prop_stat_unique


                    ' stat_ydensity gets its own editor.
                    Case Is = "norvetix.dataclass+stat_ydensity"

                        Dim prop_stat_ydensity = New prop_stat_ydensity()

                        prop_stat_ydensity.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_ydensity)

                        cProperties.Child = prop_stat_ydensity


                    ' The built-in themes from theme_grey to theme_void all share the generic
                    ' theme_ editor. Because one editor takes several element types, the item is
                    ' passed without a cast.
                    Case Is = "norvetix.dataclass+theme_grey"

                        ' The local shares the name of the editor class theme_. After this
                        ' declaration, theme_ inside this Case block refers to the instance.
                        ' Because each Case block is a separate scope, every theme branch can
                        ' redeclare it.
                        Dim theme_ = New theme_()

                        ' No cast happens here. Whatever object is selected is handed to the
                        ' theme_ editor as it is, so the editor itself must handle each theme
                        ' class routed to it.
                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        ' Each theme branch places a new theme_ instance. Switching between two
                        ' themes never reuses the first editor.
                        cProperties.Child = theme_


                    ' theme_bw takes the same path as theme_grey: a new generic theme_ editor and
                    ' an uncast element.
                    Case Is = "norvetix.dataclass+theme_bw"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_linedraw is routed to the generic theme_ editor like the other
                    ' built-in themes.
                    Case Is = "norvetix.dataclass+theme_linedraw"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_light shares the generic editor. The class identity reaches it only
                    ' through CurrentObject.
                    Case Is = "norvetix.dataclass+theme_light"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_minimal uses the generic theme_ editor with the item passed uncast.
                    Case Is = "norvetix.dataclass+theme_minimal"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_classic follows the same uncast, generic-editor path.
                    Case Is = "norvetix.dataclass+theme_classic"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_dark is another built-in theme that goes to the shared theme_ editor.
                    Case Is = "norvetix.dataclass+theme_dark"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_void is the last of the built-in themes sent to the generic editor.
                    Case Is = "norvetix.dataclass+theme_void"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' The class name CustomTheme lower-cases to "customtheme", which is why this
                    ' key differs in case from the class named in the cast.
                    Case Is = "norvetix.dataclass+customtheme"

                        ' The custom theme element gets the dedicated prop_theme editor rather
                        ' than the generic theme_ one.
                        Dim prop_theme = New prop_theme()

                        ' The cast target is DataClass.CustomTheme with its capital letters, while
                        ' the key above is the same name lower-cased. Only the item's text is
                        ' lowered, not the class.
                        prop_theme.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.CustomTheme)

                        cProperties.Child = prop_theme


                    ' facet_grid and facet_grid_paginate are separate keys. The paginate form has
                    ' its own Case further down.
                    Case Is = "norvetix.dataclass+facet_grid"

                        Dim prop_facet_grid = New prop_facet_grid()

                        ' The facet_grid element is cast to its own class before it reaches the
                        ' editor.
                        prop_facet_grid.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.facet_grid)

                        cProperties.Child = prop_facet_grid

                    ' facet_wrap maps to prop_facet_wrap. facet_wrap_paginate has its own Case.
                    Case Is = "norvetix.dataclass+facet_wrap"

                        Dim prop_facet_wrap = New prop_facet_wrap()

                        prop_facet_wrap.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.facet_wrap)

                        cProperties.Child = prop_facet_wrap


                    ' One prop_coord_cartesian editor also serves coord_flip and coord_quickmap
                    ' below. The item is passed uncast so that all three types fit.
                    Case Is = "norvetix.dataclass+coord_cartesian"

                        ' The cartesian editor is created fresh here. The flip and quickmap
                        ' branches below also create their own instances of it.
                        Dim prop_coord_cartesian = New prop_coord_cartesian()

                        ' The element is passed without a type check. The cartesian editor
                        ' receives a coord_cartesian, a coord_flip or a coord_quickmap depending
                        ' on the branch.
                        prop_coord_cartesian.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_coord_cartesian


                    ' coord_fixed does not share the cartesian editor. It is cast to its own class
                    ' and given prop_coord_fixed.
                    Case Is = "norvetix.dataclass+coord_fixed"

                        Dim prop_coord_fixed = New prop_coord_fixed()

                        prop_coord_fixed.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.coord_fixed)

                        cProperties.Child = prop_coord_fixed

                    ' coord_flip has no editor of its own and reuses the cartesian one.
                    Case Is = "norvetix.dataclass+coord_flip"

                        ' A separate prop_coord_cartesian instance is built for the flip element.
                        ' The local name matches the one in the cartesian branch, which is allowed
                        ' because each Case has its own scope.
                        Dim prop_coord_cartesian = New prop_coord_cartesian()

                        prop_coord_cartesian.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_coord_cartesian

                    ' coord_trans is cast to its own class and given a dedicated editor.
                    Case Is = "norvetix.dataclass+coord_trans"

                        Dim prop_coord_trans = New prop_coord_trans()

                        prop_coord_trans.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.coord_trans)

                        cProperties.Child = prop_coord_trans

                    ' coord_polar gets prop_coord_polar through a typed cast.
                    Case Is = "norvetix.dataclass+coord_polar"

                        Dim prop_coord_polar = New prop_coord_polar()

                        prop_coord_polar.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.coord_polar)

                        cProperties.Child = prop_coord_polar


                    ' coord_quickmap also reuses the cartesian editor.
                    Case Is = "norvetix.dataclass+coord_quickmap"

                        ' The quickmap element reaches the cartesian editor uncast, as the flip
                        ' and cartesian elements do.
                        Dim prop_coord_cartesian = New prop_coord_cartesian()

                        prop_coord_cartesian.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_coord_cartesian

                    ' coord_map is separate from geom_map. Only the full lowered text decides
                    ' which key matches.
                    Case Is = "norvetix.dataclass+coord_map"

                        Dim prop_coord_map = New prop_coord_map()

                        prop_coord_map.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.coord_map)

                        cProperties.Child = prop_coord_map

                    ' The labs element is bound to prop_labs through a typed cast.
                    Case Is = "norvetix.dataclass+labs"

                        Dim prop_labs = New prop_labs()

                        prop_labs.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.labs)

                        cProperties.Child = prop_labs


                    ' prop_xlim serves both xlim and ylim. The item is passed uncast so that
                    ' either type fits.
                    Case Is = "norvetix.dataclass+xlim"

                        ' New without parentheses calls the same parameterless constructor as New
                        ' prop_xlim() would.
                        Dim prop_xlim = New prop_xlim

                        ' No cast is applied, so prop_xlim receives either an xlim or a ylim
                        ' element, depending on which key matched.
                        prop_xlim.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_xlim


                    ' ylim is edited with the same prop_xlim editor as xlim.
                    Case Is = "norvetix.dataclass+ylim"

                        ' A new prop_xlim is built for the ylim element. Nothing from a previously
                        ' shown xlim editor is reused.
                        Dim prop_xlim = New prop_xlim

                        prop_xlim.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_xlim


                    ' The y variants of the discrete, continuous, transformed, date and time
                    ' scales below reuse the matching x editor. Each pair therefore passes the
                    ' item uncast.
                    Case Is = "norvetix.dataclass+scale_x_discrete"

                        ' The x discrete editor is built here for x. The y branch below builds its
                        ' own instance of the same editor class.
                        Dim prop_scale_x_discrete = New prop_scale_x_discrete()

                        ' The uncast assignment lets this editor accept the y discrete element
                        ' too.
                        prop_scale_x_discrete.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_discrete


                    ' scale_y_discrete is edited with the x discrete editor.
                    Case Is = "norvetix.dataclass+scale_y_discrete"

                        ' A scale_y_discrete item gets a prop_scale_x_discrete editor. The editor
                        ' class name does not restrict which axis class it is given.
                        Dim prop_scale_x_discrete = New prop_scale_x_discrete()

                        prop_scale_x_discrete.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_discrete


                    ' The continuous x editor is used for both axes. This branch handles the x
                    ' class.
                    Case Is = "norvetix.dataclass+scale_x_continuous"

                        Dim prop_scale_x_continuous = New prop_scale_x_continuous()

                        ' The item is passed without a type check so that the same editor can take
                        ' the y continuous class below.
                        prop_scale_x_continuous.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous


                    ' scale_y_continuous is edited with the x continuous editor.
                    Case Is = "norvetix.dataclass+scale_y_continuous"

                        ' The y continuous item reaches the x continuous editor, built fresh for
                        ' this selection.
                        Dim prop_scale_x_continuous = New prop_scale_x_continuous()

                        prop_scale_x_continuous.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous

                    ' The log10, reverse and sqrt scales, both x and y, all share
                    ' prop_scale_x_continuous_trans.
                    Case Is = "norvetix.dataclass+scale_x_log10"

                        ' The log10 x element goes to the shared transformed-scale editor without
                        ' a cast.
                        Dim prop_scale_x_continuous_trans = New prop_scale_x_continuous_trans()

                        prop_scale_x_continuous_trans.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous_trans


                    ' The y log10 element takes the same editor as the x one.
                    Case Is = "norvetix.dataclass+scale_y_log10"

                        Dim prop_scale_x_continuous_trans = New prop_scale_x_continuous_trans()

                        prop_scale_x_continuous_trans.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous_trans

                    ' The reverse scale for x also reaches the transformed-scale editor.
                    Case Is = "norvetix.dataclass+scale_x_reverse"

                        Dim prop_scale_x_continuous_trans = New prop_scale_x_continuous_trans()

                        prop_scale_x_continuous_trans.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous_trans


                    ' The y reverse scale shares that editor, with the item passed uncast.
                    Case Is = "norvetix.dataclass+scale_y_reverse"

                        Dim prop_scale_x_continuous_trans = New prop_scale_x_continuous_trans()

                        prop_scale_x_continuous_trans.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous_trans


                    ' The sqrt x scale uses the transformed-scale editor.
                    Case Is = "norvetix.dataclass+scale_x_sqrt"

                        Dim prop_scale_x_continuous_trans = New prop_scale_x_continuous_trans()

                        prop_scale_x_continuous_trans.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous_trans

                    ' The sqrt y scale is the last of the six keys routed to
                    ' prop_scale_x_continuous_trans.
                    Case Is = "norvetix.dataclass+scale_y_sqrt"

                        Dim prop_scale_x_continuous_trans = New prop_scale_x_continuous_trans()

                        prop_scale_x_continuous_trans.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_continuous_trans


                    ' The date and datetime scales, both x and y, share prop_scale_x_date.
                    Case Is = "norvetix.dataclass+scale_x_date"

                        ' The x date scale uses prop_scale_x_date with the item passed uncast.
                        Dim prop_scale_x_date = New prop_scale_x_date()

                        prop_scale_x_date.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_date

                    ' The y date scale reaches the same date editor.
                    Case Is = "norvetix.dataclass+scale_y_date"

                        Dim prop_scale_x_date = New prop_scale_x_date()

                        prop_scale_x_date.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_date


                    ' The datetime x scale is also routed to the date editor, not to a
                    ' datetime-specific one.
                    Case Is = "norvetix.dataclass+scale_x_datetime"

                        Dim prop_scale_x_date = New prop_scale_x_date()

                        prop_scale_x_date.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_date

                    ' The datetime y scale completes the four keys that share prop_scale_x_date.
                    Case Is = "norvetix.dataclass+scale_y_datetime"

                        Dim prop_scale_x_date = New prop_scale_x_date()

                        prop_scale_x_date.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_date

                    ' The x and y time scales share prop_scale_x_time.
                    Case Is = "norvetix.dataclass+scale_x_time"

                        ' The x time scale gets prop_scale_x_time with no cast.
                        Dim prop_scale_x_time = New prop_scale_x_time()

                        prop_scale_x_time.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_time

                    ' The y time scale shares the x time editor.
                    Case Is = "norvetix.dataclass+scale_y_time"

                        Dim prop_scale_x_time = New prop_scale_x_time()

                        prop_scale_x_time.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_x_time


                    ' From here on, each colour scale and its fill counterpart share one editor.
                    ' The item goes in uncast because two element types reach it.
                    Case Is = "norvetix.dataclass+scale_colour_gradient"

                        ' The colour gradient editor also serves the fill gradient key below. It
                        ' is given the item uncast.
                        Dim prop_scale_colour_gradient = New prop_scale_colour_gradient()

                        prop_scale_colour_gradient.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_gradient


                    ' The fill gradient element reaches the colour gradient editor. This is one of
                    ' the colour and fill pairs described above.
                    Case Is = "norvetix.dataclass+scale_fill_gradient"

                        Dim prop_scale_colour_gradient = New prop_scale_colour_gradient()

                        prop_scale_colour_gradient.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_gradient

                    ' The gradient2 colour and fill keys share prop_scale_colour_gradient2.
                    Case Is = "norvetix.dataclass+scale_colour_gradient2"

                        Dim prop_scale_colour_gradient2 = New prop_scale_colour_gradient2()

                        prop_scale_colour_gradient2.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_gradient2

                    ' The fill gradient2 item is handed to the colour gradient2 editor uncast.
                    Case Is = "norvetix.dataclass+scale_fill_gradient2"

                        Dim prop_scale_colour_gradient2 = New prop_scale_colour_gradient2()

                        prop_scale_colour_gradient2.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_gradient2

                    ' The gradientn pair shares prop_scale_colour_gradientn.
                    Case Is = "norvetix.dataclass+scale_colour_gradientn"

                        Dim prop_scale_colour_gradientn = New prop_scale_colour_gradientn()

                        prop_scale_colour_gradientn.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_gradientn

                    ' The fill gradientn element uses the colour gradientn editor.
                    Case Is = "norvetix.dataclass+scale_fill_gradientn"

                        Dim prop_scale_colour_gradientn = New prop_scale_colour_gradientn()

                        prop_scale_colour_gradientn.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_gradientn

                    ' The viridis colour and fill keys share one editor.
                    Case Is = "norvetix.dataclass+scale_colour_viridis"

                        Dim prop_scale_colour_viridis = New prop_scale_colour_viridis()

                        prop_scale_colour_viridis.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_viridis

                    ' The fill viridis item reaches prop_scale_colour_viridis uncast.
                    Case Is = "norvetix.dataclass+scale_fill_viridis"

                        Dim prop_scale_colour_viridis = New prop_scale_colour_viridis()

                        prop_scale_colour_viridis.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_viridis

                    ' The brewer pair shares prop_scale_colour_brewer.
                    Case Is = "norvetix.dataclass+scale_colour_brewer"

                        Dim prop_scale_colour_brewer = New prop_scale_colour_brewer()

                        prop_scale_colour_brewer.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_brewer

                    ' The fill brewer element uses the colour brewer editor.
                    Case Is = "norvetix.dataclass+scale_fill_brewer"

                        Dim prop_scale_colour_brewer = New prop_scale_colour_brewer()

                        prop_scale_colour_brewer.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_brewer

                    ' The distiller pair shares prop_scale_colour_distiller.
                    Case Is = "norvetix.dataclass+scale_colour_distiller"

                        Dim prop_scale_colour_distiller = New prop_scale_colour_distiller()

                        prop_scale_colour_distiller.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_distiller

                    ' The fill distiller item goes to the colour distiller editor.
                    Case Is = "norvetix.dataclass+scale_fill_distiller"

                        Dim prop_scale_colour_distiller = New prop_scale_colour_distiller()

                        prop_scale_colour_distiller.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_distiller

                    ' The grey colour and fill keys share prop_scale_colour_grey.
                    Case Is = "norvetix.dataclass+scale_colour_grey"

                        Dim prop_scale_colour_grey = New prop_scale_colour_grey()

                        prop_scale_colour_grey.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_grey

                    ' The fill grey item is handed to the colour grey editor uncast.
                    Case Is = "norvetix.dataclass+scale_fill_grey"

                        Dim prop_scale_colour_grey = New prop_scale_colour_grey()

                        prop_scale_colour_grey.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_grey

                    ' The hue pair shares prop_scale_colour_hue.
                    Case Is = "norvetix.dataclass+scale_colour_hue"

                        Dim prop_scale_colour_hue = New prop_scale_colour_hue()

                        prop_scale_colour_hue.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_hue

                    ' The fill hue element uses the colour hue editor.
                    Case Is = "norvetix.dataclass+scale_fill_hue"

                        Dim prop_scale_colour_hue = New prop_scale_colour_hue()

                        prop_scale_colour_hue.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_hue

                    ' The colour identity editor is shared by four keys: the colour, fill, shape
                    ' and linetype identity scales.
                    Case Is = "norvetix.dataclass+scale_colour_identity"

                        Dim prop_scale_colour_identity = New prop_scale_colour_identity()

                        prop_scale_colour_identity.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_identity

                    ' The fill identity element reaches the colour identity editor.
                    Case Is = "norvetix.dataclass+scale_fill_identity"

                        Dim prop_scale_colour_identity = New prop_scale_colour_identity()

                        prop_scale_colour_identity.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_identity

                    ' The manual colour and fill keys share prop_scale_colour_manual. The manual
                    ' shape and linetype scales below use editors of their own.
                    Case Is = "norvetix.dataclass+scale_colour_manual"

                        Dim prop_scale_colour_manual = New prop_scale_colour_manual()

                        prop_scale_colour_manual.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_manual

                    ' The fill manual item is handed to the colour manual editor uncast.
                    Case Is = "norvetix.dataclass+scale_fill_manual"

                        Dim prop_scale_colour_manual = New prop_scale_colour_manual()

                        prop_scale_colour_manual.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_manual

                    ' The shape identity scale reuses the colour identity editor.
                    Case Is = "norvetix.dataclass+scale_shape_identity"

                        Dim prop_scale_colour_identity = New prop_scale_colour_identity()

                        ' The shape identity element is passed without a cast, which the shared
                        ' colour identity editor needs because it also takes colour, fill and
                        ' linetype elements.
                        prop_scale_colour_identity.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_identity


                    ' scale_shape_discrete has a dedicated editor and a typed cast, unlike the
                    ' shape identity scale above.
                    Case Is = "norvetix.dataclass+scale_shape_discrete"

                        Dim prop_scale_shape_discrete = New prop_scale_shape_discrete()

                        prop_scale_shape_discrete.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.scale_shape_discrete)

                        cProperties.Child = prop_scale_shape_discrete

                    ' scale_shape_manual is cast to its own class rather than sharing the colour
                    ' manual editor.
                    Case Is = "norvetix.dataclass+scale_shape_manual"

                        Dim prop_scale_shape_manual = New prop_scale_shape_manual()

                        prop_scale_shape_manual.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.scale_shape_manual)

                        cProperties.Child = prop_scale_shape_manual

                    ' The linetype identity scale also reuses the colour identity editor.
                    Case Is = "norvetix.dataclass+scale_linetype_identity"

                        Dim prop_scale_colour_identity = New prop_scale_colour_identity()

                        ' The linetype identity item reaches the colour identity editor uncast,
                        ' the fourth key to do so.
                        prop_scale_colour_identity.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_identity


                    ' scale_linetype_discrete gets its own typed editor.
                    Case Is = "norvetix.dataclass+scale_linetype_discrete"

                        Dim prop_scale_linetype_discrete = New prop_scale_linetype_discrete()

                        prop_scale_linetype_discrete.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.scale_linetype_discrete)

                        cProperties.Child = prop_scale_linetype_discrete

                    ' scale_linetype_manual is cast to its own class and bound to
                    ' prop_scale_linetype_manual.
                    Case Is = "norvetix.dataclass+scale_linetype_manual"

                        Dim prop_scale_linetype_manual = New prop_scale_linetype_manual()

                        prop_scale_linetype_manual.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.scale_linetype_manual)

                        cProperties.Child = prop_scale_linetype_manual


                    ' The continuous alpha editor serves three keys: continuous, discrete and
                    ' manual. It therefore takes the item uncast.
                    Case Is = "norvetix.dataclass+scale_alpha_continuous"

                        Dim prop_scale_alpha_continuous = New prop_scale_alpha_continuous()

                        prop_scale_alpha_continuous.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_alpha_continuous

                    ' The discrete and manual alpha scales reuse the continuous alpha editor.
                    Case Is = "norvetix.dataclass+scale_alpha_discrete"

                        ' The discrete alpha element is given the continuous alpha editor.
                        Dim prop_scale_alpha_continuous = New prop_scale_alpha_continuous()

                        prop_scale_alpha_continuous.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_alpha_continuous

                    Case Is = "norvetix.dataclass+scale_alpha_manual"

                        ' The manual alpha element also goes to the continuous alpha editor.
                        Dim prop_scale_alpha_continuous = New prop_scale_alpha_continuous()

                        prop_scale_alpha_continuous.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_alpha_continuous


                    ' scale_size shares its editor with scale_radius, so the item is passed
                    ' without a cast.
                    Case Is = "norvetix.dataclass+scale_size"

                        Dim prop_scale_size = New prop_scale_size()

                        prop_scale_size.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_size

                    ' scale_radius is edited with the same prop_scale_size editor as scale_size.
                    Case Is = "norvetix.dataclass+scale_radius"

                        Dim prop_scale_size = New prop_scale_size()

                        prop_scale_size.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_size

                    ' scale_size_area does not share the scale_size editor. It is cast to its own
                    ' class.
                    Case Is = "norvetix.dataclass+scale_size_area"

                        Dim prop_scale_size_area = New prop_scale_size_area()

                        prop_scale_size_area.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.scale_size_area)

                        cProperties.Child = prop_scale_size_area

                    ' expand_limits is bound to prop_expand_limits through a typed cast.
                    Case Is = "norvetix.dataclass+expand_limits"

                        Dim prop_expand_limits = New prop_expand_limits()

                        prop_expand_limits.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.expand_limits)

                        cProperties.Child = prop_expand_limits

                    ' The guides element gets a dedicated editor.
                    Case Is = "norvetix.dataclass+guides"

                        Dim prop_guides = New prop_guides()

                        prop_guides.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.guides)

                        cProperties.Child = prop_guides

                    ' gg_custom is cast to its own class and given prop_gg_custom.
                    Case Is = "norvetix.dataclass+gg_custom"

                        Dim prop_gg_custom = New prop_gg_custom()

                        prop_gg_custom.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.gg_custom)

                        cProperties.Child = prop_gg_custom

                    ' annotate is an exact key. annotate_textp has its own Case further down.
                    Case Is = "norvetix.dataclass+annotate"

                        Dim prop_annotate = New prop_annotate()

                        prop_annotate.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.annotate)

                        cProperties.Child = prop_annotate

                    ' annotation_custom gets its own typed editor.
                    Case Is = "norvetix.dataclass+annotation_custom"

                        Dim prop_annotation_custom = New prop_annotation_custom()

                        prop_annotation_custom.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.annotation_custom)

                        cProperties.Child = prop_annotation_custom


                    ' annotation_logticks is bound through a typed cast to its own class.
                    Case Is = "norvetix.dataclass+annotation_logticks"

                        Dim prop_annotation_logticks = New prop_annotation_logticks()

                        prop_annotation_logticks.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.annotation_logticks)

                        cProperties.Child = prop_annotation_logticks

                    ' annotation_raster is separate from geom_raster and has a dedicated editor.
                    Case Is = "norvetix.dataclass+annotation_raster"

                        Dim prop_annotation_raster = New prop_annotation_raster()

                        prop_annotation_raster.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.annotation_raster)

                        cProperties.Child = prop_annotation_raster

                    ' The repel label element gets prop_geom_label_repel, not the plain label
                    ' editor.
                    Case Is = "norvetix.dataclass+geom_label_repel"

                        Dim prop_geom_label_repel = New prop_geom_label_repel()

                        prop_geom_label_repel.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_label_repel)

                        cProperties.Child = prop_geom_label_repel

                    ' The repel text element gets its own editor, separate from geom_text.
                    Case Is = "norvetix.dataclass+geom_text_repel"

                        Dim prop_geom_text_repel = New prop_geom_text_repel()

                        prop_geom_text_repel.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_text_repel)

                        cProperties.Child = prop_geom_text_repel


                    ' stat_chull is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_chull"

                        Dim prop_stat_chull = New prop_stat_chull()

                        prop_stat_chull.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_chull)

                        cProperties.Child = prop_stat_chull


                    ' stat_compare_means has a dedicated editor.
                    Case Is = "norvetix.dataclass+stat_compare_means"

                        Dim prop_stat_compare_means = New prop_stat_compare_means()

                        prop_stat_compare_means.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_compare_means)

                        cProperties.Child = prop_stat_compare_means

                    ' stat_cor is bound to prop_stat_cor through a typed cast.
                    Case Is = "norvetix.dataclass+stat_cor"

                        Dim prop_stat_cor = New prop_stat_cor()

                        prop_stat_cor.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_cor)

                        cProperties.Child = prop_stat_cor


                    ' stat_mean gets its own editor.
                    Case Is = "norvetix.dataclass+stat_mean"

                        Dim prop_stat_mean = New prop_stat_mean()

                        prop_stat_mean.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_mean)

                        cProperties.Child = prop_stat_mean

                    ' stat_stars is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_stars"

                        Dim prop_stat_stars = New prop_stat_stars()

                        prop_stat_stars.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_stars)

                        cProperties.Child = prop_stat_stars


                    ' geom_density_ridges, geom_density_ridges_gradient, geom_density_ridges2,
                    ' geom_ridgeline and geom_ridgeline_gradient all share prop_geom_joy, with the
                    ' item passed uncast.
                    Case Is = "norvetix.dataclass+geom_density_ridges"

                        ' The shared ridge editor is created without parentheses, which calls the
                        ' same parameterless constructor.
                        Dim prop_geom_joy = New prop_geom_joy

                        ' The ridge item is passed uncast because five different classes reach
                        ' prop_geom_joy.
                        prop_geom_joy.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_joy


                    ' The gradient ridge element is the second of the five keys routed to
                    ' prop_geom_joy.
                    Case Is = "norvetix.dataclass+geom_density_ridges_gradient"

                        Dim prop_geom_joy = New prop_geom_joy

                        prop_geom_joy.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_joy


                    ' geom_density_ridges2 is matched separately from geom_density_ridges. The
                    ' trailing "2" makes the strings unequal.
                    Case Is = "norvetix.dataclass+geom_density_ridges2"

                        Dim prop_geom_joy = New prop_geom_joy

                        prop_geom_joy.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_joy


                    ' geom_ridgeline reaches the same ridge editor.
                    Case Is = "norvetix.dataclass+geom_ridgeline"

                        Dim prop_geom_joy = New prop_geom_joy

                        prop_geom_joy.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_joy


                    ' geom_ridgeline_gradient is the last of the five keys sharing prop_geom_joy.
                    Case Is = "norvetix.dataclass+geom_ridgeline_gradient"

                        Dim prop_geom_joy = New prop_geom_joy

                        prop_geom_joy.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_joy

                    ' The stat ridge element uses prop_stat_joy and, unlike the geom ridge keys,
                    ' is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_density_ridges"

                        Dim prop_stat_joy = New prop_stat_joy

                        prop_stat_joy.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_density_ridges)

                        cProperties.Child = prop_stat_joy


                    ' stat_binline gets its own typed editor.
                    Case Is = "norvetix.dataclass+stat_binline"

                        Dim prop_stat_binline = New prop_stat_binline

                        prop_stat_binline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_binline)

                        cProperties.Child = prop_stat_binline

                    ' geom_treemap and geom_treemap_subgroup_border share prop_geom_treemap.
                    Case Is = "norvetix.dataclass+geom_treemap"

                        Dim prop_geom_treemap = New prop_geom_treemap
                        ' The treemap element is passed uncast because the subgroup border element
                        ' shares this editor.
                        prop_geom_treemap.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_treemap


                    ' The subgroup border key is matched in full, so it is not confused with
                    ' geom_treemap or the subgroup text key.
                    Case Is = "norvetix.dataclass+geom_treemap_subgroup_border"

                        Dim prop_geom_treemap = New prop_geom_treemap

                        prop_geom_treemap.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_treemap


                    ' geom_treemap_subgroup_text and geom_treemap_text share
                    ' prop_geom_treemap_text.
                    Case Is = "norvetix.dataclass+geom_treemap_subgroup_text"

                        Dim prop_geom_treemap_text = New prop_geom_treemap_text
                        ' The subgroup text element reaches prop_geom_treemap_text uncast, as the
                        ' plain treemap text element does below.
                        prop_geom_treemap_text.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_treemap_text


                    Case Is = "norvetix.dataclass+geom_treemap_text"

                        Dim prop_geom_treemap_text = New prop_geom_treemap_text
                        ' geom_treemap_text shares the editor with the subgroup text element and
                        ' is passed without a cast.
                        prop_geom_treemap_text.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_treemap_text

                    ' geom_fit_text has its own editor and a typed cast.
                    Case Is = "norvetix.dataclass+geom_fit_text"

                        Dim prop_geom_fit_text = New prop_geom_fit_text()

                        prop_geom_fit_text.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_fit_text)

                        cProperties.Child = prop_geom_fit_text


                    ' geom_mosaic is bound through a typed cast to its own class.
                    Case Is = "norvetix.dataclass+geom_mosaic"

                        Dim prop_geom_mosaic = New prop_geom_mosaic

                        prop_geom_mosaic.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_mosaic)

                        cProperties.Child = prop_geom_mosaic

                    ' The five cyclical scales, for alpha, colour, fill, linetype and size, all
                    ' share prop_scale_cyclical.
                    Case Is = "norvetix.dataclass+scale_alpha_cyclical"

                        Dim prop_scale_cyclical = New prop_scale_cyclical

                        ' The cyclical item is passed uncast so that the five cyclical classes can
                        ' share this editor.
                        prop_scale_cyclical.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_cyclical


                    ' The colour cyclical element uses the shared cyclical editor.
                    Case Is = "norvetix.dataclass+scale_colour_cyclical"

                        Dim prop_scale_cyclical = New prop_scale_cyclical

                        prop_scale_cyclical.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_cyclical


                    ' The fill cyclical element reaches the same editor.
                    Case Is = "norvetix.dataclass+scale_fill_cyclical"

                        Dim prop_scale_cyclical = New prop_scale_cyclical

                        prop_scale_cyclical.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_cyclical


                    ' The linetype cyclical element goes to prop_scale_cyclical as well.
                    Case Is = "norvetix.dataclass+scale_linetype_cyclical"

                        Dim prop_scale_cyclical = New prop_scale_cyclical

                        prop_scale_cyclical.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_cyclical


                    ' The size cyclical element completes the five keys sharing
                    ' prop_scale_cyclical.
                    Case Is = "norvetix.dataclass+scale_size_cyclical"

                        Dim prop_scale_cyclical = New prop_scale_cyclical

                        prop_scale_cyclical.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_cyclical


                    ' north gets a dedicated editor through a typed cast.
                    Case Is = "norvetix.dataclass+north"

                        Dim prop_north = New prop_north()

                        prop_north.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.north)

                        cProperties.Child = prop_north

                    ' scalebar is cast to its own class and given prop_scalebar.
                    Case Is = "norvetix.dataclass+scalebar"

                        Dim prop_scalebar = New prop_scalebar()

                        prop_scalebar.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.scalebar)

                        cProperties.Child = prop_scalebar

                    ' geom_encircle gets its own typed editor.
                    Case Is = "norvetix.dataclass+geom_encircle"

                        Dim prop_geom_encircle = New prop_geom_encircle()

                        prop_geom_encircle.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_encircle)

                        cProperties.Child = prop_geom_encircle

                    ' annotate_textp is separate from annotate and has its own editor.
                    Case Is = "norvetix.dataclass+annotate_textp"

                        Dim prop_annotate_textp = New prop_annotate_textp()

                        prop_annotate_textp.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.annotate_textp)

                        cProperties.Child = prop_annotate_textp


                    ' coord_proj is cast to its own class and given prop_coord_proj.
                    Case Is = "norvetix.dataclass+coord_proj"

                        Dim prop_coord_proj = New prop_coord_proj()

                        prop_coord_proj.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.coord_proj)

                        cProperties.Child = prop_coord_proj


                    ' geom_dumbbell gets a dedicated editor.
                    Case Is = "norvetix.dataclass+geom_dumbbell"

                        Dim prop_geom_dumbbell = New prop_geom_dumbbell()

                        prop_geom_dumbbell.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_dumbbell)

                        cProperties.Child = prop_geom_dumbbell

                    ' geom_lollipop is bound through a typed cast.
                    Case Is = "norvetix.dataclass+geom_lollipop"

                        Dim prop_geom_lollipop = New prop_geom_lollipop()

                        prop_geom_lollipop.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_lollipop)

                        cProperties.Child = prop_geom_lollipop


                    ' geom_xspline and stat_xspline are separate keys with separate editors.
                    Case Is = "norvetix.dataclass+geom_xspline"

                        Dim prop_geom_xspline = New prop_geom_xspline()

                        prop_geom_xspline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_xspline)

                        cProperties.Child = prop_geom_xspline


                    ' stat_xspline is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_xspline"

                        Dim prop_stat_xspline = New prop_stat_xspline()

                        prop_stat_xspline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_xspline)

                        cProperties.Child = prop_stat_xspline


                    ' geom_emoji and geom_fontawesome share the prop_add_emoji editor.
                    Case Is = "norvetix.dataclass+geom_emoji"

                        ' The editor class is prop_add_emoji, while the local is named
                        ' prop_geom_emoji. Only the class built by New decides which editor
                        ' appears.
                        Dim prop_geom_emoji = New prop_add_emoji

                        ' The emoji item is passed uncast because geom_fontawesome shares this
                        ' editor.
                        prop_geom_emoji.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_emoji

                    Case Is = "norvetix.dataclass+geom_fontawesome"

                        Dim prop_geom_emoji = New prop_add_emoji

                        ' The fontawesome element reaches prop_add_emoji without a type check.
                        prop_geom_emoji.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_emoji


                    ' geom_bkde and geom_bkde2d are separate keys. Exact matching keeps the 2d
                    ' form out of this branch.
                    Case Is = "norvetix.dataclass+geom_bkde"

                        Dim prop_geom_bkde = New prop_geom_bkde()

                        prop_geom_bkde.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bkde)

                        cProperties.Child = prop_geom_bkde

                    ' stat_bkde gets its own editor, separate from geom_bkde.
                    Case Is = "norvetix.dataclass+stat_bkde"

                        Dim prop_stat_bkde = New prop_stat_bkde()

                        prop_stat_bkde.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bkde)

                        cProperties.Child = prop_stat_bkde


                    ' geom_bkde2d is cast to its own class and given prop_geom_bkde2d.
                    Case Is = "norvetix.dataclass+geom_bkde2d"

                        Dim prop_geom_bkde2d = New prop_geom_bkde2d

                        prop_geom_bkde2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bkde2d)

                        cProperties.Child = prop_geom_bkde2d


                    ' stat_bkde2d has a dedicated typed editor.
                    Case Is = "norvetix.dataclass+stat_bkde2d"

                        Dim prop_stat_bkde2d = New prop_stat_bkde2d()

                        prop_stat_bkde2d.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bkde2d)

                        cProperties.Child = prop_stat_bkde2d

                    ' stat_ash is bound through a typed cast.
                    Case Is = "norvetix.dataclass+stat_ash"

                        Dim prop_stat_ash = New prop_stat_ash()

                        prop_stat_ash.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_ash)

                        cProperties.Child = prop_stat_ash


                    ' stat_stepribbon gets its own editor.
                    Case Is = "norvetix.dataclass+stat_stepribbon"

                        Dim prop_stat_stepribbon = New prop_stat_stepribbon()

                        prop_stat_stepribbon.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_stepribbon)

                        cProperties.Child = prop_stat_stepribbon


                    ' stat_steamgraph is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_steamgraph"

                        Dim prop_stat_steamgraph = New prop_stat_steamgraph()

                        prop_stat_steamgraph.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_steamgraph)

                        cProperties.Child = prop_stat_steamgraph

                    ' stat_waterfall is created without parentheses and then bound through a typed
                    ' cast.
                    Case Is = "norvetix.dataclass+stat_waterfall"

                        Dim prop_stat_waterfall = New prop_stat_waterfall

                        prop_stat_waterfall.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_waterfall)

                        cProperties.Child = prop_stat_waterfall


                    ' stat_peaks and stat_valleys share prop_stat_peaks.
                    Case Is = "norvetix.dataclass+stat_peaks"

                        Dim prop_stat_peaks = New prop_stat_peaks()

                        ' The peaks item is passed uncast because stat_valleys shares this editor.
                        prop_stat_peaks.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_stat_peaks


                    Case Is = "norvetix.dataclass+stat_valleys"

                        Dim prop_stat_peaks = New prop_stat_peaks()

                        ' The valleys element reaches prop_stat_peaks without a cast.
                        prop_stat_peaks.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_stat_peaks


                    ' stat_poly_eq gets a dedicated editor with a typed cast.
                    Case Is = "norvetix.dataclass+stat_poly_eq"

                        Dim prop_stat_poly_eq = New prop_stat_poly_eq

                        prop_stat_poly_eq.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_poly_eq)

                        cProperties.Child = prop_stat_poly_eq

                    ' stat_dens2d_filter and stat_dens2d_filter_g share prop_stat_dens2d_filter.
                    Case Is = "norvetix.dataclass+stat_dens2d_filter"

                        Dim prop_stat_dens2d_filter = New prop_stat_dens2d_filter()

                        ' The item goes in uncast because the _g variant below shares
                        ' prop_stat_dens2d_filter.
                        prop_stat_dens2d_filter.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_stat_dens2d_filter


                    ' The _g suffix makes this a separate key from stat_dens2d_filter, though both
                    ' reach the same editor.
                    Case Is = "norvetix.dataclass+stat_dens2d_filter_g"

                        Dim prop_stat_dens2d_filter = New prop_stat_dens2d_filter()

                        prop_stat_dens2d_filter.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_stat_dens2d_filter


                    ' stat_fit_deviations is bound through a typed cast to its own class.
                    Case Is = "norvetix.dataclass+stat_fit_deviations"

                        Dim prop_stat_fit_deviations = New prop_stat_fit_deviations()

                        prop_stat_fit_deviations.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_fit_deviations)

                        cProperties.Child = prop_stat_fit_deviations


                    ' The pp band, line and point keys each have their own editor.
                    Case Is = "norvetix.dataclass+stat_pp_band"

                        Dim prop_stat_pp_band = New prop_stat_pp_band()

                        prop_stat_pp_band.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_pp_band)

                        cProperties.Child = prop_stat_pp_band


                    ' stat_pp_line gets prop_stat_pp_line with a typed cast.
                    Case Is = "norvetix.dataclass+stat_pp_line"

                        Dim prop_stat_pp_line = New prop_stat_pp_line()

                        prop_stat_pp_line.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_pp_line)

                        cProperties.Child = prop_stat_pp_line


                    ' stat_pp_point is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_pp_point"

                        Dim prop_stat_pp_point = New prop_stat_pp_point()

                        prop_stat_pp_point.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_pp_point)

                        cProperties.Child = prop_stat_pp_point


                    ' stat_qq_band is separate from stat_qq above and has its own editor.
                    Case Is = "norvetix.dataclass+stat_qq_band"

                        Dim prop_stat_qq_band = New prop_stat_qq_band()

                        prop_stat_qq_band.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_qq_band)

                        cProperties.Child = prop_stat_qq_band

                    ' stat_qq_line gets a dedicated typed editor.
                    Case Is = "norvetix.dataclass+stat_qq_line"

                        Dim prop_stat_qq_line = New prop_stat_qq_line()

                        prop_stat_qq_line.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_qq_line)

                        cProperties.Child = prop_stat_qq_line


                    ' stat_qq_point is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_qq_point"

                        Dim prop_stat_qq_point = New prop_stat_qq_point()

                        prop_stat_qq_point.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_qq_point)

                        cProperties.Child = prop_stat_qq_point

                    ' stat_horizon and geom_horizon are separate keys with separate editors.
                    Case Is = "norvetix.dataclass+stat_horizon"

                        Dim prop_stat_horizon = New prop_stat_horizon()

                        prop_stat_horizon.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_horizon)

                        cProperties.Child = prop_stat_horizon


                    ' geom_horizon is bound through a typed cast.
                    Case Is = "norvetix.dataclass+geom_horizon"

                        Dim prop_geom_horizon = New prop_geom_horizon()

                        prop_geom_horizon.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_horizon)

                        cProperties.Child = prop_geom_horizon

                    ' geom_arc and geom_arc_bar are distinct keys. The longer one is not caught
                    ' here.
                    Case Is = "norvetix.dataclass+geom_arc"

                        Dim prop_geom_arc = New prop_geom_arc()

                        prop_geom_arc.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_arc)

                        cProperties.Child = prop_geom_arc


                    ' geom_arc_bar gets its own editor.
                    Case Is = "norvetix.dataclass+geom_arc_bar"

                        Dim prop_geom_arc_bar = New prop_geom_arc_bar()

                        prop_geom_arc_bar.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_arc_bar)

                        cProperties.Child = prop_geom_arc_bar

                    ' The bezier stat and geom keys each have their own editor.
                    Case Is = "norvetix.dataclass+stat_bezier"

                        Dim prop_stat_bezier = New prop_stat_bezier()

                        prop_stat_bezier.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bezier)

                        cProperties.Child = prop_stat_bezier

                    Case Is = "norvetix.dataclass+geom_bezier"

                        Dim prop_geom_bezier = New prop_geom_bezier()

                        prop_geom_bezier.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bezier)

                        cProperties.Child = prop_geom_bezier


                    ' The open and closed bspline forms are four separate keys, each with its own
                    ' editor and typed cast.
                    Case Is = "norvetix.dataclass+stat_bspline"

                        Dim prop_stat_bspline = New prop_stat_bspline()

                        prop_stat_bspline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bspline)

                        cProperties.Child = prop_stat_bspline


                    Case Is = "norvetix.dataclass+geom_bspline"

                        Dim prop_geom_bspline = New prop_geom_bspline()

                        prop_geom_bspline.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bspline)

                        cProperties.Child = prop_geom_bspline


                    ' stat_bspline_closed is matched in full, distinct from stat_bspline.
                    Case Is = "norvetix.dataclass+stat_bspline_closed"

                        Dim prop_stat_bspline_closed = New prop_stat_bspline_closed()

                        prop_stat_bspline_closed.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_bspline_closed)

                        cProperties.Child = prop_stat_bspline_closed


                    ' geom_bspline_closed is cast to its own class.
                    Case Is = "norvetix.dataclass+geom_bspline_closed"

                        Dim prop_geom_bspline_closed = New prop_geom_bspline_closed

                        prop_geom_bspline_closed.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_bspline_closed)

                        cProperties.Child = prop_geom_bspline_closed

                    ' geom_link and geom_link2 share prop_geom_link.
                    Case Is = "norvetix.dataclass+geom_link"

                        Dim prop_geom_link = New prop_geom_link

                        ' The link item is passed uncast so that geom_link2 can share
                        ' prop_geom_link.
                        prop_geom_link.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_link


                    Case Is = "norvetix.dataclass+geom_link2"

                        Dim prop_geom_link = New prop_geom_link

                        ' geom_link2 reaches the same link editor without a cast.
                        prop_geom_link.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_link

                    ' stat_circle and geom_circle each get a typed editor of their own.
                    Case Is = "norvetix.dataclass+stat_circle"

                        Dim prop_stat_circle = New prop_stat_circle

                        prop_stat_circle.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_circle)

                        cProperties.Child = prop_stat_circle


                    Case Is = "norvetix.dataclass+geom_circle"

                        Dim prop_geom_circle = New prop_geom_circle

                        prop_geom_circle.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_circle)

                        cProperties.Child = prop_geom_circle

                    ' stat_sina and geom_sina are separate keys with separate editors.
                    Case Is = "norvetix.dataclass+stat_sina"

                        Dim prop_stat_sina = New prop_stat_sina()

                        prop_stat_sina.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_sina)

                        cProperties.Child = prop_stat_sina


                    Case Is = "norvetix.dataclass+geom_sina"

                        Dim prop_geom_sina = New prop_geom_sina()

                        prop_geom_sina.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_sina)

                        cProperties.Child = prop_geom_sina

                    ' geom_voronoi_tile and geom_delaunay_tile share prop_geom_voronoi_tile.
                    Case Is = "norvetix.dataclass+geom_voronoi_tile"

                        Dim prop_geom_voronoi_tile = New prop_geom_voronoi_tile()

                        ' The voronoi item is passed uncast because the delaunay element shares
                        ' this editor.
                        prop_geom_voronoi_tile.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_voronoi_tile

                    Case Is = "norvetix.dataclass+geom_delaunay_tile"

                        ' The delaunay element gets a prop_geom_voronoi_tile editor, built without
                        ' parentheses.
                        Dim prop_geom_voronoi_tile = New prop_geom_voronoi_tile

                        prop_geom_voronoi_tile.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_voronoi_tile

                    ' stat_delvor_summary is cast to its own class.
                    Case Is = "norvetix.dataclass+stat_delvor_summary"

                        Dim prop_stat_delvor_summary = New prop_stat_delvor_summary()

                        prop_stat_delvor_summary.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.stat_delvor_summary)

                        cProperties.Child = prop_stat_delvor_summary


                    Case Is = "norvetix.dataclass+geom_mark_circle"

                        Dim prop_geom_mark_circle = New prop_geom_mark_circle()

                        ' The circle mark element is passed without a cast even though no other
                        ' key is routed to prop_geom_mark_circle here.
                        prop_geom_mark_circle.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_mark_circle

                    Case Is = "norvetix.dataclass+geom_mark_ellipsis"

                        ' geom_mark_ellipsis is bound through a typed cast.
                        Dim prop_geom_mark_ellipsis = New prop_geom_mark_ellipsis

                        prop_geom_mark_ellipsis.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_mark_ellipsis)

                        cProperties.Child = prop_geom_mark_ellipsis

                    Case Is = "norvetix.dataclass+geom_mark_rect"

                        Dim prop_geom_mark_rect = New prop_geom_mark_rect()

                        ' The rect mark element is passed uncast, while the ellipsis and hull
                        ' marks nearby use casts.
                        prop_geom_mark_rect.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_geom_mark_rect


                    ' geom_mark_hull gets its own typed editor.
                    Case Is = "norvetix.dataclass+geom_mark_hull"

                        Dim prop_geom_mark_hull = New prop_geom_mark_hull()

                        prop_geom_mark_hull.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_mark_hull)

                        cProperties.Child = prop_geom_mark_hull


                    Case Is = "norvetix.dataclass+facet_grid_paginate"

                        ' The variable is named prop_facet_grid but holds a
                        ' prop_facet_grid_paginate editor. Only the instance type decides which
                        ' editor appears.
                        Dim prop_facet_grid = New prop_facet_grid_paginate()

                        prop_facet_grid.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.facet_grid_paginate)

                        cProperties.Child = prop_facet_grid


                    ' facet_wrap_paginate has its own editor, separate from facet_wrap.
                    Case Is = "norvetix.dataclass+facet_wrap_paginate"

                        Dim prop_facet_wrap_paginate = New prop_facet_wrap_paginate()

                        prop_facet_wrap_paginate.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.facet_wrap_paginate)

                        cProperties.Child = prop_facet_wrap_paginate


                    ' facet_zoom is cast to its own class.
                    Case Is = "norvetix.dataclass+facet_zoom"

                        Dim prop_facet_zoom = New prop_facet_zoom()

                        prop_facet_zoom.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.facet_zoom)

                        cProperties.Child = prop_facet_zoom

                    ' facet_geo gets a dedicated editor.
                    Case Is = "norvetix.dataclass+facet_geo"

                        Dim prop_facet_geo = New prop_facet_geo()

                        prop_facet_geo.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.facet_geo)

                        cProperties.Child = prop_facet_geo


                    ' geom_beeswarm and geom_quasirandom each have their own typed editor.
                    Case Is = "norvetix.dataclass+geom_beeswarm"

                        Dim prop_geom_beeswarm = New prop_geom_beeswarm()

                        prop_geom_beeswarm.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_beeswarm)

                        cProperties.Child = prop_geom_beeswarm


                    Case Is = "norvetix.dataclass+geom_quasirandom"

                        Dim prop_geom_quasirandom = New prop_geom_quasirandom()

                        prop_geom_quasirandom.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_quasirandom)

                        cProperties.Child = prop_geom_quasirandom

                    ' The themes from theme_base to theme_par use the generic theme_ editor, as
                    ' the built-in themes above do.
                    Case Is = "norvetix.dataclass+theme_base"

                        ' theme_base returns to the generic theme_ editor. The local again shadows
                        ' the class name inside this block only.
                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_calc uses the generic theme editor with no cast.
                    Case Is = "norvetix.dataclass+theme_calc"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_few takes the same uncast path to theme_.
                    Case Is = "norvetix.dataclass+theme_few"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_


                    ' theme_fivethirtyeight is routed to the generic theme editor.
                    Case Is = "norvetix.dataclass+theme_fivethirtyeight"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_foundation uses theme_ like the other themes in this run.
                    Case Is = "norvetix.dataclass+theme_foundation"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_gdocs goes to the generic theme editor.
                    Case Is = "norvetix.dataclass+theme_gdocs"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_igray is handed to theme_ uncast.
                    Case Is = "norvetix.dataclass+theme_igray"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_map is a separate key from geom_map and coord_map and goes to the
                    ' generic theme editor.
                    Case Is = "norvetix.dataclass+theme_map"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' theme_par is the last theme in this run to use the generic editor.
                    Case Is = "norvetix.dataclass+theme_par"

                        Dim theme_ = New theme_()

                        theme_.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = theme_

                    ' The themes from here to theme_wsj each get a typed editor of their own
                    ' instead of theme_. theme_solarized and theme_solarized_2 are the exception
                    ' and share one editor.
                    Case Is = "norvetix.dataclass+theme_economist"

                        Dim prop_theme_economist = New prop_theme_economist()

                        ' The typed cast here differs from the generic theme branches:
                        ' prop_theme_economist only receives a DataClass.theme_economist.
                        prop_theme_economist.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_economist)

                        cProperties.Child = prop_theme_economist

                    ' theme_economist_white has its own editor rather than sharing the economist
                    ' one.
                    Case Is = "norvetix.dataclass+theme_economist_white"

                        Dim prop_theme_economist_white = New prop_theme_economist_white()

                        prop_theme_economist_white.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_economist_white)

                        cProperties.Child = prop_theme_economist_white

                    ' theme_excel is cast to its own class.
                    Case Is = "norvetix.dataclass+theme_excel"

                        Dim prop_theme_excel = New prop_theme_excel()

                        prop_theme_excel.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_excel)

                        cProperties.Child = prop_theme_excel

                    ' theme_hc gets a dedicated typed editor.
                    Case Is = "norvetix.dataclass+theme_hc"

                        Dim prop_theme_hc = New prop_theme_hc()

                        prop_theme_hc.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_hc)

                        cProperties.Child = prop_theme_hc

                    ' theme_pander is bound through a typed cast.
                    Case Is = "norvetix.dataclass+theme_pander"

                        Dim prop_theme_pander = New prop_theme_pander()

                        prop_theme_pander.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_pander)

                        cProperties.Child = prop_theme_pander


                    ' theme_solarized and theme_solarized_2 share prop_theme_solarized, so the
                    ' item is passed uncast.
                    Case Is = "norvetix.dataclass+theme_solarized"

                        Dim prop_theme_solarized = New prop_theme_solarized()

                        prop_theme_solarized.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_theme_solarized

                    Case Is = "norvetix.dataclass+theme_solarized_2"

                        ' theme_solarized_2 reaches the same solarized editor, passed without a
                        ' cast.
                        Dim prop_theme_solarized = New prop_theme_solarized()

                        prop_theme_solarized.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_theme_solarized

                    ' theme_solid gets its own typed editor.
                    Case Is = "norvetix.dataclass+theme_solid"

                        Dim prop_theme_solid = New prop_theme_solid()

                        prop_theme_solid.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_solid)

                        cProperties.Child = prop_theme_solid

                    ' theme_stata is cast to its own class.
                    Case Is = "norvetix.dataclass+theme_stata"

                        Dim prop_theme_stata = New prop_theme_stata()

                        prop_theme_stata.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_stata)

                        cProperties.Child = prop_theme_stata

                    ' theme_tufte gets prop_theme_tufte through a typed cast.
                    Case Is = "norvetix.dataclass+theme_tufte"

                        Dim prop_theme_tufte = New prop_theme_tufte()

                        prop_theme_tufte.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_tufte)

                        cProperties.Child = prop_theme_tufte

                    ' theme_wsj is the last theme with a dedicated typed editor.
                    Case Is = "norvetix.dataclass+theme_wsj"

                        Dim prop_theme_wsj = New prop_theme_wsj()

                        prop_theme_wsj.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.theme_wsj)

                        cProperties.Child = prop_theme_wsj


                    ' prop_scale_colour_calc serves the colour and fill forms of calc, colorblind,
                    ' fivethirtyeight, gdocs, pander and ptol.
                    Case Is = "norvetix.dataclass+scale_colour_calc"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        ' The calc editor receives the item uncast because twelve keys reach it:
                        ' the colour and fill forms of six scale families.
                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc


                    ' The fill calc element uses the colour calc editor.
                    Case Is = "norvetix.dataclass+scale_fill_calc"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The canva pair has its own editor rather than the calc one.
                    Case Is = "norvetix.dataclass+scale_colour_canva"

                        Dim prop_scale_colour_canva = New prop_scale_colour_canva

                        prop_scale_colour_canva.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_canva


                    ' The fill canva item reaches prop_scale_colour_canva uncast.
                    Case Is = "norvetix.dataclass+scale_fill_canva"

                        Dim prop_scale_colour_canva = New prop_scale_colour_canva

                        prop_scale_colour_canva.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_canva


                    ' The colorblind scales reuse the calc editor.
                    Case Is = "norvetix.dataclass+scale_colour_colorblind"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The fill colorblind element also reaches the calc editor.
                    Case Is = "norvetix.dataclass+scale_fill_colorblind"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc


                    ' The economist scale pair has its own editor.
                    Case Is = "norvetix.dataclass+scale_colour_economist"

                        Dim prop_scale_colour_economist = New prop_scale_colour_economist

                        prop_scale_colour_economist.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_economist

                    ' The fill economist element uses the colour economist editor.
                    Case Is = "norvetix.dataclass+scale_fill_economist"

                        Dim prop_scale_colour_economist = New prop_scale_colour_economist

                        prop_scale_colour_economist.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_economist

                    ' The excel colour and fill keys share prop_scale_colour_excel.
                    Case Is = "norvetix.dataclass+scale_colour_excel"

                        Dim prop_scale_colour_excel = New prop_scale_colour_excel

                        prop_scale_colour_excel.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_excel


                    ' The fill excel item reaches the colour excel editor uncast.
                    Case Is = "norvetix.dataclass+scale_fill_excel"

                        Dim prop_scale_colour_excel = New prop_scale_colour_excel

                        prop_scale_colour_excel.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_excel


                    ' The few pair shares prop_scale_colour_few.
                    Case Is = "norvetix.dataclass+scale_colour_few"

                        Dim prop_scale_colour_few = New prop_scale_colour_few

                        prop_scale_colour_few.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_few

                    ' The fill few element uses the colour few editor.
                    Case Is = "norvetix.dataclass+scale_fill_few"

                        Dim prop_scale_colour_few = New prop_scale_colour_few

                        prop_scale_colour_few.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_few

                    ' The fivethirtyeight scales reuse the calc editor.
                    Case Is = "norvetix.dataclass+scale_colour_fivethirtyeight"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The fill fivethirtyeight element is handed to the calc editor.
                    Case Is = "norvetix.dataclass+scale_fill_fivethirtyeight"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The gdocs scales reuse the calc editor.
                    Case Is = "norvetix.dataclass+scale_colour_gdocs"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The fill gdocs element also uses the calc editor.
                    Case Is = "norvetix.dataclass+scale_fill_gdocs"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The hc pair shares prop_scale_colour_hc.
                    Case Is = "norvetix.dataclass+scale_colour_hc"

                        Dim prop_scale_colour_hc = New prop_scale_colour_hc

                        prop_scale_colour_hc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_hc


                    ' The fill hc item goes to the colour hc editor.
                    Case Is = "norvetix.dataclass+scale_fill_hc"

                        Dim prop_scale_colour_hc = New prop_scale_colour_hc

                        prop_scale_colour_hc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_hc

                    ' The pander scales reuse the calc editor.
                    Case Is = "norvetix.dataclass+scale_colour_pander"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The fill pander element reaches the calc editor uncast.
                    Case Is = "norvetix.dataclass+scale_fill_pander"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc


                    ' The ptol scales reuse the calc editor.
                    Case Is = "norvetix.dataclass+scale_colour_ptol"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc

                    ' The fill ptol element is the last of the twelve keys routed to
                    ' prop_scale_colour_calc.
                    Case Is = "norvetix.dataclass+scale_fill_ptol"

                        Dim prop_scale_colour_calc = New prop_scale_colour_calc

                        prop_scale_colour_calc.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_calc


                    ' The solarized scale pair shares prop_scale_colour_solarized, separate from
                    ' the solarized theme editor.
                    Case Is = "norvetix.dataclass+scale_colour_solarized"

                        Dim prop_scale_colour_solarized = New prop_scale_colour_solarized

                        prop_scale_colour_solarized.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_solarized


                    ' The fill solarized item reaches the colour solarized editor.
                    Case Is = "norvetix.dataclass+scale_fill_solarized"

                        Dim prop_scale_colour_solarized = New prop_scale_colour_solarized

                        prop_scale_colour_solarized.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_solarized


                    ' The stata pair shares prop_scale_colour_stata.
                    Case Is = "norvetix.dataclass+scale_colour_stata"

                        Dim prop_scale_colour_stata = New prop_scale_colour_stata

                        prop_scale_colour_stata.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_stata


                    ' The fill stata element uses the colour stata editor.
                    Case Is = "norvetix.dataclass+scale_fill_stata"

                        Dim prop_scale_colour_stata = New prop_scale_colour_stata

                        prop_scale_colour_stata.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_stata

                    ' The tableau pair shares one editor.
                    Case Is = "norvetix.dataclass+scale_colour_tableau"

                        Dim prop_scale_colour_tableau = New prop_scale_colour_tableau

                        prop_scale_colour_tableau.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_tableau


                    ' The fill tableau item goes to prop_scale_colour_tableau uncast.
                    Case Is = "norvetix.dataclass+scale_fill_tableau"

                        Dim prop_scale_colour_tableau = New prop_scale_colour_tableau

                        prop_scale_colour_tableau.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_tableau


                    ' The wsj colour and fill keys share prop_scale_colour_wsj.
                    Case Is = "norvetix.dataclass+scale_colour_wsj"

                        Dim prop_scale_colour_wsj = New prop_scale_colour_wsj

                        prop_scale_colour_wsj.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_wsj


                    ' The fill wsj element reaches the colour wsj editor.
                    Case Is = "norvetix.dataclass+scale_fill_wsj"

                        Dim prop_scale_colour_wsj = New prop_scale_colour_wsj

                        prop_scale_colour_wsj.CurrentObject = lst_PlotObjects.SelectedItem

                        cProperties.Child = prop_scale_colour_wsj


                    ' geom_rangeframe gets a dedicated editor with a typed cast.
                    Case Is = "norvetix.dataclass+geom_rangeframe"

                        Dim prop_geom_rangeframe = New prop_geom_rangeframe()

                        prop_geom_rangeframe.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_rangeframe)

                        cProperties.Child = prop_geom_rangeframe


                    ' geom_tufteboxplot is the final key. An item whose text matches none of the
                    ' keys above falls out of the Select with the panel still empty.
                    Case Is = "norvetix.dataclass+geom_tufteboxplot"

                        Dim prop_geom_tufteboxplot = New prop_geom_tufteboxplot()

                        prop_geom_tufteboxplot.CurrentObject = CType(lst_PlotObjects.SelectedItem, DataClass.geom_tufteboxplot)

                        cProperties.Child = prop_geom_tufteboxplot

                End Select


            End If


        Catch ex As Exception
            ' MessageBox.Show is modal, so the handler waits here until the user dismisses the box
            ' and then ends. Only the exception's Message is shown. The panel keeps whatever state
            ' it had when the exception was thrown, which is empty for any exception after the
            ' clear.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try


    End Sub

End Class
