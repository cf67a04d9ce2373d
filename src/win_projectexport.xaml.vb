''' <summary>
''' Builds an R script from the program's datasets and plots in a FastColoredTextBox editor the
''' first time the window loads, and adds autocomplete, syntax colours, folding and function help to
''' that editor. On load it first fills the shared R_Func list from a tab-separated function file,
''' once per application run. It then writes a header, each dataset's enabled step code with a
''' column-renaming line after every step, and each plot's code. Load_Editor then builds
''' autocomplete entries from R_Func and copies colours and font styles from the console settings
''' into the style fields, which the TextChanged handlers apply to each edited range. The KeyDown
''' and ToolTipNeeded handlers both scan the current line for the name around the caret or mouse and
''' look it up in R_Func to insert or show its parameters.
''' </summary>
Public Class win_ProjectExport

    ''' <summary>
    ''' Cleared only after the script and editor setup finish, so a later Loaded event on the same
    ''' window does not insert the script again; if an exception interrupts the first load it stays
    ''' True.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' Checked by ToolTipNeeded; when False this class sets no tooltip title or text.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Gates both TextChanged handlers; when False, edits get no folding markers, colours or link
    ''' underlining from this class.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss As String
    Public tx_obj As String
    Public tx_hlp As String

    ''' <summary>
    ''' Pairs a display name with a WPF colour so both can be shown together.
    ''' </summary>
    Class R_Color
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        Public Property Color As System.Windows.Media.Color
            Get
                Return m_Color
            End Get
            Set(value As System.Windows.Media.Color)
                m_Color = value
            End Set
        End Property
        Public Sub New(ByVal Name As String, ByVal Color As System.Windows.Media.Color)
            m_Name = Name
            m_Color = Color
        End Sub
        Dim m_Name As String
        Dim m_Color As System.Windows.Media.Color

        ''' <summary>
        ''' Builds a new brush from the stored colour on every read, so a colour set through Color
        ''' shows up the next time this is read; no brush is cached.
        ''' </summary>
        Public ReadOnly Property myBackground As System.Windows.Media.SolidColorBrush
            Get
                Return New System.Windows.Media.SolidColorBrush(m_Color)
            End Get
        End Property

    End Class 'R_Color

    'Syntax Highlithing
    Private blueStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' These brushes and font styles are only defaults until Load_Editor replaces them from the
    ''' console settings; blueStyle above is not reconfigured here and keeps its blue underline.
    ''' </summary>
    Private CommentStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private OutPutStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private StringStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private FunctionStyle As New FastColoredTextBoxNS.TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private FunctionStyle2 As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private ArgumentStyle As New FastColoredTextBoxNS.TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private UnknownFunctionStyle As New FastColoredTextBoxNS.TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)

    ''' <summary>
    ''' Runs on every Loaded event but does each job once: the function list is read once per
    ''' application run through the shared FirstConsoleStart flag, and the script is written once
    ''' per window through FirstLoad. Any exception ends the rest of the handler without a message.
    ''' </summary>
    Private Sub win_ProjectExport_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            If FirstConsoleStart = True Then
                ' The file is looked for beside the executable; if it is absent R_Func is left as
                ' it was, and autocomplete and tooltips only have what it already holds.
                If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\fun_All.txt") = True Then
                    Using myreader As System.IO.StreamReader = New System.IO.StreamReader(My.Application.Info.DirectoryPath + "\fun_All.txt")
                    ' Discards the first line, which is treated as a header row.
                    myreader.ReadLine()
                    Do
                        Dim ro As R_Functions
                        Dim line As String = myreader.ReadLine
                        If line Is Nothing Then Exit Do
                        Try
                            Dim fields() As String = line.Split(vbTab)
                            ' The literal NA marks a missing value: parameters become "()" so
                            ' command plus parameters still reads as a call, the description
                            ' becomes empty, and the flag becomes FALSE so CBool accepts it. For
                            ' example "mean, base, NA, NA, NA" gives Parameters "()" and an empty
                            ' description.
                            If fields(2) = "NA" Then fields(2) = "()"
                            If fields(4) = "NA" Then fields(4) = ""
                            If fields(3) = "NA" Then fields(3) = "FALSE"
                            ' Columns are 0 command, 1 library, 2 parameters, 3 flag, 4 description. A
                            ' line with fewer than five tab fields, or a flag CBool cannot read,
                            ' throws here and that line is skipped.
                            ro = New R_Functions(fields(1), fields(0), fields(2), fields(4), CBool(fields(3)))
                            ' Appended with no duplicate check; only the FirstConsoleStart guard
                            ' keeps the file from being added twice in one run.
                            My.Application.R_Func.Add(ro)
                        Catch exLine As Exception
                        End Try
                    Loop
                    End Using
                End If
                ' Cleared even when the file is missing, so the read is not tried again later in
                ' the run.
                FirstConsoleStart = False
            End If

            If FirstLoad = True Then

                'Insert Core-Code
                myEditor.InsertText("#_______________________________________________________________________" + vbCrLf)
                myEditor.InsertText("####   Norvetix Project Export    ######################################" + vbCrLf)
                ' The date uses the current culture's short date format, so the header text varies
                ' with the machine's settings.
                myEditor.InsertText("#---   " + Now.ToShortDateString + "    -------------------------------------------------" + vbCrLf)
                myEditor.InsertText("#_______________________________________________________________________" + vbCrLf)
                myEditor.InsertText("#" + vbCrLf)
                myEditor.InsertText("#--- Load Core R Packages" + vbCrLf)
                myEditor.InsertText("require(tidyverse)" + vbCrLf)
                myEditor.InsertText("require(gridExtra)" + vbCrLf)
                myEditor.InsertText("#" + vbCrLf)


                'Insert Data
                If My.Application.lst_DataSets.Count > 0 Then
                    myEditor.InsertText("#_______________________________________________________________________" + vbCrLf)
                    myEditor.InsertText(vbCrLf + "###    Datasets    #####################################################" + vbCrLf)
                    myEditor.InsertText("#_______________________________________________________________________" + vbCrLf + vbCrLf)

                    For a = 0 To My.Application.lst_DataSets.Count - 1
                        ' Each dataset gets a "#>--Name---" marker line, which the comment style
                        ' colours because it starts with #.
                        myEditor.InsertText(vbCrLf & "#>--" & My.Application.lst_DataSets(a).Name & "---" & vbCrLf & vbCrLf)
                        For i = 0 To My.Application.lst_DataSets(a).Objects.count - 1
                            ' Disabled steps are left out, as in the dataset's own RCode.
                            If My.Application.lst_DataSets(a).Objects(i).IsEnabled = False Then Continue For
                            Dim stepCode As String = ""
                            stepCode = My.Application.lst_DataSets(a).Objects(i).RCode
                            ' Collapses every run of CR and LF characters into one CRLF, which
                            ' also removes blank lines inside a step: "a\r\n\r\nb" becomes
                            ' "a\r\nb".
                            stepCode = System.Text.RegularExpressions.Regex.Replace(stepCode, "[\r\n]+", vbCrLf)
                            ' Makes sure the next inserted text starts on its own line; empty step
                            ' code becomes a lone CRLF.
                            If stepCode.EndsWith(vbCrLf) = False Then stepCode = stepCode & vbCrLf
                            myEditor.InsertText(stepCode)
                            ' The program renames the columns after each step as DataSet2.RCode does,
                            ' and the later steps and the plots use those names, so the script does too.
                            Dim dsName As String = My.Application.lst_DataSets(a).Name
                            ' Writes names(ds) <- gsub("\\.", "\\_", make.names(names(ds),
                            ' unique=TRUE)) after every enabled step. A column "my col" becomes
                            ' "my.col" and then "my_col", and a second "my col" becomes "my.col.1"
                            ' and then "my_col_1". The dataset name is pasted in as an R symbol,
                            ' so it must be a valid R name for the line to run.
                            myEditor.InsertText("names(" & dsName & ") <- gsub(""\\."", ""\\_"", make.names(names(" & dsName & "), unique=TRUE))" & vbCrLf)
                        Next
                    Next
                End If


                'Insert Plots
                If My.Application.lst_Plot.Count > 0 Then

                    myEditor.InsertText("#_______________________________________________________________________" + vbCrLf)
                    myEditor.InsertText(vbCrLf + "####    Plots    #######################################################" + vbCrLf)
                    myEditor.InsertText("#_______________________________________________________________________" + vbCrLf + vbCrLf)

                    For a = 0 To My.Application.lst_Plot.Count - 1
                        ' Same marker format as the datasets, one per plot.
                        myEditor.InsertText(vbCrLf & "#>--" & My.Application.lst_Plot(a).Name & "---" & vbCrLf & vbCrLf)

                        Dim plotCode As String = ""
                        plotCode = My.Application.lst_Plot(a).RCode
                        ' Normalised the same way as step code, but each plot is one RCode block
                        ' with no enabled check.
                        plotCode = System.Text.RegularExpressions.Regex.Replace(plotCode, "[\r\n]+", vbCrLf)
                        If plotCode.EndsWith(vbCrLf) = False Then plotCode = plotCode & vbCrLf
                        myEditor.InsertText(plotCode)

                    Next
                End If

                ' Runs after all text is inserted, so the TextChanged events raised by InsertText
                ' used the style fields with their declared defaults; Load_Editor then changes
                ' those same objects in place rather than replacing them.
                Load_Editor()
                FirstLoad = False

            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets up autocomplete and applies the console colour settings to this window's editor. A
    ''' setting that cannot be converted throws and ends the method, so every style group after it
    ''' keeps its previous values.
    ''' </summary>
    Sub Load_Editor()

        Try

            myEditor.ShowFoldingLines = True

            ' Works from a copy of R_Func taken at this moment.
            Dim tmp_functions As New List(Of R_Functions)   'Temp Functions
            tmp_functions.AddRange(My.Application.R_Func)

            'Autocomplete
            If My.Application.R_Autocomplete.Count = 0 AndAlso tmp_functions.Count > 0 Then
                For p = 0 To tmp_functions.Count - 1    'Autocomplete
                    ' Each item inserts and lists the bare command; its tooltip title names the
                    ' package and its text is the description followed by command and parameters,
                    ' so "mean" with "(x, ...)" shows "mean(x, ...)".
                    My.Application.R_Autocomplete.Add(New FastColoredTextBoxNS.AutocompleteItem(tmp_functions(p).Command, 0, tmp_functions(p).Command, "Package: " + tmp_functions(p).Library + vbCrLf, tmp_functions(p).Description + vbCrLf + tmp_functions(p).Command + tmp_functions(p).Parameters))
                Next
            End If
            ' A new menu is attached to the editor on each call; FirstLoad keeps this to one per
            ' window in the load path shown.
            Dim AutoCompleteMenu As New FastColoredTextBoxNS.AutocompleteMenu(myEditor)
            AutoCompleteMenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' A single typed character is enough for the menu to offer matches.
            AutoCompleteMenu.MinFragmentLength = 1
            AutoCompleteMenu.AppearInterval = 5
            AutoCompleteMenu.AutoSize = True
            AutoCompleteMenu.HoveredColor = System.Drawing.Color.Yellow
            AutoCompleteMenu.ToolTipDuration = 50000


            'Syntax Highlithing
            Dim my_col_Color As System.Windows.Media.Color

            'ArugmentsColor
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
            ' ConvertFromString accepts WPF colour strings such as "#FF5C5C5C" or named colours.
            ' The WPF colour is then rebuilt as a System.Drawing colour channel by channel, alpha
            ' included, because the editor is a WinForms control.
            ArgumentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
            ArgumentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            ' The font-style setting is compared with what a WPF ComboBoxItem returns from
            ' ToString, "System.Windows.Controls.ComboBoxItem: " followed by its content. Any
            ' other value leaves the style's current font style unchanged. The same pattern
            ' repeats for each style below.
            Select Case My.Application.Faster_Settings.Console_Syntax_Arguments_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    ArgumentStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    ArgumentStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    ArgumentStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    ArgumentStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    ArgumentStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            'r_forecolor2 KnownFunctions
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
            FunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
            FunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_KnownFunctions_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    FunctionStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    FunctionStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    FunctionStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    FunctionStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    FunctionStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            'UnknownFunctions
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
            ' UnknownFunctionStyle is what TextChanged applies to any name directly followed by an
            ' opening parenthesis.
            UnknownFunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
            UnknownFunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    UnknownFunctionStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    UnknownFunctionStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    UnknownFunctionStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    UnknownFunctionStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    UnknownFunctionStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            'BasicRcolor
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
            ' The Basic settings drive FunctionStyle2, which TextChanged applies to brackets and
            ' operator symbols.
            FunctionStyle2.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
            FunctionStyle2.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Basic_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    FunctionStyle2.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    FunctionStyle2.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    FunctionStyle2.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    FunctionStyle2.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    FunctionStyle2.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            'Strings
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
            StringStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
            StringStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Strings_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    StringStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    StringStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    StringStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    StringStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    StringStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            'Comments
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)
            ' CommentStyle covers everything from # to the end of a line, including the section
            ' markers written on load.
            CommentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
            CommentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Comments_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    CommentStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    CommentStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    CommentStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    CommentStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    CommentStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            'Output
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)
            ' OutPutStyle is applied in TextChanged to text beginning with '>'.
            OutPutStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
            OutPutStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Output_FontStyle.ToString()
                Case "System.Windows.Controls.ComboBoxItem: Bold"
                    OutPutStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic"
                    OutPutStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular"
                    OutPutStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout"
                    OutPutStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline"
                    OutPutStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select


            'Set BackGround and Foreground
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            ' These base colours apply to text that no style covers.
            myEditor.BackColor = System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B)
            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(my_col_Color.A, my_col_Color.R, my_col_Color.G, my_col_Color.B)

            my_col_Color = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handles Ctrl+L, F5 and F1 in the editor. Modifiers must equal Control exactly, so
    ''' Ctrl+Shift+L does not clear.
    ''' </summary>
    Private Sub myeditor_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles myEditor.KeyDown

        Try

            'CTRL + L: Clear
            If e.KeyCode = System.Windows.Forms.Keys.L And e.Modifiers = System.Windows.Forms.Keys.Control Then
                ' Clears the whole script, generated code included; it is not rebuilt, because
                ' FirstLoad is already False.
                myEditor.Text = ""
            End If

            ' Checked separately from Ctrl+L. The selected text is saved before GoEnd moves the
            ' caret, because moving it drops the selection.
            If e.KeyCode = System.Windows.Forms.Keys.F5 Then
                Dim SelectedCode As String = myEditor.SelectedText
                myEditor.GoEnd() 'GoEnd

                'Buil SelectText
                myEditor.InsertText(SelectedCode + vbCrLf, True)
                ' The selection is echoed at the end of the editor, then sent to StreamInput
                ' followed by an extra blank line; with nothing selected, only line breaks are
                ' sent.
                StreamInput(SelectedCode + vbCrLf)
                StreamInput(vbCrLf)


            'Parameter-Tooltip: between () 
            ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then

                ' Finds the name that ends at the caret and inserts the parameter text of the
                ' first R_Func entry with exactly that command.
                Dim FunctionToFound As String = ""
                Dim TmpLine As Integer = myEditor.Selection.Start.iLine
                Dim TmpPos As Integer = myEditor.Selection.Start.iChar
                Dim YourLine As String = myEditor.GetLineText(TmpLine).ToString
                Dim LowestLetter As String
                Dim LowestPosition As Integer = 0
                Dim LetterFoundet As Boolean = False

                'From End to Begin
                For i = TmpPos To 1 Step -1

                    ' Walks left from the character just before the caret. Any character outside
                    ' the listed delimiters, including '.', '_', '$' and digits, counts as part of
                    ' the name, so read.csv is taken whole.
                    LowestLetter = YourLine.Substring(i - 1, 1)
                    LetterFoundet = False
                    Select Case LowestLetter
                        Case " "
                        Case "="
                        Case "("
                        Case ")"
                        Case ","
                        Case "+"
                        Case "-"
                        Case "/"
                        Case "*"
                        Case "["
                        Case "]"
                        Case "{"
                        Case "}"
                        Case "#"
                        Case "|"
                        Case "\"
                        Case "~"
                        Case "^"
                        Case Else
                            LetterFoundet = True
                    End Select

                    If LetterFoundet = True Then
                        ' Holds the 1-based position of the leftmost name character found so far;
                        ' the first delimiter stops the scan.
                        LowestPosition = i
                    Else
                        Exit For 'Exit For
                    End If

                Next

                If LowestPosition > 0 Then
                    ' For "x <- mean" with the caret after "mean" (iChar 9), the scan stops at the
                    ' space, LowestPosition is 6, and Substring(5, 4) gives "mean". At column 0,
                    ' or just after a delimiter, nothing is extracted and FunctionToFound stays
                    ' empty.
                    FunctionToFound = YourLine.Substring(LowestPosition - 1, TmpPos - LowestPosition + 1)
                End If

                Dim listToFound As New List(Of R_Functions)
                ' Matching is exact and case-sensitive; the description is not needed here, so the
                ' copies carry Nothing.
                For i = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(i).Command = FunctionToFound Then
                        listToFound.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, False))
                    End If
                Next
                If listToFound.Count > 0 Then
                    ' Inserts at the caret, so "mean" becomes "mean(x, ...)" when the entry's
                    ' parameters are "(x, ...)"; when several packages define the command, the
                    ' first one loaded wins.
                    myEditor.InsertText(listToFound(0).Parameters)
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Restyles only the changed range. Folding markers are rebuilt first so {...} blocks can fold,
    ''' then every style is cleared and the regex styles are applied in the listed order.
    ''' </summary>
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged

        Try

            If IsSyntaxHighlithing = True Then

                'clear folding markers
                e.ChangedRange.ClearFoldingMarkers()

                'set folding markers
                e.ChangedRange.SetFoldingMarkers("{", "}")

                'clear style, apply again
                e.ChangedRange.ClearStyle(New FastColoredTextBoxNS.Style() {})

                ''''Colorcode

                e.changedRange.SetStyle(CommentStyle, "#.*$", System.Text.RegularExpressions.RegexOptions.Multiline) 'Comments
                e.changedRange.SetStyle(OutPutStyle, "^\>.+", System.Text.RegularExpressions.RegexOptions.Singleline) 'Output
                ' The lazy match keeps strings apart: in paste("a", "b") the two literals are
                ' styled separately, rather than as one span from the first quote to the last.
                e.changedRange.SetStyle(StringStyle, """(.*?)""", System.Text.RegularExpressions.RegexOptions.Singleline) 'Strings
                e.changedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", System.Text.RegularExpressions.RegexOptions.Singleline) 'Function
                ' Matches names directly followed by '(' with up to two dotted parts, such as
                ' read.csv( or sum(; a space before the parenthesis prevents the match.
                e.changedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", System.Text.RegularExpressions.RegexOptions.Singleline) 'Unknown Function
                ' Same shape for names directly followed by '=', such as na.rm= inside a call;
                ' "na.rm = TRUE" written with spaces is not matched.
                e.changedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", System.Text.RegularExpressions.RegexOptions.Singleline) 'Argument

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the editor's delayed change event, so links are re-underlined less often than the
    ''' other styles are applied. Only blueStyle is cleared, so the other styles stay in place.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChangedDelayed

        Try

            If IsSyntaxHighlithing = True Then

                e.ChangedRange.ClearStyle(blueStyle)
                ' Matches an http, https or ftp scheme, then "://", then a host name with at least
                ' one dot and an optional path.
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a tooltip for the name under the mouse. It scans left and right from the hovered
    ''' position using the same delimiters as F1, then looks the name up in R_Func.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded(sender As Object, e As FastColoredTextBoxNS.ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded

        Try

            If IsTooltip = True Then

                ' Default title, kept when no entry matches.
                e.ToolTipTitle = e.HoveredWord

                Dim TmpLine As Integer = e.Place.iLine
                Dim TmpPos As Integer = e.Place.iChar
                Dim YourLine As String = myEditor.GetLine(TmpLine).Text.ToString
                Dim LowestLetter As String

                Dim LowestPosition As Integer = -1 'seach to left '('
                Dim HighestPosition As Integer = -1 'search to right ')'

                Dim LetterFoundet As Boolean = False

                Dim FoundetString As String

                'LowestPosition Left
                For i = Math.Min(TmpPos + 1, YourLine.Length) To 1 Step -1
                    ' Starts one character right of the hovered position, limited to the line
                    ' length, and walks left; LowestPosition ends as the 1-based position of the
                    ' name's first character.
                    LowestLetter = YourLine.Substring(i - 1, 1)
                    LetterFoundet = False
                    Select Case LowestLetter
                        Case " "
                        Case "="
                        Case "("
                        Case ")"
                        Case ","
                        Case "+"
                        Case "-"
                        Case "/"
                        Case "*"
                        Case "["
                        Case "]"
                        Case "{"
                        Case "}"
                        Case "#"
                        Case "|"
                        Case "\"
                        Case "~"
                        Case "^"
                        Case Else
                            LetterFoundet = True
                    End Select
                    If LetterFoundet = True Then
                        LowestPosition = i
                    Else
                        Exit For
                    End If
                Next

                'HighestPosition Right
                LetterFoundet = False
                ' Walks right from the hovered character; HighestPosition ends as the 0-based
                ' index of the name's last character, or -1 if the hovered character is a
                ' delimiter.
                For i = TmpPos To YourLine.Length - 1
                    LowestLetter = YourLine.Substring(i, 1)
                    LetterFoundet = False
                    Select Case LowestLetter
                        Case " "
                        Case "="
                        Case "("
                        Case ")"
                        Case ","
                        Case "+"
                        Case "-"
                        Case "/"
                        Case "*"
                        Case "["
                        Case "]"
                        Case "{"
                        Case "}"
                        Case "#"
                        Case "|"
                        Case "\"
                        Case "~"
                        Case "^"
                        Case Else
                            LetterFoundet = True
                    End Select
                    If LetterFoundet = True Then
                        HighestPosition = i
                    Else
                        Exit For 'Exit For
                    End If
                Next

                If HighestPosition > -1 And LowestPosition > -1 Then
                    ' For "y <- sum(x)" hovered at iChar 6, LowestPosition is 6 and
                    ' HighestPosition is 7, so Substring(5, 3) gives "sum".
                    FoundetString = YourLine.Substring(LowestPosition - 1, HighestPosition - LowestPosition + 2)

                    For p = 0 To My.Application.R_Func.Count - 1
                        ' The loop does not stop at a match, so when several packages define the
                        ' command, the last one in R_Func supplies the text.
                        If My.Application.R_Func(p).Command = FoundetString Then

                            e.ToolTipTitle = FoundetString
                            e.ToolTipText = "Package: " + My.Application.R_Func(p).Library + vbCrLf + "Description: " + My.Application.R_Func(p).Description + vbCrLf + vbCrLf + My.Application.R_Func(p).Command + My.Application.R_Func(p).Parameters

                        End If
                    Next
                Else
                    ' With no name found around the position, the title is just the hovered word
                    ' and no text is set.
                    e.ToolTipTitle = e.HoveredWord
                    e.ToolTipTitle = e.HoveredWord
                End If

            End If

        Catch ex As Exception
        End Try

    End Sub

End Class
