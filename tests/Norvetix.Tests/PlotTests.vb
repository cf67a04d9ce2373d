Imports System.IO
Imports Xunit

''' <summary>
''' Plots and document objects built from the model classes as the program's panels build them;
''' R draws them to PNG files the way cPlotDocument.RenderPlot does (RenderPlot itself is WPF).
''' </summary>
Public Class PlotTests

    ''' <summary>
    ''' The R code of a dataset made from R code (a from_console step), which leaves the data frame
    ''' under its name: x, y numbers, g "a"/"b", col colour names, shp shape numbers.
    ''' </summary>
    Private Shared Function DataScript(name As String) As String
        Dim ds As New DataProcClass.DataSet2(name)
        Dim src As New DataProcClass.from_console(ds)
        ds.Objects.Add(src)
        src.dataset = "data.frame(x=1:8, y=c(2, 4, 3, 5, 7, 6, 8, 9), g=rep(c(""a"", ""b""), 4), " &
            "col=rep(c(""red"", ""blue""), 4), shp=rep(c(1L, 17L), 4), stringsAsFactors=FALSE)"
        Return ds.RCode(False)
    End Function

    ''' <summary>
    ''' The object's code, then what cPlotDocument.RenderPlot appends for its Text: png() at a
    ''' 480 x 360 px pane, the draw command, dev.off().
    ''' </summary>
    Private Shared Function RenderCode(obj As Object, png As String) As String
        Dim s As String = obj.RCode & vbCrLf & vbCrLf
        s &= "png(filename=""" & png.Replace("\", "/") & """, width=480,height=360,units = c(""px""), res=96)" & vbCrLf
        Select Case obj.Text
            Case "Plot", "GridPanel", "TextParagraph" : s &= "print(" & obj.Name & ")" & vbCrLf
            Case "Pairs", "Annotation" : s &= obj.Name & vbCrLf
            Case "Table" : s &= "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(grob =(" & obj.Name & "))" & vbCrLf
            Case "Image", "Text" : s &= "qplot(1: 10, 1:10, geom = ""blank"") + theme_void() + theme(line = element_blank(), text = element_blank()) +annotation_custom(" & obj.Name & ", xmin=0, xmax=10,ymin=0,ymax=10)" & vbCrLf
        End Select
        Return s & "dev.off()" & vbCrLf
    End Function

    ''' <summary>Runs the dataset, then renders each object to its own PNG, then extra; checks every PNG.</summary>
    Private Shared Function RenderAll(data As String, extra As String, objs As IEnumerable(Of Object)) As String
        Dim dir As String = R.NewFolder()
        Dim code As String = DataScript(data)
        Dim pngs As New List(Of String)
        For Each o In objs
            pngs.Add(Path.Combine(dir, o.Name & ".png"))
            code &= RenderCode(o, pngs.Last())
        Next
        R.RunOk(code & extra, dir)
        For Each png In pngs
            Assert.True(File.Exists(png) AndAlso New FileInfo(png).Length > 0, "no PNG or empty: " & png)
        Next
        Return dir
    End Function

    ''' <summary>
    ''' A plot of the dataset (x and y mapped at plot level unless noY) with a point layer, then the
    ''' objects in order, each given the plot as parent as AddGeomToPlot does.
    ''' </summary>
    Private Shared Function NewPlot(name As String, data As String, objs As Object(), Optional noY As Boolean = False) As DataClass.Plot
        Dim p As New DataClass.Plot(name)
        p.Data = data
        p.x = "x"
        If Not noY Then p.y = "y"
        p.Objects.Add(New DataClass.geom_point(p))
        For Each o In objs
            p.Objects.Add(o)
            o.parent = p
        Next
        Return p
    End Function

    ''' <summary>The plot's code with its layers, parsed by R (for packages that are not in Debian).</summary>
    Private Shared Sub ParseOk(code As String)
        Dim dir As String = R.NewFolder()
        File.WriteAllText(Path.Combine(dir, "plot.R"), code)
        R.RunOk("invisible(parse(file=""plot.R""))", dir)
    End Sub

    ' Job: a plot with layers rendered to a PNG. The dataset runs first in the same script; the plot
    ' (point, bar and line layers, a scale, a theme and a facet) is drawn as RenderPlot draws it.
    <Fact>
    Public Sub PlotWithLayersScaleThemeFacetRendersPng()
        ' The bar counts x, so the plot maps x only; the point and line layers map y.
        Dim p = NewPlot("plr_plot", "plr_data", {}, noY:=True)
        p.Objects(0).aes.y = "y"
        Dim ln As New DataClass.geom_line(p)
        ln.aes.y = "y"
        Dim fw As New DataClass.facet_wrap()
        fw.facets = "g"
        For Each o In New Object() {New DataClass.geom_bar(p), ln, New DataClass.scale_x_continuous(), New DataClass.theme_bw(), fw}
            p.Objects.Add(o)
            o.parent = p
        Next
        RenderAll("plr_data", "stopifnot(length(plr_plot$layers) == 3)", {p})
    End Sub

    ' Job: scales. Each scale class in a plot mapping the aesthetic it scales (the manual ones given
    ' the values their panel asks for, the ggthemes ones each palette their panel offers), rendered.
    <Fact>
    Public Sub ScalesRender()
        Dim mapped As New Dictionary(Of Object, String) From {
            {New DataClass.scale_colour_hue(), "Colour=g"}, {New DataClass.scale_fill_hue(), "Fill=g"},
            {New DataClass.scale_colour_identity(), "Colour=col"}, {New DataClass.scale_fill_identity(), "Fill=col"},
            {New DataClass.scale_colour_manual() With {.values = "c(""red"", ""blue"")"}, "Colour=g"},
            {New DataClass.scale_fill_manual() With {.values = "c(""red"", ""blue"")"}, "Fill=g"},
            {New DataClass.scale_fill_grey(), "Fill=g"}, {New DataClass.scale_colour_grey(), "Colour=g"},
            {New DataClass.scale_shape_identity(), "shape=shp"}, {New DataClass.scale_shape_discrete(), "shape=g"},
            {New DataClass.scale_colour_excel(), "Colour=g"}, {New DataClass.scale_fill_excel(), "Fill=g"},
            {New DataClass.scale_colour_excel() With {.palette = """new"""}, "Colour=g"},
            {New DataClass.scale_colour_few(), "Colour=g"}, {New DataClass.scale_fill_few(), "Fill=g"},
            {New DataClass.scale_colour_tableau(), "Colour=g"}, {New DataClass.scale_fill_tableau(), "Fill=g"},
            {New DataClass.scale_colour_canva(), "Colour=g"}, {New DataClass.scale_fill_canva(), "Fill=g"}}
        ' The other palettes the tableau, few and canva panels write (their lists live in WPF code).
        For Each pal In {"Classic 20", "Classic 10 Medium", "Classic 10 Light", "Classic Color Blind", "Classic Traffic Light",
                         "Classic Purple-Gray 12", "Classic Blue-Red 12", "Classic Green-Orange 12", "Classic Cyclic"}
            mapped.Add(New DataClass.scale_colour_tableau() With {.palette = """" & pal & """"}, "Colour=g")
        Next
        mapped.Add(New DataClass.scale_fill_few() With {.palette = """Dark"""}, "Fill=g")
        For Each pal In {"1950s kitchen", "Warm and bold", "Vintage charm 2"}
            mapped.Add(New DataClass.scale_colour_canva() With {.palette = pal}, "Colour=g")
        Next
        Dim plots As New List(Of Object)
        For Each kv In mapped
            Dim p = NewPlot("sc_" & plots.Count, "sc_data", {kv.Key})
            Dim a As String() = kv.Value.Split("="c)
            If a(0) = "Colour" Then p.Colour = a(1)
            If a(0) = "Fill" Then p.Fill = a(1)
            If a(0) = "shape" Then
                ' Shape is a layer aesthetic; the panel's mapping switch sets g_isAES_shape.
                p.Objects(0).aes.shape = a(1)
                p.Objects(0).aes.g_isAES_shape = True
            End If
            plots.Add(p)
        Next
        RenderAll("sc_data", "", plots)
    End Sub

    ' Scale settings: scale_alpha_manual at its defaults gives values= (R needs them), the
    ' viridis direction follows the panel's "reversed" box (default: the lowest y dark purple), and
    ' the discrete x and y scales at their defaults keep R's missing value as na.value.
    <Fact>
    Public Sub ScaleAlphaManualAndViridisDirection()
        Dim am = NewPlot("sm_alpha", "sm_data", {New DataClass.scale_alpha_manual()})
        am.Alpha = "g"
        Dim vd = NewPlot("sm_vir", "sm_data", {New DataClass.scale_colour_viridis()})
        vd.Colour = "y"
        Dim vr = NewPlot("sm_virrev", "sm_data", {New DataClass.scale_colour_viridis() With {.direction = "True"}})
        vr.Colour = "y"
        Dim dc = NewPlot("sm_disc", "sm_data", {New DataClass.scale_x_discrete(), New DataClass.scale_y_discrete()})
        dc.x = "g" : dc.y = "g"
        ' Row 1 has the lowest y.
        RenderAll("sm_data", "stopifnot(identical(sort(unique(ggplot_build(sm_alpha)$data[[1]]$alpha)), c(0.1, 1)))" & vbCrLf &
                  "stopifnot(substr(ggplot_build(sm_vir)$data[[1]]$colour[1], 1, 7) == ""#440154"")" & vbCrLf &
                  "stopifnot(substr(ggplot_build(sm_virrev)$data[[1]]$colour[1], 1, 7) == ""#FDE725"")" & vbCrLf &
                  "stopifnot(is.na(sm_disc$scales$get_scales(""x"")$na.value), is.na(sm_disc$scales$get_scales(""y"")$na.value))" & vbCrLf, {am, vd, vr, dc})
    End Sub

    ' Job: coords and facets. Each coord_* and facet_* of the ribbon at its defaults (an empty facet
    ' writes no formula) in a rendered plot; facet_zoom is given the zoom ggforce
    ' requires. coord_proj (ggalt) and facet_geo (geofacet) are not in Debian: R parses those.
    <Fact>
    Public Sub CoordsAndFacetsRender()
        Dim fz As New DataClass.facet_zoom()
        fz.x = "x < 4"
        Dim objs As Object() = {New DataClass.coord_cartesian(), New DataClass.coord_fixed(), New DataClass.coord_flip(),
            New DataClass.coord_trans(), New DataClass.coord_polar(), New DataClass.coord_quickmap(), New DataClass.coord_map(),
            New DataClass.facet_grid(), New DataClass.facet_wrap(), New DataClass.facet_grid_paginate(),
            New DataClass.facet_wrap_paginate(), fz}
        RenderAll("cf_data", "", objs.Select(Function(o) CObj(NewPlot("cf_" & o.Text, "cf_data", {o}))))
        ParseOk(NewPlot("cf_proj", "cf_data", {New DataClass.coord_proj(), New DataClass.facet_geo()}).RCode)
    End Sub

    ' Job: themes and the custom theme. Every theme of the ribbon at its defaults, rendered; then a
    ' custom theme with its title, strip and legend fields (legend.margin, panel.ontop) and
    ' theme_pander's nomargin, which R carries into the plot.
    <Fact>
    Public Sub ThemesAndCustomTheme()
        Dim themes As Object() = {New DataClass.theme_grey(), New DataClass.theme_bw(), New DataClass.theme_linedraw(),
            New DataClass.theme_light(), New DataClass.theme_minimal(), New DataClass.theme_classic(), New DataClass.theme_dark(),
            New DataClass.theme_void(), New DataClass.theme_base(), New DataClass.theme_calc(), New DataClass.theme_economist(),
            New DataClass.theme_economist_white(), New DataClass.theme_excel(), New DataClass.theme_few(),
            New DataClass.theme_fivethirtyeight(), New DataClass.theme_foundation(), New DataClass.theme_gdocs(),
            New DataClass.theme_hc(), New DataClass.theme_igray(), New DataClass.theme_map(), New DataClass.theme_pander(),
            New DataClass.theme_par(), New DataClass.theme_solarized(), New DataClass.theme_solarized_2(),
            New DataClass.theme_solid(), New DataClass.theme_stata(), New DataClass.theme_tufte(), New DataClass.theme_wsj()}
        Dim plots As List(Of Object) = themes.Select(Function(t) CObj(NewPlot("th_" & t.Text, "th_data", {t}))).ToList()

        Dim ct As New DataClass.CustomTheme()
        ct.plot_title.colour = """red"""
        ct.plot_subtitle.size = "9"
        ct.plot_caption.face = """italic"""
        ct.plot_margin = "margin(5, 5, 5, 5)"
        ct.strip_background.fill = """grey90"""
        ct.strip_placement = "outside"
        ct.strip_text.size = "8"
        ct.strip_text_x.angle = "0"
        ct.strip_text_y.angle = "90"
        ct.strip_switch_pad_grid = "unit(2, ""pt"")"
        ct.strip_switch_pad_wrap = "unit(3, ""pt"")"
        ct.legend_margin = "margin(1, 2, 3, 4)"
        ct.panel_ontop = "TRUE"
        Dim fw As New DataClass.facet_wrap() With {.facets = "g"}
        Dim pc = NewPlot("th_custom", "th_data", {ct, fw})
        pc.Colour = "g"
        Dim pd = NewPlot("th_pander", "th_data", {New DataClass.theme_pander() With {.nomargin = False}})
        plots.Add(pc)
        plots.Add(pd)
        RenderAll("th_data", "t <- th_custom$theme" & vbCrLf &
                  "stopifnot(t$plot.title$colour == ""red"", t$strip.background$fill == ""grey90"", t$strip.placement == ""outside"")" & vbCrLf &
                  "stopifnot(isTRUE(t$panel.ontop), as.numeric(t$legend.margin)[4] == 4, as.numeric(t$strip.switch.pad.wrap) == 3)" & vbCrLf &
                  "stopifnot(is.null(th_pander$theme$plot.margin))" & vbCrLf, plots)
    End Sub

    ' Job: guides, labels and legend settings. A guides object left at its defaults (no aesthetic,
    ' a closed guides() call), a colour bar and a legend whose justifications R gets as numbers and
    ' whose default unit it gets as default.unit, labels, and the legend placed by the custom
    ' theme; R checks what it received.
    <Fact>
    Public Sub GuidesLabelsAndLegend()
        ' As prop_guides does: the mode picks a new guide object, whose panel fills its fields.
        Dim gEmpty As New DataClass.guides()
        Dim gBar As New DataClass.guides() With {.AES = "colour", .guide_Mode = "colourbar"}
        gBar.guide_obj = New DataClass.guide_colourbar() With {.title = "Height", .title_hjust = "0.5", .default_unit = """cm"""}
        Dim gLeg As New DataClass.guides() With {.AES = "shape", .guide_Mode = "legend"}
        gLeg.guide_obj = New DataClass.guide_legend() With {.title = "Group", .title_hjust = "1", .label_hjust = "0", .nrow = "1"}
        Dim gNone As New DataClass.guides() With {.AES = "size", .guide_Mode = "none", .guide_obj = New DataClass.guide_none()}
        Dim lb As New DataClass.labs() With {.title = "Title", .x = "X axis", .y = "Y axis"}
        Dim ct As New DataClass.CustomTheme() With {.legend_position = """bottom""", .legend_direction = "horizontal"}
        Dim p = NewPlot("gl_plot", "gl_data", {gEmpty, gBar, gLeg, gNone, lb, ct})
        p.Colour = "y"
        p.Size = "x"
        p.Objects(0).aes.shape = "g"
        p.Objects(0).aes.g_isAES_shape = True
        RenderAll("gl_data", "g <- gl_plot$guides" & vbCrLf &
                  "stopifnot(identical(g$colour$title.hjust, 0.5), identical(g$shape$title.hjust, 1), identical(g$shape$label.hjust, 0), g$colour$default.unit == ""cm"")" & vbCrLf &
                  "stopifnot(identical(g$size, ""none""), gl_plot$labels$title == ""Title"", gl_plot$labels$x == ""X axis"")" & vbCrLf &
                  "stopifnot(gl_plot$theme$legend.position == ""bottom"")" & vbCrLf, {p})
    End Sub

    ' Job: annotations. annotate, annotation_custom (with the grob of its panel's menu), a line
    ' layer after it (annotation_custom joins the next layer with " + "), annotation_logticks and
    ' annotation_raster, rendered; annotate_textp comes from ggalt, not in Debian: R parses it.
    <Fact>
    Public Sub AnnotationsRender()
        Dim an As New DataClass.annotate()
        an.m_geom.x = "4" : an.m_geom.y = "8" : an.m_geom.label = """note"""
        Dim ac As New DataClass.annotation_custom() With {.grob = "grid::roundrectGrob()", .xmin = "-Inf", .xmax = "Inf", .ymin = "-Inf", .ymax = "Inf"}
        Dim ar As New DataClass.annotation_raster() With {.raster = "matrix(c(""red"", ""blue""), 1)", .xmin = "1", .xmax = "3", .ymin = "2", .ymax = "4"}
        ' annotation_logticks made under a decimal-comma culture still writes size=0.5.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Dim lt As DataClass.annotation_logticks
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
            lt = New DataClass.annotation_logticks()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Dim p = NewPlot("an_plot", "an_data", {an, ac})
        Dim ln As New DataClass.geom_line(p)
        For Each o In New Object() {ln, lt, ar}
            p.Objects.Add(o)
            o.parent = p
        Next
        RenderAll("an_data", "stopifnot(length(an_plot$layers) == 6, an_plot$layers[[5]]$aes_params$size == 0.5)" & vbCrLf, {p})
        Dim tp As New DataClass.annotate_textp() With {.label = """note""", .x = "0.5", .y = "0.5"}
        ParseOk(NewPlot("an_textp", "an_data", {tp}).RCode)
    End Sub

    ' Job: the document objects. A table of the dataset, a text, a text paragraph and an image (the
    ' table's PNG read back), each drawn as RenderPlot draws its kind. (The grid layout and the
    ' annotated figure read My.Application.lst_Plot, which mono can't load: see the README.)
    <Fact>
    Public Sub DocumentObjectsRender()
        Dim tb As New DataClass.Table("do_table") With {.Data = "do_data"}
        Dim tx As New DataClass._Text("do_text") With {.Label = """Hello"""}
        tx.col = """red"""
        Dim tp As New DataClass._TextParagraph("do_par") With {.Content = """A few words in a paragraph.""", .size = "12"}
        Dim dir As String = RenderAll("do_data", "", {tb, tx, tp})
        Dim img As New DataClass._Image("do_image") With {.FileName = Path.Combine(dir, "do_table.png").Replace("\", "/")}
        Dim png As String = Path.Combine(dir, "do_image2.png")
        R.RunOk(RenderCode(img, png), dir)
        Assert.True(New FileInfo(png).Length > 0)
    End Sub

    ' Job: the pairs plot. ggpairs of two columns coloured by group, with a correlation upper part,
    ' a custom lower panel (a plot with a point layer, as the pairs panel editor builds it) and
    ' densities on the diagonal, rendered as RenderPlot renders "Pairs" (the bare name prints it).
    <Fact>
    Public Sub PairsPlotRenders()
        Dim pp As New DataClass._Pairs("pp_pairs") With {.Data = "pp_data", .columns = "c(1, 2)", .Colour = "g"}
        pp.m_IsUpper_Continuous = True : pp.m_IsUpper_Continuous_Mode = "cor"
        pp.m_IsDiag_Continuous = True : pp.m_IsDiag_Continuous_Mode = "densityDiag"
        pp.m_IsLower_Continuous = True : pp.m_IsLower_Continuous_Mode = "Custom Plot"
        Dim panel As DataClass.Plot = pp.m_IsLower_Continuous_Plot
        Dim pt As New DataClass.geom_point(panel)
        pt.aes.size = "3"
        panel.Objects.Add(pt)
        RenderAll("pp_data", "", {pp})
    End Sub

    ' Job: a plot with its background map set. ggmap is not in Debian, so R parses the code. Only
    ' IsBackgroundMap is set: the location, type and zoom setters send R code through the WPF
    ' Functions module, which mono can't load.
    <Fact>
    Public Sub BackgroundMapPlotParses()
        Dim p = NewPlot("bm_plot", "bm_data", {})
        p.IsBackgroundMap = True
        Assert.Contains("ggmap::", p.RCode)
        ParseOk(p.RCode)
    End Sub
End Class
