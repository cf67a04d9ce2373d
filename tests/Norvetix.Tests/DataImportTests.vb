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
End Class
