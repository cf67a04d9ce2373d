Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Picker that replaces one geom layer with a layer of another geom. The caller sets oldGeom,
''' opens the window with ShowDialog and, when isApplied is True, puts newGeom in oldGeom's place.
''' </summary>
Public Class win_switch_geometry
    Public oldGeom As Object
    Public newGeom As Object
    Public isApplied As Boolean = False

    ''' <summary>
    ''' Class names of the geoms whose constructor takes the plot, as Functions.AddGeomToPlot
    ''' builds them.
    ''' </summary>
    Private ReadOnly GeomNames() As String = { _
        "geom_blank", "geom_point", "geom_line", "geom_bar", "geom_col", "geom_area", "geom_text", _
        "geom_polygon", "geom_abline", "geom_bin2d", "geom_boxplot", "geom_contour", "geom_crossbar", _
        "geom_density", "geom_density_2d", "geom_dotplot", "geom_errorbar", "geom_errorbarh", _
        "geom_freqpoly", "geom_hex", "geom_histogram", "geom_hline", "geom_linerange", "geom_map", _
        "geom_path", "geom_pointrange", "geom_quantile", "geom_raster", "geom_rect", "geom_ribbon", _
        "geom_rug", "geom_segment", "geom_smooth", "geom_step", "geom_tile", "geom_violin", "geom_vline", _
        "geom_count", "geom_curve", "geom_label", "geom_spoke", "geom_text_repel", "geom_label_repel", _
        "geom_density_ridges", "geom_density_ridges2", "geom_density_ridges_gradient", "geom_ridgeline", _
        "geom_vridgeline", "geom_ridgeline_gradient", "geom_treemap", "geom_treemap_subgroup_border", _
        "geom_treemap_subgroup_text", "geom_treemap_text", "geom_fit_text", "geom_mosaic", _
        "geom_encircle", "geom_dumbbell", "geom_lollipop", "geom_xspline", "geom_bkde", "geom_bkde2d", _
        "geom_horizon", "geom_arc", "geom_arc_bar", "geom_bezier", "geom_bspline", "geom_bspline_closed", _
        "geom_link", "geom_link2", "geom_circle", "geom_sina", "geom_voronoi_tile", "geom_delaunay_tile", _
        "geom_mark_circle", "geom_mark_ellipsis", "geom_mark_rect", "geom_mark_hull", "geom_beeswarm", _
        "geom_quasirandom", "geom_rangeframe", "geom_tufteboxplot"}

    Private Sub win_switch_geometry_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            lbl_Old.Text = "Replace " & oldGeom.Text & " with:"
            Dim Items As New List(Of String)
            For Each gName As String In GeomNames
                ' The free edition offers only the geometries that AddGeomToPlot lets it add.
                If run.isRegistered = False AndAlso
                    gName <> "geom_point" And
                    gName <> "geom_bar" And
                    gName <> "geom_col" And
                    gName <> "geom_text" And
                    gName <> "geom_line" And
                    gName <> "geom_path" Then
                    Continue For
                End If
                Items.Add(gName)
            Next
            lst_Geoms.ItemsSource = Items
            If Items.Contains(oldGeom.Text) Then lst_Geoms.SelectedItem = oldGeom.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        isApplied = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the chosen geom for the current plot and carries over the layer's data, filter and
    ''' x, y and group mappings. Other settings start from the new geom's defaults.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            If lst_Geoms.SelectedIndex < 0 Then Exit Sub
            Dim myDef As cPlotDefinition = CType(My.Application.MainWindow, MainWindow).myPlotDefinition
            Dim t As Type = GetType(DataClass).GetNestedType(lst_Geoms.SelectedItem.ToString)
            newGeom = Activator.CreateInstance(t, New Object() {myDef.CurrentPlot})
            Try
                newGeom.aes.Data = oldGeom.aes.Data
                newGeom.aes.DataFilter = oldGeom.aes.DataFilter
                newGeom.aes.x = oldGeom.aes.x
                newGeom.aes.y = oldGeom.aes.y
                newGeom.aes.group = oldGeom.aes.group
            Catch ex As Exception
                ' A layer without these members keeps the new geom's defaults.
            End Try
            isApplied = True
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_Geoms_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Button_Click_1(Nothing, Nothing)
    End Sub
End Class
