' Reads the R process's standard output and standard error line by line, turning marker lines
' printed by R into dataset, preview and plot refreshes and passing other text to the console and
' log. StreamOutput and StreamError each block on one stream of the shared m_Process until that
' stream ends. CheckPackages sends R code through StreamInput that prints a missing-package marker
' only when something is absent. StreamOutput answers that marker with a prompt that can lead to
' InstallRequiredPackages, which either copies an install script to the clipboard or runs it in a
' separate R process.
Imports System.IO
Imports System.Windows

Partial Module Functions

    ''' <summary>
    ''' Reads the R session's output until the stream ends. Lines with a Norvetix marker refresh
    ''' datasets, previews or plots, or prompt for missing packages; every other non-empty line goes
    ''' to the console.
    ''' </summary>
    Public Sub StreamOutput()
        ' This outer Try is what ends the read loop, and the Finally still discards buffered
        ' standard error data whichever way the loop ends.
        Try
            Dim s As String = m_Process.StandardOutput.ReadLine()
            If Not IsNothing(s) Then
                ' The condition holds for any string, so the loop runs until ReadLine returns
                ' Nothing at end of stream. Evaluating s.Length then throws, and the outer Catch
                ' ends the method.
                Do While s.Length >= 0
                    If Not IsNothing(s) Then
                        If s.Length > 0 Then
                            ' The inner Try swallows a failure while handling one line, so reading
                            ' carries on with the next line.
                            Try
                            If s.Contains("Norvetix:DT:OK") Then
                                ' R prints markers as, for example, [1] "Norvetix:DT:OK:sales".
                                ' Stripping spaces, quotes and prompt characters gives
                                ' [1]Norvetix:DT:OK:sales, and splitting on ":" puts the dataset
                                ' name at index 3.
                                s = s.ToString.Replace(" ", "").Replace("+", "").Replace(">", "").Replace("""", "").Replace(vbCrLf, "")
                                Dim split_s() As String = s.Split(":")
                                ' Lines that have no dataset name after the marker give three or
                                ' fewer parts and are ignored.
                                If split_s.Length > 3 Then
                                    For i = 0 To My.Application.lst_DataSets.Count - 1
                                        ' The names are compared exactly, and Exit For means only
                                        ' the first dataset with a matching name is reloaded.
                                        If My.Application.lst_DataSets(i).Name = split_s(3) Then
                                            My.Application.lst_DataSets(i).LoadProperties()
                                            ' The dataset is marked as not Updated right after its
                                            ' properties are reloaded from R, and then the panel
                                            ' is refreshed.
                                            My.Application.lst_DataSets(i).Updated = False
                                            ActiveProject.LoadDataSetsToPanelOnBackground()
                                            Exit For
                                        End If
                                    Next
                                End If
                            ElseIf s.Contains("Norvetix:DTview:OK") Then
                                ' A preview marker is acted on only while a data table view is
                                ' open; otherwise the line is dropped without reaching the
                                ' console.
                                If Not IsNothing(ActiveDataTable) Then
                                    s = s.ToString.Replace(" ", "").Replace("+", "").Replace(">", "").Replace("""", "").Replace(vbCrLf, "")
                                    Dim split_s() As String = s.Split(":")
                                    If split_s.Length > 3 Then
                                        For i = 0 To My.Application.lst_DataSets.Count - 1
                                            If My.Application.lst_DataSets(i).Name = split_s(3) Then
                                                ' The dataset name and its RunID are joined with no
                                                ' separator, so a dataset "sales" with RunID 7 gives
                                                ' "sales7".
                                                LastCreatedDataset = split_s(3) & My.Application.lst_DataSets(i).RunID
                                                ActiveDataTable.LoadDatasetSample()
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            ElseIf s.Contains("Norvetix:DTview:Error") Then
                                If Not IsNothing(ActiveDataTable) Then
                                    ' An error from the preview request empties the open view's
                                    ' sample instead of leaving stale rows.
                                    ActiveDataTable.ClearDatasetSample()
                                End If
                            ElseIf s.Contains("Norvetix:PLT:OK") Then
                                s = s.ToString.Replace(" ", "").Replace("+", "").Replace(">", "").Replace("""", "").Replace(vbCrLf, "")
                                Dim split_s() As String = s.Split(":")
                                If split_s.Length > 3 Then
                                    ' For [1] "…:PLT:OK:p1", stripping and splitting leaves p1 at
                                    ' index 3, and it is stored before ActivePlot.LoadPlot runs.
                                    LastCreatedPlot = split_s(3)
                                    ActivePlot.LoadPlot()
                                End If
                            ElseIf s.Contains("Norvetix:missing_pkg") Then
                                ' A line like [1] "Norvetix:missing_pkg:ggsn,ggmosaic" splits into
                                ' three parts. Index 2 holds the comma-separated package list, and
                                ' commas get a space only for the message text.
                                s = s.ToString.Replace(" ", "").Replace("+", "").Replace(">", "").Replace("""", "").Replace(vbCrLf, "")
                                Dim split_s() As String = s.Split(":")
                                If split_s.Length > 2 Then
                                    Dim pkg_s As String = split_s(2)
                                    Dim ans As MessageBoxResult = MessageBox.Show("In used R Runtime are following packages missing:" & vbNewLine & vbNewLine & split_s(2).ToString.Replace(",", ", ") & vbNewLine & vbNewLine & "Can you install missing packages now? (This process can be time-consuming).", "Warning", MessageBoxButton.YesNo, MessageBoxImage.Exclamation)
                                    ' Answering No leaves the missing packages as they are, and
                                    ' the prompt appears again whenever the marker is printed.
                                    If ans = MessageBoxResult.Yes Then
                                        ' Its clipboard branch needs the STA UI thread.
                                        Application.Current.Dispatcher.Invoke(Sub() InstallRequiredPackages())
                                    End If
                                End If
                            Else

                                ' Any unmarked line goes here, but it is dropped when no console
                                ' is open.
                                If Not IsNothing(ActiveConsole) Then
                                    ' Only leading spaces and prompt characters are trimmed, so ">
                                    ' + x <- 1" becomes "x <- 1". Quotes and an "[1]" prefix stay
                                    ' in the text.
                                    s = s.TrimStart(" "c, ">"c, "+"c)
                                    ActiveConsole.AddText_(s)
                                End If

                            End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    ' The next read blocks until R writes another line or the stream closes.
                    s = m_Process.StandardOutput.ReadLine()
                Loop
            End If
        Catch ex As Exception
        Finally
            Try
                m_Process.StandardError.DiscardBufferedData()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Sub StreamError()
        Try
            ' StreamError has the same loop shape as StreamOutput: a Nothing from ReadLine makes
            ' s.Length throw, and the outer Catch ends it.
            Dim s As String = m_Process.StandardError.ReadLine()
            If Not IsNothing(s) Then
                Do While s.Length >= 0
                    If Not IsNothing(s) Then
                        If s.Length > 0 Then
                            Try
                                ' Error lines that start with either of these two prefixes are
                                ' dropped from both the log and the console; all other error lines
                                ' go to both.
                                If Not s.StartsWith("Error in make.names(names(") And Not s.StartsWith("Error in is.data.frame(") Then
                                    If Not IsNothing(ActiveLog) Then
                                        ' The log entry gets a time prefix, but the console copy
                                        ' does not, and both pass through ConvertFromOem first.
                                        ActiveLog.ReloadLog("(" & DateTime.Now.ToLongTimeString & ") " & ConvertFromOem(s))
                                    End If
                                    If Not IsNothing(ActiveConsole) Then
                                        ActiveConsole.AddText_(ConvertFromOem(s))
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    s = m_Process.StandardError.ReadLine()
                Loop
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub CheckPackages()
        ' The R helper keeps only the names not found in installed.packages() and prints one
        ' marker line joining them with commas. If nothing is missing it prints nothing, so no
        ' prompt appears.
        Dim text As String = "check.packages <- function(pkg){" & vbCrLf &
            "    new.pkg <- pkg[!(pkg %in% installed.packages()[, 'Package'])]" & vbCrLf &
            "    if (length(new.pkg)) " & vbCrLf &
            "    print(paste('Norvetix:missing_pkg:', paste(new.pkg,collapse=','),sep='') )  " & vbCrLf &
            "}" & vbCrLf &
            "check.packages(c('tidyverse', 'GGally','gridExtra'," & vbCrLf &
            "        'ggalt', 'ggbeeswarm', 'ggfittext'," & vbCrLf &
            "        'ggridges', 'ggmap'," & vbCrLf &
            "        'ggpubr', 'ggrepel', 'ggsci'," & vbCrLf &
            "        'ggsn', 'ggthemes', 'treemapify'," & vbCrLf &
            "        'ggmosaic', 'viridis', 'emojifont'," & vbCrLf &
            "        'ggpmisc', 'qqplotr', 'devtools'," & vbCrLf &
            "        'geofacet', 'RODBC', 'sqldf'," & vbCrLf &
            "        'DT', 'rpivotTable', 'plotly'," & vbCrLf &
            "        'ggTimeSeries', 'ggalt', 'ggforce'," & vbCrLf &
            "        'ggfittext'))" & vbCrLf &
            "rm(check.packages)"
        ' The script ends with rm(check.packages) so the helper is not left in the R workspace. A
        ' trailing line break makes R run the last line.
        StreamInput(text & vbCrLf)

    End Sub

    Public Sub InstallRequiredPackages()
        Try
            ' The question is asked before the script is built. Yes runs the script in a new R
            ' process, and No only copies it.
            Dim ans As MessageBoxResult = MessageBox.Show("Do you want to install required R packages now? If 'No', installing script will be copied into your clipboard for later use. If 'Yes' wait until the console application ('RTerm') will be closed.", "Info", MessageBoxButton.YesNo, MessageBoxImage.Information)

            ' Most packages come from the CRAN cloud mirror, and the last four lines install from
            ' GitHub through devtools. Those four therefore need devtools, which the script
            ' installs earlier.
            Dim text As String = "install.packages(""tidyverse"",  repos =""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""GGally"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggbeeswarm"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggfittext"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggridges"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggmap"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggpubr"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggrepel"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggsci"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggsn"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggthemes"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""treemapify"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggmosaic"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""viridis"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""emojifont"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""ggpmisc"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""qqplotr"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""devtools"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""geofacet"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""RODBC"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""sqldf"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""DT"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""rpivotTable"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""plotly"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "install.packages(""gridExtra"",  repos=""https://cloud.r-project.org"")" & vbCrLf &
                    "devtools::install_github('Ather-Energy/ggTimeSeries')" & vbCrLf &
                    "devtools::install_github('hrbrmstr/ggalt')" & vbCrLf &
                    "devtools::install_github('thomasp85/ggforce')" & vbCrLf &
                    "devtools::install_github('wilkox/ggfittext')"

            If ans = MessageBoxResult.No Then
                ' Clipboard.SetText needs an STA thread, which is why StreamOutput calls this
                ' method through the dispatcher.
                Clipboard.SetText(text)
            Else
                Dim REngine As New Process()

                Dim R_Connection As String = "blbost.icka"

                ' The fallback path is kept only when the setting is Nothing, and File.Exists then
                ' decides whether R is started at all.
                If Not IsNothing(My.Application.Norvetix_settings.RConnection) Then
                    R_Connection = My.Application.Norvetix_settings.RConnection
                End If
                If File.Exists(R_Connection) Then
                    With REngine.StartInfo
                        .FileName = R_Connection
                        .FileName = R_Connection
                        ' --no-save and --no-restore keep this R session from loading or saving a
                        ' workspace, so it does not touch the user's saved workspace.
                        .Arguments = " --ess --no-save --no-restore"
                        .UseShellExecute = False
                        .Verb = "runas"
                        ' Only standard input is redirected, because the script is sent in and
                        ' nothing is read back from this process.
                        .RedirectStandardInput = True
                    End With
                    REngine.Start()
                    ' Adding q(save="no") after the script makes this R process exit once every
                    ' install has run, and Flush pushes the whole script to R at once.
                    REngine.StandardInput.Write(text & vbCrLf & "q(save=""no"")" & vbCrLf)
                    REngine.StandardInput.Flush()
                Else
                    MessageBox.Show("Can not use predefined R Connection. This property you can setup." & vbCrLf & "(Ribbon Main Menu - Settings - Properties)", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

End Module
