Imports System.Windows

Partial Public Class Application

    ' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
    ' can be handled in this file.
    Public R_Func As New List(Of R_Functions)
    ''' <summary>
    ''' Public instance fields on the application object, each created empty when it is constructed;
    ''' nothing in this class adds to the two lists of R_Functions and FastColoredTextBox
    ''' autocomplete items.
    ''' </summary>
    Public R_Autocomplete As New List(Of FastColoredTextBoxNS.AutocompleteItem)
    Public Faster_Settings As New DataClass.FasteR_Settings
    ''' <summary>
    ''' Both plot and data set lists are typed as Object, so any kind of item can be stored and
    ''' callers must cast when reading.
    ''' </summary>
    Public lst_Plot As New List(Of Object)
    Public lst_DataSets As New List(Of Object)
    ''' <summary>
    ''' Starts as a fresh App_Settings. Application_Startup replaces it when app.set deserializes to
    ''' a non-null object, and Application_Exit writes it back to the same file, so only this object
    ''' persists between runs; Faster_Settings is rebuilt with defaults on every start.
    ''' </summary>
    Public Norvetix_settings As New DataClass.App_Settings

    ''' <summary>
    ''' On exit, stops the R process and then rewrites app.set beside the executable from
    ''' Norvetix_settings. Any exception is caught and ignored, so a failed kill also skips the
    ''' save.
    ''' </summary>
    Private Sub Application_Exit(ByVal sender As Object, ByVal e As System.Windows.ExitEventArgs) Handles Me.Exit
        Try
            Functions.R_Process_Kill()
            'Delete the old file if it exists
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "app.set") Then IO.File.Delete(AppDomain.CurrentDomain.BaseDirectory & "app.set")
            'now save the latest settings
            Dim Fs As New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "app.set", IO.FileMode.CreateNew)
            ' Uses the same BinaryFormatter type that Application_Startup reads the file with, so
            ' the two stay compatible only while App_Settings keeps a shape both can handle.
            Dim bF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' The file was deleted just before, because FileMode.CreateNew throws if the file
            ' already exists.
            bF.Serialize(Fs, Me.Norvetix_settings)
            Fs.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Startup runs in a fixed order: license check, load saved settings, validate or discover the
    ''' Rterm.exe path, build the editor defaults, then pick up a file from the command line.
    ''' Everything sits in one Try, so an exception at any step silently skips all later steps,
    ''' including the editor defaults.
    ''' </summary>
    Private Sub Application_Startup(ByVal sender As Object, ByVal e As System.Windows.StartupEventArgs) Handles Me.Startup
        Try
            'Check whether the application is licensed or not
            Norvetix.run.CheckLicense()
            'First check whether there are previous settings created
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "app.set") Then
                'this exists, we should try to load it
                Dim bF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' Opened only after File.Exists returned true; if the file disappears in between,
                ' Open throws and the outer Catch ends startup early.
                Dim Fs As New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "app.set", IO.FileMode.Open)
                Dim Settings As DataClass.App_Settings = Nothing
                Try
                    ' Deserialize returns Object and the assignment converts it to App_Settings; a
                    ' corrupt file or a different stored type throws here, is swallowed, and
                    ' leaves Settings as Nothing so the defaults stay.
                    Settings = bF.Deserialize(Fs)
                Catch
                    'the settings file could not be read, keep the defaults
                Finally
                    ' Closing in Finally releases the file even after a failed read, so
                    ' Application_Exit can delete and recreate it later.
                    Fs.Close()
                End Try
                'now check whether Settings is empty
                If (Not IsNothing(Settings)) Then
                    'well not nothing, we can retrieve the settings
                    Norvetix_settings = Settings
                End If
            End If
            'now check whether the r connection is "nothing"
            If Norvetix_settings.RConnection <> "" Then
                'we should first check whether this exists before executing
                If IO.File.Exists(Norvetix_settings.RConnection) Then
                    'awesome
                    Norvetix_settings.RConnection = Norvetix_settings.RConnection
                Else
                    ' A saved path whose file no longer exists is cleared, so the discovery below
                    ' runs just as it would on a first start.
                    Norvetix_settings.RConnection = ""
                End If
            End If
            ' An empty RConnection means no usable Rterm.exe yet. The first search looks in an
            ' R4Norvetix folder next to the application's own folder.
            If Norvetix_settings.RConnection = "" Then
                'try the cool way first
                Dim Currentdir As String = AppDomain.CurrentDomain.BaseDirectory
                Dim dr_current As New IO.DirectoryInfo(Currentdir)
                ' For example, a base directory of C:\Apps\Tool\bin\ has parent C:\Apps\Tool,
                ' giving C:\Apps\Tool\R4Norvetix.
                Dim R4NorvetixPath As String = dr_current.Parent.FullName & "\R4Norvetix"
                If IO.Directory.Exists(R4NorvetixPath) Then
                    'well the path exists, awesome, RTerm must be in there too
                    Dim pathSubx32 As String = "\bin\i386\Rterm.exe"
                    Dim pathSubx64 As String = "\bin\x64\Rterm.exe"
                    'Check whether we are on 32bit or 64bit operating system
                    If System.Environment.Is64BitOperatingSystem = False Then
                        'well not 64 bit operating system
                        Dim rPath As String = R4NorvetixPath & pathSubx32
                        ' On a 32-bit OS only the i386 build is tried.
                        If IO.File.Exists(rPath) Then
                            Norvetix_settings.RConnection = rPath
                        End If
                    Else
                        'ok this is a 64bit operating system, both the 64bit and 32 bit option might exist
                        'try the x64 option
                        Dim rPath2 As String = R4NorvetixPath & pathSubx64
                        ' On a 64-bit OS the x64 build is preferred; the i386 check below runs
                        ' only if this one did not set RConnection.
                        If IO.File.Exists(rPath2) Then
                            Norvetix_settings.RConnection = rPath2
                        End If
                        'no luck, try 32bit integrated in 64 bit OS
                        If (Norvetix_settings.RConnection = "") Then
                            'try the other path
                            Dim rPathxB As String = R4NorvetixPath & pathSubx32
                            If IO.File.Exists(rPathxB) Then
                                Norvetix_settings.RConnection = rPathxB
                            End If
                        End If
                    End If
                End If
            End If
            ' Second fallback, reached only when both the saved path and the sibling folder
            ' failed; it picks the newest-looking version under a Program Files R folder.
            If Norvetix_settings.RConnection = "" Then
                'well if this is the case, this is really strange, must be because the installation directory is different
                'hence just take the newest version from program files
                Dim Base_PrgF As String = ""
                'Check whether one of the R directories exist
                If IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\R") Then
                    Base_PrgF = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\R"
                Else
                    ' ProgramFilesX86\R is consulted only when ProgramFiles\R is missing and the
                    ' OS is 64-bit; if neither exists, Base_PrgF stays empty and RConnection stays
                    ' empty.
                    If System.Environment.Is64BitOperatingSystem Then
                        Dim Chk64 As Boolean = IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\R")
                        If Chk64 Then
                            Base_PrgF = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\R"
                        End If
                    End If
                End If
                If Base_PrgF <> "" Then
                    Dim R_dirPath As String = Base_PrgF
                    ' GetDirectories returns full paths, so each entry is reduced to its last
                    ' segment below.
                    Dim R_Dirs As String() = IO.Directory.GetDirectories(R_dirPath)
                    For i = 0 To R_Dirs.Length - 1
                        ' Splitting on the backslash and taking the last element yields the folder
                        ' name, e.g. C:\Program Files\R\R-4.1.0 gives R-4.1.0.
                        Dim DirDecom() As String = R_Dirs(i).Split("\"c)
                        ' Lower-casing makes R-4.1.0 match "r-"; names without that text are
                        ' blanked so they sort first and are never chosen while any matching name
                        ' exists.
                        If DirDecom(DirDecom.Length - 1).ToLower.Contains("r-") Then
                            R_Dirs(i) = DirDecom(DirDecom.Length - 1)
                        Else
                            R_Dirs(i) = ""
                        End If
                    Next
                    'now shot the R_Dirs
                    Array.Sort(R_Dirs)
                    ' After sorting, the last entry is the greatest name. For example, {"R-4.1.0",
                    ' "", "R-3.6.3"} sorts to {"", "R-3.6.3", "R-4.1.0"} and R-4.1.0 is chosen. No
                    ' subfolders or no matching names give an empty result and the search ends.
                    Dim Last_DirName As String = If(R_Dirs.Length > 0, R_Dirs(R_Dirs.Length - 1), "")
                    If (Last_DirName <> "") Then
                        ' Base_PrgF now points at the chosen version folder, and the same
                        ' x64-then-i386 probing as above is applied to it.
                        Base_PrgF = Base_PrgF & "\" & Last_DirName
                        'well the path exists, awesome, RTerm must be in there too
                        Dim pathSubx32 As String = "\bin\i386\Rterm.exe"
                        Dim pathSubx64 As String = "\bin\x64\Rterm.exe"
                        'Check whether we are on 32bit or 64bit operating system
                        If System.Environment.Is64BitOperatingSystem = False Then
                            'well not 64 bit operating system
                            Dim rPath As String = Base_PrgF & pathSubx32
                            ' On a 32-bit OS only the i386 Rterm.exe of the chosen version is
                            ' accepted.
                            If IO.File.Exists(rPath) Then
                                Norvetix_settings.RConnection = rPath
                            End If
                        Else
                            'ok this is a 64bit operating system, both the 64bit and 32 bit option might exist
                            'try the x64 option
                            Dim rPath2 As String = Base_PrgF & pathSubx64
                            ' Preferring x64 on a 64-bit OS; if neither file exists, RConnection
                            ' stays empty after startup.
                            If IO.File.Exists(rPath2) Then
                                Norvetix_settings.RConnection = rPath2
                            End If
                            'no luck, try 32bit integrated in 64 bit OS
                            If (Norvetix_settings.RConnection = "") Then
                                'try the other path
                                Dim rPathxB As String = Base_PrgF & pathSubx32
                                If IO.File.Exists(rPathxB) Then
                                    Norvetix_settings.RConnection = rPathxB
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            '--Create the default set of settings of the editor
            Faster_Settings.Document_Syntax_ForeColor = System.Windows.Media.Colors.Black.ToString
            ' Color.ToString produces an #AARRGGBB string, e.g. Colors.White becomes #FFFFFFFF and
            ' FromArgb(255, 254, 254, 254) below becomes #FFFEFEFE; all colours here are stored in
            ' that text form.
            Faster_Settings.Document_Syntax_BackColor = System.Windows.Media.Colors.White.ToString
            '----
            Faster_Settings.Console_Syntax_ForeColor = System.Windows.Media.Colors.Black.ToString
            Faster_Settings.Console_Syntax_BackColor = System.Windows.Media.Color.FromArgb(255, 254, 254, 254).ToString
            '--
            Faster_Settings.Document_Intelisence_IsUsed = True
            Faster_Settings.Document_AutoCompletion_IsUsed = True
            Faster_Settings.Document_Syntax_IsUsed = True

            Faster_Settings.Console_Intelisence_IsUsed = True
            Faster_Settings.Console_Syntax_IsUsed = True
            '----
            Faster_Settings.Document_Syntax_Arguments_IsUsed = True
            Faster_Settings.Document_Syntax_Basic_IsUsed = True
            Faster_Settings.Document_Syntax_Comments_IsUsed = True
            Faster_Settings.Document_Syntax_KnownFunctions_IsUsed = True
            Faster_Settings.Document_Syntax_Strings_IsUsed = True
            Faster_Settings.Document_Syntax_UnKnownFunctions_IsUsed = True

            ' The console differs from the document: argument and known-function highlighting are
            ' off, and only the console has an Output style.
            Faster_Settings.Console_Syntax_Arguments_IsUsed = False
            Faster_Settings.Console_Syntax_Basic_IsUsed = True
            Faster_Settings.Console_Syntax_Comments_IsUsed = True
            Faster_Settings.Console_Syntax_KnownFunctions_IsUsed = False
            Faster_Settings.Console_Syntax_Strings_IsUsed = True
            Faster_Settings.Console_Syntax_UnKnownFunctions_IsUsed = True
            Faster_Settings.Console_Syntax_Output_IsUsed = True
            '----
            '----------
            Faster_Settings.Document_Syntax_Arguments_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Document_Syntax_Arguments_ForeColor = System.Windows.Media.Color.FromArgb(255, 92, 92, 92).ToString
            ' Font styles are stored as text in the form that WPF's ComboBoxItem.ToString produces
            ' for an item whose content is Regular or Bold.
            Faster_Settings.Document_Syntax_Arguments_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '---
            Faster_Settings.Console_Syntax_Arguments_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Console_Syntax_Arguments_ForeColor = System.Windows.Media.Color.FromArgb(255, 92, 92, 92).ToString
            Faster_Settings.Console_Syntax_Arguments_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '-----
            '----
            Faster_Settings.Document_Syntax_Basic_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Document_Syntax_Basic_ForeColor = System.Windows.Media.Colors.Blue.ToString
            Faster_Settings.Document_Syntax_Basic_FontStyle = "System.Windows.Controls.ComboBoxItem: Bold"
            '--
            Faster_Settings.Console_Syntax_Basic_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Console_Syntax_Basic_ForeColor = System.Windows.Media.Colors.Blue.ToString
            Faster_Settings.Console_Syntax_Basic_FontStyle = "System.Windows.Controls.ComboBoxItem: Bold"
            '-----
            '----
            Faster_Settings.Document_Syntax_Comments_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Document_Syntax_Comments_ForeColor = System.Windows.Media.Colors.Green.ToString
            Faster_Settings.Document_Syntax_Comments_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '--
            Faster_Settings.Console_Syntax_Comments_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Console_Syntax_Comments_ForeColor = System.Windows.Media.Colors.Green.ToString
            Faster_Settings.Console_Syntax_Comments_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '-----
            '----
            Faster_Settings.Document_Syntax_KnownFunctions_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Document_Syntax_KnownFunctions_ForeColor = System.Windows.Media.Color.FromArgb(255, 43, 145, 175).ToString
            Faster_Settings.Document_Syntax_KnownFunctions_FontStyle = "System.Windows.Controls.ComboBoxItem: Bold"
            '--
            Faster_Settings.Console_Syntax_KnownFunctions_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Console_Syntax_KnownFunctions_ForeColor = System.Windows.Media.Color.FromArgb(255, 43, 145, 175).ToString
            Faster_Settings.Console_Syntax_KnownFunctions_FontStyle = "System.Windows.Controls.ComboBoxItem: Bold"
            '-----
            '----
            Faster_Settings.Document_Syntax_UnKnownFunctions_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Document_Syntax_UnKnownFunctions_ForeColor = System.Windows.Media.Color.FromArgb(255, 43, 145, 175).ToString
            Faster_Settings.Document_Syntax_UnKnownFunctions_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '--
            Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor = System.Windows.Media.Color.FromArgb(255, 43, 145, 175).ToString
            Faster_Settings.Console_Syntax_UnKnownFunctions_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '-----
            '----
            Faster_Settings.Document_Syntax_Strings_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Document_Syntax_Strings_ForeColor = System.Windows.Media.Colors.Brown.ToString
            Faster_Settings.Document_Syntax_Strings_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '--
            Faster_Settings.Console_Syntax_Strings_BackColor = System.Windows.Media.Colors.Transparent.ToString
            Faster_Settings.Console_Syntax_Strings_ForeColor = System.Windows.Media.Colors.Brown.ToString
            Faster_Settings.Console_Syntax_Strings_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            '-----
            '----
            Faster_Settings.Console_Syntax_Output_BackColor = System.Windows.Media.Color.FromArgb(255, 255, 247, 200).ToString
            Faster_Settings.Console_Syntax_Output_ForeColor = System.Windows.Media.Colors.Red.ToString
            Faster_Settings.Console_Syntax_Output_FontStyle = "System.Windows.Controls.ComboBoxItem: Regular"
            ' Only the first argument is considered, and only if it names an existing file; other
            ' arguments are ignored.
            If e.Args.Count > 0 AndAlso IO.File.Exists(e.Args(0).ToString()) Then
                Norvetix.run.FileToOpen = e.Args(0).ToString()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
