Imports System.IO
Imports Xunit

''' <summary>Datasets made as the import windows make them; their R code runs in R.</summary>
Public Class DataImportTests

    <Fact>
    Public Sub CsvDatasetWithFilterStep()
        Dim dir As String = R.NewFolder()
        Dim csvPath As String = Path.Combine(dir, "cars.csv").Replace("\", "/")
        File.WriteAllText(csvPath, "name;speed;dist" & vbLf & "a;4;2" & vbLf & "b;7;4" & vbLf & "c;12;24" & vbLf)

        ' As win_DataSetFromCSV builds it: a CSV source step, then a filter step from the ribbon.
        Dim ds As New DataProcClass.DataSet2("cars")
        Dim csvFile As New DataProcClass.CSV(ds)
        ds.Objects.Add(csvFile)
        csvFile.FileName = """" & csvPath & """"
        csvFile.ColumnsSeparator = """;"""
        Dim flt As New DataProcClass.data_filter(ds)
        ds.Objects.Add(flt)
        flt.conds = "speed > 5"

        Dim res As RResult = R.RunOk(ds.RCode(True))
        Assert.Contains("Norvetix:DT:OK: cars", res.Output)
        Dim rep As String() = R.Report(ds)
        Assert.Equal("3", rep(5))
        Assert.Equal("2", rep(6))
        Assert.Equal("name|speed|dist", rep(7))
    End Sub

    ''' <summary>
    ''' Runs the script as the program's R console does. The program feeds it to an interactive R
    ''' (Rterm --ess, Functions.R_Process_Restart), where an error ends only the top-level expression
    ''' it is raised in; Rscript would stop the whole script, so each expression runs in try().
    ''' </summary>
    Private Shared Function RunAsConsole(code As String) As RResult
        Dim dir As String = R.NewFolder()
        File.WriteAllText(Path.Combine(dir, "session.R"), code)
        Return R.RunOk("for (e in parse(""session.R"")) try(eval(e, globalenv()))", dir)
    End Function

    ' Excel import: win_DataSetFromXL.Button_Click_1 with a sheet name and the header box checked.
    <Fact>
    Public Sub ExcelImport()
        Dim dir As String = R.NewFolder()
        Dim xlPath As String = Path.Combine(dir, "shop.xlsx").Replace("\", "/")
        R.RunOk("openxlsx::write.xlsx(data.frame(item=c(""pen"",""ink"",""pad""), price=c(1.5,3,2)), """ & xlPath & """, sheetName=""Sheet1"")", dir)

        Dim ds As New DataProcClass.DataSet2("di_xl")
        Dim exc As New DataProcClass.excel(ds)
        ds.Objects.Add(exc)
        exc.FileName = """" + xlPath + """"
        exc.Sheet = """Sheet1"""
        exc.ColNames = True

        R.RunOk(ds.RCode(True))
        Dim rep As String() = R.Report(ds)
        Assert.Equal("3", rep(6))
        Assert.Equal("item|price", rep(7))
        Assert.Equal("character, numeric", rep(8))
    End Sub

    ' DBF import: win_DataSetFromDBF.Button_Click_1 with "Keep character columns as is" unchecked (its default).
    <Fact>
    Public Sub DbfImport()
        Dim dir As String = R.NewFolder()
        Dim dbfPath As String = Path.Combine(dir, "shop.dbf").Replace("\", "/")
        R.RunOk("foreign::write.dbf(data.frame(item=c(""pen"",""ink"",""pad""), price=c(1.5,3,2)), """ & dbfPath & """)", dir)

        Dim ds As New DataProcClass.DataSet2("di_dbf")
        Dim dbfFile As New DataProcClass.dbf(ds)
        ds.Objects.Add(dbfFile)
        dbfFile.FileName = """" & dbfPath & """"
        dbfFile.as_is = False

        R.RunOk(ds.RCode(True))
        Dim rep As String() = R.Report(ds)
        Assert.Equal("3", rep(6))
        Assert.Equal("item|price", rep(7))
        Assert.Equal("factor, numeric", rep(8))
    End Sub

    ' ODBC import: win_DataSetFromODBC.Button_Click_1, RODBC through PostgreSQL's ODBC driver,
    ' with a query typed on several lines in the editor.
    <Fact>
    Public Sub OdbcImport()
        ' The PostgreSQL server and its ODBC driver that .ci/run starts (README: "ODBC test").
        Dim cs As String = "Driver=PostgreSQL Unicode;Server=localhost;Port=5432;Database=norvetix;Uid=norvetix;Pwd=norvetix"
        R.RunOk("ch <- RODBC::odbcDriverConnect(""" & cs & """)" & vbLf &
                "RODBC::sqlQuery(ch, ""drop table if exists shop"")" & vbLf &
                "RODBC::sqlSave(ch, data.frame(item=c(""pen"",""ink"",""pad""), price=c(1.5,3,2)), tablename=""shop"", rownames=FALSE)" & vbLf &
                "RODBC::odbcClose(ch)")

        Dim ds As New DataProcClass.DataSet2("di_odbc")
        Dim db As New DataProcClass.Database(ds)
        db.connectionString = cs
        db.SQLcommand = "SELECT item, price" & vbCrLf & "   FROM shop" & vbCrLf & "   WHERE price > 1.7"
        ds.Objects.Add(db)

        Dim res As RResult = R.RunOk(ds.RCode(True))
        Assert.False(res.Output.Contains("Norvetix:DTview:Error"), "The import failed:" & vbLf & res.Errors)
        Dim rep As String() = R.Report(ds)
        Assert.Equal("2", rep(6))
        Assert.Equal("item|price", rep(7))
    End Sub

    ' Custom R import: win_DatasetFromRCode.Button_Click_1 puts the whole editor text in a custom step.
    <Fact>
    Public Sub CustomRCodeImport()
        Dim ds As New DataProcClass.DataSet2("di_cu")
        Dim clp As New DataProcClass.custom(ds)
        clp.dataset = "di_cu <- data.frame(x = 1:4, y = letters[1:4])" & vbCrLf & "di_cu <- di_cu[di_cu$x > 1, ]"
        ds.Objects.Add(clp)

        R.RunOk(ds.RCode(True))
        Dim rep As String() = R.Report(ds)
        Assert.Equal("3", rep(6))
        Assert.Equal("x|y", rep(7))
    End Sub

    ' Dataset from the R console: win_FromConsole.Button_Click_1 with an object name typed in.
    <Fact>
    Public Sub FromConsoleImport()
        Dim ds As New DataProcClass.DataSet2("di_con")
        Dim con As New DataProcClass.from_console(ds)
        con.dataset = "mtcars"
        ds.Objects.Add(con)

        R.RunOk(ds.RCode(True))
        Dim rep As String() = R.Report(ds)
        Assert.Equal("11", rep(5))
        Assert.Equal("32", rep(6))
    End Sub

    ' Map and city datasets: win_Map_World.Button_Click_1 (Mode "state", regions picked) and
    ' MainWindow.rb_Map_World_Click for the us/world/canada city tags. map_data is ggplot2's, which the
    ' program's R session attaches at start (R.SessionStart).
    <Fact>
    Public Sub MapAndCityDatasets()
        Dim ms As New DataProcClass.DataSet2("di_map")
        Dim obj As New DataProcClass.maps(ms)
        ms.Objects.Add(obj)
        obj.Map = "state"
        obj.SelectedRegions = "c(""texas"", ""ohio"")"
        Dim res As RResult = R.RunOk(ms.RCode(True) & "cat(sort(unique(di_map$region)), sep="","")" & vbLf)
        Assert.EndsWith("ohio,texas", res.Output.TrimEnd())
        Assert.Equal("long|lat|group|order|region|subregion", R.Report(ms)(7))

        Dim us As New DataProcClass.DataSet2("di_us")
        us.Objects.Add(New DataProcClass.us_cities(us))
        Dim world As New DataProcClass.DataSet2("di_world")
        world.Objects.Add(New DataProcClass.world_cities(world))
        Dim ca As New DataProcClass.DataSet2("di_ca")
        ca.Objects.Add(New DataProcClass.canada_cities(ca))
        R.RunOk(us.RCode(True) & world.RCode(True) & ca.RCode(True))
        For Each cities As DataProcClass.DataSet2 In {us, world, ca}
            Dim rep As String() = R.Report(cities)
            Assert.True(CInt(rep(6)) > 500, cities.Name & " has " & rep(6) & " rows")
            Assert.StartsWith("name|", rep(7))
            Assert.Contains("|lat|long|", rep(7))
        Next
    End Sub

    ' Shapefile and raster imports: win_DataSetFromShapefile and win_DataSetFromRasterFile
    ' Button_Click_1, the shapefile with "Convert coordinate system" unticked (its window ticks it by
    ' default), the raster with it ticked: the projected cells keep the file's values, NA included.
    <Fact>
    Public Sub ShapefileAndRasterImports()
        Dim dir As String = R.NewFolder()
        Dim shpPath As String = Path.Combine(dir, "fields.shp").Replace("\", "/")
        Dim tifPath As String = Path.Combine(dir, "grid.tif").Replace("\", "/")
        ' Two squares (5 vertices each, the ring closed) and a 3 x 4 grid holding 1..12, 6 missing.
        R.RunOk("sq <- function(x) sf::st_polygon(list(rbind(c(x,0), c(x+1,0), c(x+1,1), c(x,1), c(x,0))))" & vbLf &
                "sf::st_write(sf::st_sf(crop=c(""corn"",""rye""), geometry=sf::st_sfc(sq(0), sq(2), crs=4326)), """ & shpPath & """, quiet=TRUE)" & vbLf &
                "raster::writeRaster(raster::raster(nrows=3, ncols=4, xmn=0, xmx=4, ymn=0, ymx=3, vals=c(1:5,NA,7:12)), """ & tifPath & """)", dir)

        Dim shp As New DataProcClass.DataSet2("di_shp")
        Dim shpFile As New DataProcClass.shapefile(shp)
        shp.Objects.Add(shpFile)
        shpFile.FileName = """" & shpPath & """"
        shpFile.ConvertCoord = False
        Dim ras As New DataProcClass.DataSet2("di_ras")
        Dim rasterFile As New DataProcClass.raster_file(ras)
        ras.Objects.Add(rasterFile)
        rasterFile.FileName = """" & tifPath & """"
        rasterFile.ConvertCoord = True

        Dim res As RResult = R.RunOk(shp.RCode(True) & ras.RCode(True) & "cat(tapply(di_shp$crop, di_shp$group, unique), di_ras$layer)" & vbLf)
        Assert.EndsWith("corn rye 1 2 3 4 5 NA 7 8 9 10 11 12", res.Output.TrimEnd())
        Dim rep As String() = R.Report(shp)
        Assert.Equal("10", rep(6))
        Assert.Equal("long|lat|group|order|crop", rep(7))
        rep = R.Report(ras)
        Assert.Equal("12", rep(6))
        Assert.Equal("x|y|layer", rep(7))
    End Sub

    ' The wrapper's failure branch (DataProcClass.2.vb): when a step fails, the dataset an earlier step
    ' made is removed, later steps are skipped and the error marker is printed instead of the OK one.
    <Fact>
    Public Sub FailedStepLeavesNoDataset()
        Dim ds As New DataProcClass.DataSet2("di_fail")
        Dim con As New DataProcClass.from_console(ds)
        con.dataset = "mtcars"
        ds.Objects.Add(con)
        Dim flt As New DataProcClass.data_filter(ds)
        ds.Objects.Add(flt)
        flt.conds = "no_such_column > 1"
        Dim hd As New DataProcClass.data_head(ds)
        ds.Objects.Add(hd)

        Dim res As RResult = RunAsConsole(ds.RCode(True) & "cat(""exists:"", exists(""di_fail""))" & vbLf)
        Assert.Contains("Norvetix:DTview:Error", res.Output)
        Assert.DoesNotContain("Norvetix:DTview:OK", res.Output)
        Assert.Contains("exists: FALSE", res.Output)
        ' Only the first step reported.
        Assert.Equal("32", R.Report(ds)(6))
    End Sub
End Class
