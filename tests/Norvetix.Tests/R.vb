' Runs the R code that the program writes in a real R (Rscript from Debian's packages).
Imports System.IO

' One test at a time: Debian's mono (6.8) can crash when several test threads compile tests that
' load the program's types at the same moment.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Class RResult
    Public ExitCode As Integer
    Public Output As String
    Public Errors As String
End Class

Public Module R

    ''' <summary>A new empty folder for one test's files.</summary>
    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "NorvetixTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>What Functions.R_Process_Restart sends when it starts the program's R session.</summary>
    Public Const SessionStart As String = "suppressMessages(require(tidyverse))" & vbCrLf & "suppressMessages(require(gridExtra))" & vbCrLf

    ''' <summary>
    ''' Runs the script with Rscript in the given folder, in a session started as the program starts
    ''' its own, and gives back what R printed.
    ''' </summary>
    Public Function Run(code As String, Optional folder As String = Nothing) As RResult
        If folder Is Nothing Then folder = NewFolder()
        Dim script As String = Path.Combine(folder, "script.R")
        File.WriteAllText(script, SessionStart & code)
        Dim psi As New ProcessStartInfo("Rscript", "--vanilla """ & script & """") With {
            .WorkingDirectory = folder, .UseShellExecute = False,
            .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return New RResult With {.ExitCode = p.ExitCode, .Output = out, .Errors = err.Result}
        End Using
    End Function

    ''' <summary>Runs the script and fails the test with R's messages when R stops with an error.</summary>
    Public Function RunOk(code As String, Optional folder As String = Nothing) As RResult
        Dim res As RResult = Run(code, folder)
        Xunit.Assert.True(res.ExitCode = 0, "R failed:" & vbLf & res.Errors & vbLf & "--- script ---" & vbLf & code)
        Return res
    End Function
    ''' <summary>The src folder of this checkout, found from this file's own path.</summary>
    Public Function SrcDir(<Runtime.CompilerServices.CallerFilePath> Optional here As String = "") As String
        Return Path.Combine(Path.GetDirectoryName(here), "..", "..", "src")
    End Function

    ''' <summary>
    ''' The report lines the dataset wrapper wrote on its last run, one per step that succeeded,
    ''' each split into its fields: 3 name, 4 size, 5 columns, 6 rows, 7 names joined by "|",
    ''' 8 classes joined by ", ". (DataSet2.LoadProperties reads the same file, but it also
    ''' refreshes WPF panels, which mono can't load.)
    ''' </summary>
    Public Function ReportLines(ds As DataProcClass.DataSet2) As String()()
        Dim f As String = Path.Combine(Path.GetTempPath(), "Norvetix", ds.Name & ds.RunID & ".txt")
        Return File.ReadAllLines(f).Where(Function(l) l.StartsWith("Norvetix:DT:OK:")).Select(Function(l) l.Split(":"c)).ToArray()
    End Function

    ''' <summary>The fields of the last report line (see ReportLines).</summary>
    Public Function Report(ds As DataProcClass.DataSet2) As String()
        Dim lines As String()() = ReportLines(ds)
        Xunit.Assert.NotEmpty(lines)
        Return lines.Last()
    End Function

    ''' <summary>The first 200 rows the wrapper wrote to the .prw preview (tab-separated, header first).</summary>
    Public Function Preview(ds As DataProcClass.DataSet2) As String()
        Return File.ReadAllLines(Path.Combine(Path.GetTempPath(), "Norvetix", ds.Name & ds.RunID & ".prw"))
    End Function
End Module
