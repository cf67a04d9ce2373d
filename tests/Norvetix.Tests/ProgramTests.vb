Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Xunit

''' <summary>The program's own files: projects, settings, the R function list, resources and the licence server.</summary>
Public Class ProgramTests

    ''' <summary>
    ''' Save and Open (MainWindow.rb_Save_Click / Open) write and read an App_Project with
    ''' BinaryFormatter; the reopened dataset and plot write the same R code, which R runs.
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
            datDet = CType(New BinaryFormatter().Deserialize(stream), DataClass.App_Project)
        End Using

        Assert.Equal(plt.RCode, datDet.Plots(0).RCode)
        Dim code As String = datDet.DataSets(0).RCode(False) & vbCrLf & datDet.Plots(0).RCode & vbCrLf & "print(class(pt_plot))"
        Assert.Contains("ggplot", R.RunOk(code).Output)
    End Sub

    ''' <summary>Settings are saved to app.set at exit and read back at start (Application.xaml.vb).</summary>
    <Fact>
    Public Sub SettingsSavedAndRead()
        Dim fn As String = Path.Combine(R.NewFolder(), "app.set")
        Dim settings As New DataClass.App_Settings With {.RConnection = "/usr/bin/R"}
        Using Fs As New FileStream(fn, FileMode.CreateNew)
            Dim bF As New BinaryFormatter
            bF.Serialize(Fs, settings)
        End Using
        Using Fs As New FileStream(fn, FileMode.Open)
            Dim bF As New BinaryFormatter
            Dim read As DataClass.App_Settings = bF.Deserialize(Fs)
            Assert.Equal("/usr/bin/R", read.RConnection)
        End Using
    End Sub

    ''' <summary>
    ''' fun_All.txt, read the way RConsole_Loaded reads it, gives one R_Functions per row, and R knows
    ''' each command in the package the row names.
    ''' </summary>
    <Fact>
    Public Sub FunctionListReadAsTheConsoleReadsIt()
        Dim funcs As New List(Of R_Functions)
        Using R_List As New StreamReader(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fun_All.txt"))
            R_List.ReadLine()
            Do
                Dim Row As String = R_List.ReadLine
                If Row Is Nothing Then Exit Do
                Dim Parts As String() = Row.Split(Chr(9))
                If Parts(2) = "NA" Then Parts(2) = "()"
                If Parts(4) = "NA" Then Parts(4) = ""
                If Parts(3) = "NA" Then Parts(3) = "FALSE"
                funcs.Add(New R_Functions(Parts(1), Parts(0), Parts(2), Parts(4), CBool(Parts(3))))
            Loop
        End Using
        Assert.Contains(funcs, Function(f) f.FunCall = "ggplot2|ggplot")
        Dim code As String = "f <- read.delim('" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fun_All.txt").Replace("\", "/") &
            "', quote='', stringsAsFactors=FALSE, na.strings=character(0))" & vbLf &
            "ok <- mapply(function(p, c) exists(c, envir=asNamespace(p)), f[[2]], f[[1]])" & vbLf &
            "cat(nrow(f), sum(ok))"
        Assert.Equal(funcs.Count & " " & funcs.Count, R.RunOk(code).Output.Trim())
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
        Assert.False(Norvetix.run.isRegistered)
    End Sub
End Class
