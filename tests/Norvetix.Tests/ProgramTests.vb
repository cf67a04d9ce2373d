Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Xunit

''' <summary>The program's own files: projects, settings, the R function list, resources and the licence server.</summary>
Public Class ProgramTests

    ''' <summary>
    ''' Save and Open (MainWindow.rb_Save_Click / Open) write and read an App_Project with
    ''' BinaryFormatter, Open through SavedFileBinder; the reopened dataset and plot write the same
    ''' R code, which R runs.
    ''' </summary>
    <Fact>
    Public Sub ProjectSavedAndReopened()
        Dim ds As New DataProcClass.DataSet2("pt_cars")
        Dim src As New DataProcClass.from_console(ds)
        ds.Objects.Add(src)
        src.dataset = "mtcars"
        Dim plt As New DataClass.Plot("pt_plot")
        plt.Data = "pt_cars" : plt.x = "wt" : plt.y = "mpg"
        plt.Objects.Add(New DataClass.geom_point(plt))
        plt.Objects.Add(New DataClass.scale_colour_hue() With {.parent = plt})
        plt.Objects.Add(New DataClass.theme_bw() With {.parent = plt})
        Dim curr As New DataClass.App_Project
        curr.DataSets.Add(ds)
        curr.Plots.Add(plt)

        Dim fn As String = Path.Combine(R.NewFolder(), "p.stgr")
        Using stream As New FileStream(fn, FileMode.CreateNew)
            Dim bfFormatter As New BinaryFormatter
            bfFormatter.Serialize(stream, curr)
        End Using
        Dim datDet As DataClass.App_Project
        Using stream As New FileStream(fn, FileMode.Open)
            datDet = CType(New BinaryFormatter() With {.Binder = New SavedFileBinder()}.Deserialize(stream), DataClass.App_Project)
        End Using
        ' A file holding any type that a saved file does not hold is refused.
        Using ms As New MemoryStream()
            Dim bfFormatter As New BinaryFormatter With {.Binder = New SavedFileBinder()}
            bfFormatter.Serialize(ms, New DirectoryInfo(fn))
            ms.Position = 0
            Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() bfFormatter.Deserialize(ms))
        End Using

        Assert.Equal(plt.RCode, datDet.Plots(0).RCode)
        Dim code As String = datDet.DataSets(0).RCode(False) & vbCrLf & datDet.Plots(0).RCode & vbCrLf & "print(class(pt_plot))"
        Assert.Contains("ggplot", R.RunOk(code).Output)
    End Sub

    ''' <summary>Every image and icon path that the XAML and the code name is a resource of Norvetix.exe.</summary>
    <Fact>
    Public Sub NamedResourcesAreInTheBuild()
        Dim asm = GetType(DataClass).Assembly
        Dim names As New HashSet(Of String)
        Using rr As New Resources.ResourceReader(asm.GetManifestResourceStream("Norvetix.g.resources"))
            For Each entry As DictionaryEntry In rr
                names.Add(CStr(entry.Key))
            Next
        End Using
        Dim pattern As New Text.RegularExpressions.Regex("(?:Images|images|Controls/images|Resources)/[\w\-/. ]+?\.(?:png|gif|ico)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim missing As New List(Of String)
        For Each f In Directory.GetFiles(R.SrcDir()).Where(Function(p) p.EndsWith(".xaml") Or p.EndsWith(".vb"))
            For Each m As Text.RegularExpressions.Match In pattern.Matches(File.ReadAllText(f))
                If Not names.Contains(Uri.EscapeUriString(m.Value.ToLowerInvariant())) Then missing.Add(Path.GetFileName(f) & ": " & m.Value)
            Next
        Next
        Assert.Empty(missing.Distinct())
    End Sub

    ''' <summary>
    ''' run.CheckServer asks the licence server (the stand-in that .ci/run starts, with licensing.example
    ''' pointing at this machine) whether it is online. Registering can't be tried here: RegisterLicense
    ''' reads the WPF main window.
    ''' </summary>
    <Fact>
    Public Sub LicenceServerIsAsked()
        Assert.True(Norvetix.run.CheckServer())
    End Sub
End Class
