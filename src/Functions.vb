' Module-wide helpers for two jobs: naming and registering new document objects, and running an
' external R process. Every add* method asks for a name with InputBox, strips unwanted characters,
' rejects names already used by a dataset or an item in My.Application.lst_Plot, then adds the new
' object to lst_Plot and refreshes the main window's panels through DisplayPlots. The R methods
' keep one process in m_Process: R_Process_Restart starts it with all three standard streams
' redirected and starts reader threads, StreamInput writes commands to it, and R_Process_Kill ends
' it. Exceptions in these methods are caught and dropped, so a failure leaves the state as it was
' at that point with no message.
Imports DataProcClass
Imports System.IO
Imports Norvetix.DataClass
Imports System.Windows
Imports System.Threading
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization


Partial Module Functions

#Region " PUBLIC VARIABLES "

    Public PlotDocumentCounter As Integer = 1
    Public LastCreatedPlot As String = ""
    Public LastCreatedDataset As String = ""
    Public FirstConsoleStart As Boolean = True
    ''' <summary>
    ''' Module members are implicitly Shared, so each of these Active* fields holds one value for
    ''' the whole program.
    ''' </summary>
    Public ActiveDataTable As cTable_Grid
    Public ActivePlot As cPlotDocument
    Public ActiveProject As cProject

    Public ActiveLog As cLog
    Public ActiveLogPanel As Xceed.Wpf.AvalonDock.Layout.LayoutAnchorable
    Public ActiveDocumentPane As Xceed.Wpf.AvalonDock.Layout.LayoutDocumentPane
    Public ActiveConsole As RConsole
    Public TextExtender As win_TextExtender
    ''' <summary>
    ''' The one R process used by this module: R_Process_Restart creates and starts it, StreamInput
    ''' writes to its standard input, and R_Process_Kill stops and closes it.
    ''' </summary>
    Public m_Process As System.Diagnostics.Process
    ''' <summary>
    ''' Reader threads started by R_Process_Restart right after the process starts; StreamOutput and
    ''' StreamError run on them.
    ''' </summary>
    Public m_OutputThread As Thread
    Public m_ErrorThread As Thread
    Public m_TextToAdd As String
#End Region


