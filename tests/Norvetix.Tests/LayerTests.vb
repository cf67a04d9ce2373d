Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The plot layers (geoms and stats) the ribbon offers, built as Functions.AddGeomToPlot builds
''' them, in plots whose R code R draws.
''' </summary>
Public Class LayerTests

    ' The data every layer plot draws (Plot.Data = "d"), and m, the map geom_map takes.
    Private Const Data As String =
        "set.seed(1)" & vbLf &
        "d <- data.frame(x=1:12, y=c(2,4,3,6,5,8,7,9,12,10,11,13), g=rep(c(""a"",""b"",""c""), 4))" & vbLf &
        "d$lo <- d$y - 1; d$hi <- d$y + 1; d$gx <- rep(1:4, 3); d$gy <- rep(1:3, each=4); d$gz <- d$gx * d$gy" & vbLf &
        "m <- data.frame(long=c(0,1,1,0, 1,2,2,1, 2,3,3,2), lat=rep(c(0,0,1,1), 3), id=rep(c(""a"",""b"",""c""), each=4))" & vbLf

    ' What a user sets on a layer before it can draw: the aesthetics ggplot2 requires that the
    ' defaults leave empty (a member of the layer, else of its aes or m_geom, as R text; a
    ' g_isAES_ flag ticks "mapped"), plot.<member> for the plot-level mapping (x and y are set
    ' for every layer), and needs= an R package the layer calls beyond its own.
    Private Shared ReadOnly Setup As New Dictionary(Of String, String) From {
        {"geom_bar", "plot.y="}, {"geom_histogram", "plot.y="}, {"geom_freqpoly", "plot.y="},
        {"geom_density", "plot.y="}, {"geom_dotplot", "plot.y="},
        {"stat_bin", "plot.y="}, {"stat_count", "plot.y="}, {"stat_density", "plot.y="},
        {"geom_text", "label=""A"""}, {"geom_label", "label=""A"""},
        {"geom_text_repel", "label=""A"""}, {"geom_label_repel", "label=""A"""},
        {"geom_contour", "plot.x=gx; plot.y=gy; z=gz"}, {"stat_contour", "plot.x=gx; plot.y=gy; z=gz"},
        {"stat_summary_hex", "z=y"}, {"stat_summary_2d", "z=y"},
        {"geom_crossbar", "ymin=lo; ymax=hi"}, {"geom_errorbar", "ymin=lo; ymax=hi"},
        {"geom_linerange", "ymin=lo; ymax=hi"}, {"geom_pointrange", "ymin=lo; ymax=hi"},
        {"geom_ribbon", "ymin=lo; ymax=hi"}, {"geom_errorbarh", "xmin=lo; xmax=hi"},
        {"geom_rect", "xmin=lo; xmax=hi; ymin=lo; ymax=hi"},
        {"geom_hline", "yintercept=5"}, {"geom_vline", "xintercept=5"},
        {"geom_map", "map=m; mapId=g"},
        {"geom_segment", "xend=hi; yend=hi"}, {"geom_curve", "xend=hi; yend=hi"}, {"geom_link", "xend=hi; yend=hi"},
        {"geom_spoke", "angle=1; radius=0.5"},
        {"stat_function", "fun=dnorm"},
        {"stat_qq", "plot.x=; plot.y=; sample=y"},
        {"geom_density_ridges", "plot.y=g"}, {"geom_density_ridges2", "plot.y=g"},
        {"geom_density_ridges_gradient", "plot.y=g"}, {"stat_density_ridges", "plot.y=g"}, {"stat_binline", "plot.y=g"},
        {"geom_ridgeline", "height=y; g_isAES_height=True"}, {"geom_ridgeline_gradient", "height=y; g_isAES_height=True"},
        {"geom_vridgeline", "width=x; g_isAES_width=True"}, {"stat_compare_means", "plot.x=g"},
        {"geom_bezier", "plot.Group=gy"}, {"stat_bezier", "plot.Group=gy"},
        {"geom_arc", "x0=x; y0=y; r=hi; start=lo; _end=hi"},
        {"geom_arc_bar", "x0=x; y0=y; r0=lo; r=hi; start=lo; _end=hi"},
        {"geom_circle", "x0=x; y0=y; r=lo"}, {"stat_circle", "x0=x; y0=y; r=lo"},
        {"geom_sina", "plot.x=g"}, {"stat_sina", "plot.x=g"},
        {"geom_voronoi_tile", "needs=deldir"}, {"geom_delaunay_tile", "needs=deldir"},
        {"stat_delvor_summary", "needs=deldir"}, {"geom_mark_hull", "needs=concaveman"}}

    ' The R packages the layers call that Debian does not carry (README); a layer that needs one
    ' of them is parsed only. Any other missing package fails the layer.
    Private Shared ReadOnly NotInDebian As String() = {"ggalt", "ggfittext", "treemapify", "ggmosaic", "ggpmisc",
        "qqplotr", "ggTimeSeries", "emojifont", "ggsn", "geofacet", "ggmap", "concaveman"}

    ''' <summary>Sets a member of the layer, else of its aes (geoms) or m_geom (stats), to the value.</summary>
    Private Shared Sub SetMember(layer As Object, name As String, value As String)
        Dim aesObj As Object = Nothing
        If layer.GetType().GetProperty("aes") IsNot Nothing Then aesObj = layer.aes
        If layer.GetType().GetField("m_geom") IsNot Nothing Then aesObj = layer.m_geom
        For Each target As Object In {layer, aesObj}
            If target Is Nothing Then Continue For
            Dim p = target.GetType().GetProperty(name)
            If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(target, Convert.ChangeType(value, p.PropertyType)) : Return
            Dim f = target.GetType().GetField(name)
            If f IsNot Nothing Then f.SetValue(target, Convert.ChangeType(value, f.FieldType)) : Return
        Next
        Throw New MissingMemberException(layer.GetType().Name, name)
    End Sub

    ' Job: every geom and stat the ribbon offers, at its defaults on a small dataset, in a plot R
    ' accepts. AddGeomToPlot (WPF) is done here as it does it: the geom_/stat_ Tags of
    ' MainWindow.xaml, each created as its Case in Functions.3.vb creates it (with the plot when
    ' the Case passes it), parent set, added to the plot. Each plot's code is wrapped as
    ' cPlotDocument.RenderPlot wraps it (png, print, dev.off). Layers of packages not in Debian
    ' (NotInDebian) are parsed by R only.
    <Fact>
    Public Sub EveryRibbonLayerDrawsAtItsDefaults()
        Dim src As String = R.SrcDir()
        Dim keys As New HashSet(Of String)(Regex.Matches(File.ReadAllText(Path.Combine(src, "MainWindow.xaml")),
            "Tag=""((?:geom|stat)_\w+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Dim cases = Regex.Matches(File.ReadAllText(Path.Combine(src, "Functions.3.vb")),
            "Case ""(\w+)"" : myDef\.CurrentPlot\.Objects\.Add\(New (\w+)(\(myDef\.CurrentPlot\))?").Cast(Of Match).
            Where(Function(m) keys.Contains(m.Groups(1).Value)).ToList()
        Dim failures As New List(Of String)
        For Each k In keys.Where(Function(key) Not cases.Any(Function(m) m.Groups(1).Value = key))
            failures.Add(k & ": no Case in AddGeomToPlot")
        Next

        Dim dir As String = R.NewFolder()
        Directory.CreateDirectory(Path.Combine(dir, "layers"))
        Dim needs As String = ""
        For Each m As Match In cases
            Dim key As String = m.Groups(1).Value
            Dim plot As New DataClass.Plot("lt_" & key)
            plot.Data = "d" : plot.x = "x" : plot.y = "y"
            Try
                Dim t As Type = GetType(DataClass).Assembly.GetType("Norvetix.DataClass+" & m.Groups(2).Value, True)
                Dim layer As Object = If(m.Groups(3).Success, Activator.CreateInstance(t, plot), Activator.CreateInstance(t))
                plot.Objects.Add(layer)
                layer.parent = plot
                ' MainWindow's free-edition strip drops layers by Text, so it begins as the key does.
                If Not CStr(layer.Text).StartsWith(key.Substring(0, 5)) Then failures.Add(key & ": Text " & layer.Text)
                If Setup.ContainsKey(key) Then
                    For Each s As String In Setup(key).Split(";"c)
                        Dim name As String = s.Split("="c)(0).Trim(), value As String = s.Substring(s.IndexOf("="c) + 1).Trim()
                        If name.StartsWith("plot.") Then
                            GetType(DataClass.Plot).GetProperty(name.Substring(5)).SetValue(plot, value)
                        ElseIf name = "needs" Then
                            needs &= key & "=""" & value & """, "
                        Else
                            SetMember(layer, name, value)
                        End If
                    Next
                End If
                Dim png As String = Path.Combine(dir, key & ".png").Replace("\", "/")
                File.WriteAllText(Path.Combine(dir, "layers", key & ".R"), plot.RCode & vbLf &
                    "png(filename=""" & png & """, width=300, height=200)" & vbLf & "print(" & plot.Name & ")" & vbLf & "dev.off()" & vbLf)
            Catch ex As Exception
                failures.Add(key & ": " & ex.GetType().Name & " " & ex.Message)
            End Try
        Next

        ' One R run for all layers: each file is parsed; when its packages (pkg:: and needs) are
        ' installed it runs, and it is only parsed when the missing ones are all NotInDebian. A
        ' stat that fails or an argument ggplot2 ignores (it only warns) fails.
        Dim res As RResult = R.Run(
            Data &
            "needs <- list(" & needs.TrimEnd(","c, " "c) & ")" & vbLf &
            "absent <- c(" & String.Join(", ", NotInDebian.Select(Function(pkg) """" & pkg & """")) & ")" & vbLf &
            "for (f in list.files(""layers"", full.names=TRUE)) {" & vbLf &
            "  key <- sub(""\\.R$"", """", basename(f))" & vbLf &
            "  msg <- tryCatch({" & vbLf &
            "    ex <- parse(file=f)" & vbLf &
            "    pk <- c(unique(regmatches(readLines(f), regexpr(""[A-Za-z0-9.]+(?=::)"", readLines(f), perl=TRUE))), needs[[key]])" & vbLf &
            "    miss <- pk[!sapply(pk, requireNamespace, quietly=TRUE)]" & vbLf &
            "    if (!all(miss %in% absent)) stop(""package missing: "", paste(setdiff(miss, absent), collapse="", ""))" & vbLf &
            "    if (length(miss)) ""parsed"" else withCallingHandlers({" & vbLf &
            "      for (e in ex) eval(e, globalenv()); ""drawn""" & vbLf &
            "    }, warning=function(w) if (grepl(""Computation failed|Ignoring unknown"", conditionMessage(w))) stop(conditionMessage(w)))" & vbLf &
            "  }, error=function(e) { while (dev.cur() > 1) dev.off(); paste(""ERROR"", gsub(""\\s+"", "" "", conditionMessage(e))) })" & vbLf &
            "  cat(""LT:"", key, "":"", msg, ""\n"", sep="""")" & vbLf &
            "}" & vbLf, dir)

        Dim drawn As Integer = 0
        For Each m As Match In cases
            Dim key As String = m.Groups(1).Value
            Dim line As String = res.Output.Split({vbLf}, StringSplitOptions.None).FirstOrDefault(Function(l) l.StartsWith("LT:" & key & ":"))
            If line Is Nothing Then
                If Not failures.Any(Function(f) f.StartsWith(key & ":")) Then failures.Add(key & ": not run by R")
            ElseIf line.Contains(":ERROR") Then
                failures.Add(key & ": " & line.Substring(line.IndexOf(":ERROR") + 7) & vbLf & "    " &
                    File.ReadAllText(Path.Combine(dir, "layers", key & ".R")).Split({vbLf}, StringSplitOptions.None)(1))
            ElseIf line.EndsWith(":drawn") Then
                Dim png As New FileInfo(Path.Combine(dir, key & ".png"))
                If png.Exists AndAlso png.Length > 0 Then drawn += 1 Else failures.Add(key & ": no PNG")
            End If
        Next
        Assert.True(failures.Count = 0, failures.Count & " of " & keys.Count & " layers fail (" & drawn & " drawn):" & vbLf &
            String.Join(vbLf, failures) & If(res.ExitCode <> 0, vbLf & res.Errors, ""))
        Assert.True(keys.Count > 100 AndAlso drawn > 60, keys.Count & " keys, " & drawn & " drawn")
    End Sub

    ' Layer settings the defaults above never write: a stat's weight and height, stat_smooth's
    ' na.rm, and a geom's frame/text/ids, which geom_aes.SetAESVisibility writes only on an
    ' interactive plot, where plotly reads them. R reads back what each setting did.
    <Fact>
    Public Sub LayerSettingsReachR()
        Dim plot As New DataClass.Plot("lt_set")
        plot.Data = "d" : plot.x = "x"
        ' stat_count: weight mapped (the panel's "mapped" box); the counts become sums of y.
        Dim cnt As New DataClass.stat_count()
        plot.Objects.Add(cnt) : cnt.parent = plot
        cnt.m_geom.weigth = "y" : cnt.m_geom.g_isAES_weigth = True
        ' stat_identity drawn as tiles of a fixed height.
        Dim ident As New DataClass.stat_identity()
        plot.Objects.Add(ident) : ident.parent = plot
        ident.y = "y" : ident.m_geom.Name = "tile" : ident.m_geom.heigth = "0.5"
        ' stat_smooth with na.rm set: the NA row is dropped without a warning.
        Dim smooth As New DataClass.stat_smooth()
        plot.Objects.Add(smooth) : smooth.parent = plot
        smooth.y = "y" : smooth.na_rm = True
        ' geom_point with a tooltip text mapped: written only once the plot is interactive.
        Dim point As New DataClass.geom_point(plot)
        plot.Objects.Add(point) : point.parent = plot
        point.aes.y = "y" : point.aes.itext = "g" : point.aes.g_isAES_text = True
        ' stat_smooth with method rlm, which lives in MASS, a package the session doesn't attach.
        Dim robust As New DataClass.stat_smooth()
        plot.Objects.Add(robust) : robust.parent = plot
        robust.y = "y" : robust.method = "rlm" : robust.na_rm = True
        ' geom_label with a position and no nudges: the position is written. geom_text with both
        ' nudges: the nudges alone (R rejects a position beside them).
        Dim lbl As New DataClass.geom_label(plot)
        plot.Objects.Add(lbl) : lbl.parent = plot
        lbl.aes.y = "y" : lbl.aes.label = """L""" : lbl.position.position = "nudge" : lbl.position.Pos_Nudge_x = "0.5"
        Dim txt As New DataClass.geom_text(plot)
        plot.Objects.Add(txt) : txt.parent = plot
        txt.aes.y = "y" : txt.aes.label = """T""" : txt.nudge_x = "2" : txt.nudge_y = "1"
        ' A stat drawn with the mosaic geometry offers ggmosaic's aesthetics (not in Debian: code only).
        Dim mosaic As New DataClass.stat_identity()
        mosaic.m_geom.Name = "mosaic" : mosaic.m_geom.fill = "g" : mosaic.m_geom.g_isAES_fill = True
        Assert.Contains("aes(fill=g)", mosaic.RCode)
        Dim before As String = plot.RCode
        plot.IsInteractive = True
        Dim code As String = plot.RCode

        Assert.DoesNotContain("text=g", before)
        Assert.Contains("aes(weight=y)", code)
        Assert.Contains("height=0.5", code)
        Assert.Contains("na.rm=TRUE", code)
        Dim res As RResult = R.RunOk(Data &
            "d <- rbind(d, data.frame(x=13, y=NA, g=""a"", lo=NA, hi=NA, gx=NA, gy=NA, gz=NA))" & vbLf & code & vbLf &
            "ld <- suppressWarnings(lapply(1:2, function(i) layer_data(lt_set, i)))" & vbLf &
            "cat(""counts:"", sum(ld[[1]]$count), ""\n"")" & vbLf &
            "cat(""heights:"", unique(na.omit(round(ld[[2]]$ymax - ld[[2]]$ymin, 3))), ""\n"")" & vbLf &
            "invisible(layer_data(lt_set, 3))" & vbLf &
            "tips <- unlist(lapply(plotly::plotly_build(plotly::ggplotly(lt_set, tooltip=""text""))$x$data, function(t) t$text))" & vbLf &
            "cat(""tooltips:"", intersect(tips, d$g), ""\n"")" & vbLf &
            "cat(""rlm rows:"", nrow(suppressWarnings(layer_data(lt_set, 5))) > 0, ""\n"")" & vbLf &
            "cat(""label/text x from:"", min(layer_data(lt_set, 6)$x), min(layer_data(lt_set, 7)$x), ""\n"")" & vbLf)
        Assert.Contains("counts: 90", res.Output)
        Assert.Contains("heights: 0.5 " & vbLf, res.Output)
        Assert.DoesNotContain("stat_smooth", res.Errors)
        Assert.Contains("tooltips: a b c", res.Output)
        Assert.Contains("rlm rows: TRUE", res.Output)
        Assert.Contains("label/text x from: 1.5 3 " & vbLf, res.Output)
    End Sub

End Class