#Region "DATASETS / PLOTS"

    ''' <summary>
    ''' The cast to MainWindow throws if the application's main window is of another type or not yet
    ''' created; the exception is swallowed and the panel is simply not reloaded.
    ''' </summary>
    Public Sub DisplayDataSets()
        Try
            Dim mainwindow = CType(Application.Current.MainWindow, MainWindow)
            mainwindow.myDataSets.LoadDataSetsToPanel()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A name counts as taken if any dataset or any item in lst_Plot (plots, tables, images, text
    ''' objects and the rest) has exactly that Name; e.g. with a dataset "Data1",
    ''' IsNameUnique("Data1") returns False.
    ''' </summary>
    Public Function IsNameUnique(Name As String) As Boolean
        Dim result As Boolean = True
        ' DataSets
        For Each ds As DataSet2 In My.Application.lst_DataSets
            If ds.Name = Name Then
                ' Exit For leaves only this loop; the plot loop below still runs, but it can only
                ' set result to False, so the answer is unchanged.
                result = False : Exit For
            End If
        Next
        ' Plots
        For Each item In My.Application.lst_Plot
            If item.Name = Name Then
                result = False : Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' All add* methods share this flow: suggest a default name, clean the reply, check it against
    ''' datasets and lst_Plot, add the object, then refresh the panels.
    ''' </summary>
    Public Sub addPlot()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            ' InputBox returns an empty string when the user cancels or clears the box, and the If
            ' below then skips everything.
            Dim nvname As String = InputBox("Set new plot name.", "New Plot", "Plot" & newpos)
            If nvname <> "" Then
                ' Each alternative is a one-character class, so the pattern matches any single
                ' bracket, parenthesis, brace or one of the listed punctuation marks, and Replace
                ' deletes every match.
                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                ' Cleaning order: trim, remove all spaces, CR-LF pairs and tabs, then the regex
                ' characters; e.g. " My-Plot (v2) " becomes "My-Plot(v2)" and then "MyPlotv2".
                nvname = nvname.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim nvname2 As String = rg.Replace(nvname, "")

                ' kontrola na existujici grafy se stejnym nazvem
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    ' The comparison uses the cleaned name, so "My Plot" is rejected when "MyPlot"
                    ' already exists.
                    If nvname2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your plot must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i


                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If nvname2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your plot must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i


                ' A reply made only of removed characters, e.g. "???", cleans to an empty string,
                ' and nothing is added, with no message.
                If nvname2.Length > 0 Then
                    ' The new item goes to the end of lst_Plot, so the next default suffix grows
                    ' by one.
                    Dim objr As New DataClass.Plot(nvname2)
                    My.Application.lst_Plot.Add(objr)
                    DisplayPlots()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as addPlot; the table is also stored in lst_Plot, which is why lst_Plot sets the
    ''' default suffix.
    ''' </summary>
    Public Sub addTable()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            Dim newName As String = InputBox("Set new table name.", "New Table", "Table" & newpos)

            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")
                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your table must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your table must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                ' Only a non-empty cleaned name creates the Table; the uniqueness loops above have
                ' already returned on a clash.
                If newName2.Length > 0 Then
                    Dim r As New DataClass.Table(newName2)
                    My.Application.lst_Plot.Add(r)
                    DisplayPlots()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as addPlot, creating a DataClass._Image in lst_Plot.
    ''' </summary>
    Public Sub addImage()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            Dim newName As String = InputBox("Set image name.", "New Image", "Image" & newpos)

            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")
                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your image must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your image must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                If newName2.Length > 0 Then
                    Dim r2 As New DataClass._Image(newName2)
                    My.Application.lst_Plot.Add(r2)
                    DisplayPlots()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as addPlot, creating a DataClass._Text in lst_Plot.
    ''' </summary>
    Public Sub addTextObject()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            Dim newName As String = InputBox("Set text object name.", "New Text Object", "Text" & newpos)

            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")
                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your text object must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your text object must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                If newName2.Length > 0 Then
                    Dim r2 As New DataClass._Text(newName2)
                    My.Application.lst_Plot.Add(r2)
                    DisplayPlots()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as addPlot, creating a DataClass._Pairs in lst_Plot.
    ''' </summary>
    Public Sub addPairs()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            Dim newName As String = InputBox("Set pairs plots name.", "New Pairs Plot", "PairsPlot" & newpos)

            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")
                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your pairs plots must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your pairs plots must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                If newName2.Length > 0 Then
                    Dim annotation As New DataClass._Pairs(newName2)
                    My.Application.lst_Plot.Add(annotation)
                    DisplayPlots()
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as addPlot, creating a DataClass._TextParagraph in lst_Plot.
    ''' </summary>
    Public Sub addTextParagraph()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            Dim newName As String = InputBox("Set text paragraph name.", "New Text Paragraph", "TextParagraph" & newpos)
            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")
                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your text paragraph must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your text paragraph must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i


                If newName2.Length > 0 Then
                    Dim annotation As New DataClass._TextParagraph(newName2)
                    My.Application.lst_Plot.Add(annotation)
                    DisplayPlots()
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as addPlot, creating a DataClass._grid_layout in lst_Plot.
    ''' </summary>
    Public Sub addGridLayout()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            ' The suggested default contains a space, which the cleaning step removes, so
            ' accepting "Grid Panel5" stores "GridPanel5".
            Dim newName As String = InputBox("Set grid panel name.", "New Grid Panel", "Grid Panel" & newpos)
            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")

                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your grid panel must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your grid panel must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i


                If newName2.Length > 0 Then
                    Dim annotation As New DataClass._grid_layout(newName2)
                    My.Application.lst_Plot.Add(annotation)
                    DisplayPlots()
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as addPlot, creating a DataClass._Annotation in lst_Plot.
    ''' </summary>
    Public Sub addAnnotation()
        Try
            ' ziskani nazvu grafu
            Dim newpos As Integer = My.Application.lst_Plot.Count + 1
            Dim newName As String = InputBox("Set annotation object name.", "New Annotation", "Annotation" & newpos)
            If newName <> "" Then

                Dim rg As Regex = New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                newName = newName.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim newName2 As String = rg.Replace(newName, "")

                ' kontrola na existujici grafy se stejnym nazvem

                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If newName2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of yourannotation object must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i

                For i As Integer = 0 To My.Application.lst_Plot.Count - 1
                    If newName2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your annotation object must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Next i


                If newName2.Length > 0 Then
                    Dim annotation As New DataClass._Annotation(newName2)
                    My.Application.lst_Plot.Add(annotation)
                    DisplayPlots()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the plot list panel, then passes Nothing to the definition panel instead of the
    ''' newly added item.
    ''' </summary>
    Public Sub DisplayPlots()
        Try
            Dim mainwindow = CType(Application.Current.MainWindow, MainWindow)
            mainwindow.myDataSets.LoadPlotsToPanel()
            mainwindow.myPlotDefinition.LoadPlot(Nothing)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The plot is handed to the definition panel first and the ribbons are updated after, so they
    ''' see the newly loaded plot.
    ''' </summary>
    Public Sub LoadPlotDefinition(Plot As Object)
        Try
            Dim mainwindow = CType(Application.Current.MainWindow, MainWindow)
            mainwindow.myPlotDefinition.LoadPlot(Plot)
            ActualizeRibbons()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub RefreshPlotDefinition()
        Try
            ' Also called from R's output thread, so the work runs on the UI thread.
            Application.Current.Dispatcher.Invoke(Sub()
                                                      Dim mainwindow = CType(Application.Current.MainWindow, MainWindow)
                                                      mainwindow.myPlotDefinition.RefreshPanel()
                                                  End Sub)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "CONNECTION TO R"


    ''' <summary>
    ''' Each call builds a new Process object in m_Process and, when the configured path exists,
    ''' starts R, its two reader threads and the startup commands, in that order.
    ''' </summary>
    Public Sub R_Process_Restart()
        Try
            m_Process = New Process

            ' 1) ziskani cesty k RSestion.exe (pokud neni nastavena v properties), uvazuje se R 2.15.1 a vyssi
            Dim rPath As String = "blbost.icka"

            ' The path from settings replaces the default whenever it is set; File.Exists below
            ' then decides whether R is started or the user is asked to set the path.
            If Not IsNothing(My.Application.Norvetix_settings.RConnection) Then
                rPath = My.Application.Norvetix_settings.RConnection
            End If

            ' 2) spusteni
            If System.IO.File.Exists(rPath) Then
                ' --ess: this fix varaible output from STDOUTPUT, and is important for console
                Dim argms As String = " --ess --no-save --no-restore"
                ' --no-save and --no-restore stop R from writing its workspace on exit and from
                ' loading a saved one on start, so each session starts empty.
                With m_Process.StartInfo
                    .FileName = rPath
                    .Arguments = argms
                    ' UseShellExecute must be False for the standard streams to be redirected;
                    ' CreateNoWindow hides the console window.
                    .UseShellExecute = False
                    .CreateNoWindow = True
                    .RedirectStandardOutput = True
                    .RedirectStandardError = True
                    .RedirectStandardInput = True
                End With
                ' If Start throws, the catch below drops the error and no reader threads are
                ' started.
                m_Process.Start()

                ' Start Thread
                m_OutputThread = New Thread(New ThreadStart(AddressOf StreamOutput))
                ' Background threads do not keep the application alive, so closing the program is
                ' not blocked by threads still waiting on R's output.
                m_OutputThread.IsBackground = True
                m_OutputThread.Start()

                ' Start Error Thread
                m_ErrorThread = New Thread(New ThreadStart(AddressOf StreamError))
                m_ErrorThread.IsBackground = True
                m_ErrorThread.Start()

                ' CheckPackages runs before the require calls, which load tidyverse and gridExtra
                ' with their startup messages suppressed.
                CheckPackages()
                ' WriteLine in StreamInput appends its own line end, so the vbCrLf here makes R
                ' receive an extra empty line after each command.
                StreamInput("suppressMessages(require(tidyverse))" & vbCrLf)
                StreamInput("suppressMessages(require(gridExtra))" & vbCrLf)


            Else
                ' When the path does not exist, R is not started; the user may open the properties
                ' window, but R starts only when this method is called again.
                Dim result As MessageBoxResult =
                MessageBox.Show("Program can not use automatic R Connection. This connection is required for run. Can you setup this property now." & vbCrLf & _
                                "(Ribbon Main Menu - Settings - Properties)", "Error", MessageBoxButton.YesNo, MessageBoxImage.Warning)
                If result = MessageBoxResult.Yes Then
                    Dim win As New win_Properties
                    win.ShowDialog()
                End If


            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops R if it is still running and then releases the Process object.
    ''' </summary>
    Public Sub R_Process_Kill()
        Try
            ' HasExited throws if m_Process was never started, e.g. when the R path was missing;
            ' the exception skips Kill and Close.
            If m_Process.HasExited = False Then
                m_Process.Kill()
            End If
            ' Close frees the resources held by the Process object; after it, m_Process cannot be
            ' used until R_Process_Restart creates a new one.
            m_Process.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sends one line of R code to the running process; if m_Process is Nothing, was never started
    ''' or has exited, the write throws and the text is dropped without notice.
    ''' </summary>
    Public Sub StreamInput(Text As String)
        Try
            m_Process.StandardInput.WriteLine(Text)
            ' Flush pushes the buffered text to R at once, so the command runs without waiting for
            ' more input.
            m_Process.StandardInput.Flush()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the conversion throws, so callers must handle a Nothing result.
    ''' </summary>
    Public Function ConvertFromOem(Text As String) As String
        Dim Result As String = Nothing
        Try
            ' The text is encoded to bytes with Encoding.Default and those bytes are decoded again
            ' with the OEM code page of the installed UI culture; where both encodings are the
            ' same code page, the text comes back unchanged.
            Result = Encoding.GetEncoding(CultureInfo.InstalledUICulture.TextInfo.OEMCodePage).GetString(Encoding.Default.GetBytes(Text))
        Catch ex As Exception

        End Try
        Return Result
    End Function

#End Region


End Module
