' Hosts an R script editor built on FastColoredTextBox for one data_r object, and keeps the editor
' text and CurrentObject.r in step. On the first Loaded, a tab-separated function catalogue is
' read once for the application into My.Application.R_Func. The editor then receives the object's
' script, and Load_Editor builds the autocomplete menu and applies colours and font styles from
' the application settings. TextChanged writes each edit back and restyles the changed range with
' regex rules, while TextChangedDelayed marks URLs. F1 and the hover tooltip both find the word
' around a text position with the same delimiter set and look it up by Command in R_Func.
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Collections.Generic
Imports FastColoredTextBoxNS

Partial Public Class prop_data_r
    ''' <summary>
    ''' While True, TextChanged skips copying the editor text into CurrentObject.r, so loading the
    ''' script into the editor at first Loaded does not count as an edit.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' When False, the ToolTipNeeded handler sets no tooltip title or text.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' When False, neither text-changed handler clears, styles or refolds text, so styles already
    ''' applied stay in place.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss As String
    Public tx_obj As String
    Public tx_hlp As String
    ''' <summary>
    ''' Must be set before the control's first Loaded, because its r field seeds the editor and
    ''' receives every later edit. If it is Nothing there, the exception is caught before FirstLoad
    ''' is cleared, so the next Loaded tries again.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_r
    ''' <summary>
    ''' Runs on every Loaded event, but each block inside is guarded by a flag, so the catalogue
    ''' read and the editor setup each happen once.
    ''' </summary>
    Private Sub prop_data_r_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' FirstConsoleStart is shared beyond this control, so the catalogue is read once for
            ' the application, not once per editor. It is cleared even when the file is absent. An
            ' exception while reading skips the clearing, so a later Loaded reads the file again
            ' from the start and appends to R_Func again.
            If FirstConsoleStart = True Then
                ' The catalogue is fun_All.txt in the application's folder. Without it, this step
                ' adds nothing to R_Func, so autocomplete, F1 and tooltips find no commands from
                ' it.
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                    Using MyStreamReader As New IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                    ' Discards the first line as a header without checking its content.
                    MyStreamReader.ReadLine()
                    While True
                        Dim Str As String = MyStreamReader.ReadLine()
                        If Str Is Nothing Then
                            Exit While
                        End If
                        ' Every catalogue line needs at least five tab-separated fields. A shorter
                        ' line is skipped. Fields reach R_Functions in the order 1, 0, 2, 4, 3; the F1
                        ' lookup builds the same type from Library, Command and Parameters in that
                        ' order.
                        Dim sp As String() = Str.Split(ControlChars.Tab)
                        If sp.Length < 5 Then Continue While
                        ' An entry with no parameter list gets "()" so that tooltips and F1 still
                        ' show a call form: a command "ls" whose parameters field is NA displays
                        ' as "ls()", and F1 inserts "()".
                        If sp(2) = "NA" Then
                            sp(2) = "()"
                        End If
                        ' A missing description becomes empty, so the tooltip's Description line
                        ' is blank rather than showing NA.
                        If sp(4) = "NA" Then
                            sp(4) = ""
                        End If
                        ' CBool needs Boolean or numeric text, so a missing flag becomes "FALSE".
                        ' A line with any other flag is skipped.
                        If sp(3) = "NA" Then
                            sp(3) = "FALSE"
                        End If
                        If Not Boolean.TryParse(sp(3), Nothing) Then Continue While
                        Dim showParamData As New R_Functions(sp(1), sp(0), sp(2), sp(4), CBool(sp(3)))
                        My.Application.R_Func.Add(showParamData)
                    End While
                    End Using
                End If
                FirstConsoleStart = False
            End If
            ' Text is assigned while FirstLoad is still True, so the TextChanged it raises only
            ' styles the text. Load_Editor catches its own exceptions, so FirstLoad is cleared
            ' even if styling stops part-way.
            If FirstLoad = True Then
                myEditor.Text = CurrentObject.r
                Load_Editor()
                FirstLoad = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Prepares the editor: folding lines, an autocomplete menu fed from the shared R_Autocomplete
    ''' list, and the colours and font style of each highlight style from Faster_Settings.
    ''' Everything sits in one Try, so a setting that fails to convert stops all later steps, and
    ''' those styles keep their previous values.
    ''' </summary>
    Public Sub Load_Editor()
        Try
            myEditor.ShowFoldingLines = True
            ' Copies R_Func into a local list; the autocomplete items below are built from this
            ' copy.
            Dim myFunctions As New List(Of R_Functions)
            myFunctions.AddRange(My.Application.R_Func)
            Dim myColor As Color
            ' R_Autocomplete is shared, so its items are built only by the first call that finds
            ' it empty; later calls, from any editor, reuse them. If R_Func is still empty at that
            ' point, the list stays empty and a later call tries again.
            If My.Application.R_Autocomplete.Count = 0 Then
                If myFunctions.Count > 0 Then
                    For ii As Integer = 0 To myFunctions.Count - 1
                        ' Each item inserts and lists the bare command, with "Package: <library>"
                        ' as tooltip title and the description followed by command plus parameters
                        ' as tooltip text, so a row "ls" with parameters "()" shows "ls()".
                        My.Application.R_Autocomplete.Add(New AutocompleteItem(myFunctions(ii).Command, 0, myFunctions(ii).Command, "Package: " & myFunctions(ii).Library & vbCrLf, myFunctions(ii).Description & vbCrLf & myFunctions(ii).Command & myFunctions(ii).Parameters))
                    Next
                End If
            End If
            ' A new menu bound to myEditor is created on each call of this method.
            Dim myAutoComplete As New AutocompleteMenu(myEditor)
            myAutoComplete.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' The menu opens after one typed character and an AppearInterval of 5 ms, and its
            ' tooltips stay up for 50000 ms, that is 50 seconds.
            myAutoComplete.MinFragmentLength = 1
            myAutoComplete.AppearInterval = 5
            myAutoComplete.AutoSize = True
            myAutoComplete.HoveredColor = System.Drawing.Color.Yellow
            myAutoComplete.ToolTipDuration = 50000

            ' Settings hold colours as strings that the WPF ColorConverter parses, such as a
            ' colour name or hex text. The resulting System.Windows.Media.Color is copied channel
            ' by channel into a System.Drawing colour because the editor styles use GDI+ brushes,
            ' so "Red" gives A=255, R=255, G=0, B=0. A string the converter cannot parse throws
            ' and ends the method at that point.
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor), Color)
            ArgumentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor), Color)
            ArgumentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            ' The font-style setting is compared by its ToString text, which for a stored
            ' ComboBoxItem has the form "System.Windows.Controls.ComboBoxItem: Bold". Any other
            ' text matches no case and leaves FontStyle as it was, at first the value from the
            ' field initializer. The same pattern repeats for each style below.
            Select Case My.Application.Faster_Settings.Console_Syntax_Arguments_FontStyle.ToString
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
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor), Color)
            FunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor), Color)
            FunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_KnownFunctions_FontStyle.ToString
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
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor), Color)
            UnknownFunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor), Color)
            UnknownFunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_FontStyle.ToString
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
            ' The Basic settings configure FunctionStyle2, which TextChanged applies to operators
            ' and brackets.
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor), Color)
            FunctionStyle2.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor), Color)
            FunctionStyle2.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Basic_FontStyle.ToString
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
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor), Color)
            StringStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor), Color)
            StringStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Strings_FontStyle.ToString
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
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor), Color)
            CommentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor), Color)
            CommentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Comments_FontStyle.ToString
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
            ' The Output settings configure OutPutStyle, which TextChanged applies to text
            ' beginning with ">".
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor), Color)
            OutPutStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor), Color)
            OutPutStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Output_FontStyle.ToString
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
            ' The editor's own background and default text colour come last, so a failure in any
            ' earlier conversion leaves them at their current values.
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor), Color)
            myEditor.BackColor = System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B)
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor), Color)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B)
            myColor = CType(ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor), Color)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Highlight styles shared by the handlers. The brushes and font styles given here hold until
    ''' Load_Editor replaces them from the settings; Load_Editor never touches blueStyle, which
    ''' marks URLs.
    ''' </summary>
    Dim blueStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    Dim CommentStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim OutPutStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim StringStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim FunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim FunctionStyle2 As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim ArgumentStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim UnknownFunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' Ctrl+L empties the editor. F5 echoes the selection at the end and sends it to StreamInput.
    ''' F1 inserts the parameter list of the catalogue command written just left of the caret.
    ''' </summary>
    Private Sub myeditor_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles myEditor.KeyDown
        Try
            ' e.Modifiers must equal Control alone, so Ctrl+Shift+L does not clear. Clearing
            ' raises TextChanged, which after the first load also empties CurrentObject.r.
            If e.KeyCode = Windows.Forms.Keys.L And e.Modifiers = Windows.Forms.Keys.Control Then
                myEditor.Text = ""
            End If
            ' SelectedText is read before GoEnd. StreamInput is then called twice: first with
            ' the selection text and a line break, then with a bare CRLF.
            If e.KeyCode = Windows.Forms.Keys.F5 Then
                Dim mySelectedText As String = myEditor.SelectedText
                ' GoEnd moves the caret to the end of the document, so the echoed selection is
                ' appended there. With an empty selection, only a line break is inserted and sent.
                myEditor.GoEnd()
                myEditor.InsertText(mySelectedText & vbCrLf, True)
                StreamInput(mySelectedText & ControlChars.NewLine)
                StreamInput(vbCrLf)
            ElseIf e.KeyCode = Windows.Forms.Keys.F1 Then
                Dim myText As String = ""
                ' Selection.Start gives a 0-based line and character column. The scan below treats
                ' the column as the count of characters before the caret.
                Dim current_Line As Integer = myEditor.Selection.Start.iLine
                Dim current_ColumnNumber As Integer = myEditor.Selection.Start.iChar
                Dim current_Line_Content As String = myEditor.GetLineText(current_Line).ToString
                Dim myLastCar As String
                Dim myStart As Integer = 0
                Dim continuecollect As Boolean = False
                ' Walks left from the character just before the caret until one of the listed
                ' delimiters. myStart ends as the 1-based column of the word's first character, or
                ' stays 0 when the caret is at column 0 or right after a delimiter. "." and "<"
                ' are not delimiters, so "read.csv" is one word, and in "x<-mean" the scan stops
                ' at "-".
                For n As Integer = current_ColumnNumber To 1 Step -1
                    myLastCar = current_Line_Content.Substring(n - 1, 1)
                    continuecollect = False
                    Select Case myLastCar
                        Case " "
                            continuecollect = True
                        Case "="
                            continuecollect = True
                        Case "("
                            continuecollect = True
                        Case ")"
                            continuecollect = True
                        Case ","
                            continuecollect = True
                        Case "+"
                            continuecollect = True
                        Case "-"
                            continuecollect = True
                        Case "/"
                            continuecollect = True
                        Case "*"
                            continuecollect = True
                        Case "["
                            continuecollect = True
                        Case "]"
                            continuecollect = True
                        Case "{"
                            continuecollect = True
                        Case "}"
                            continuecollect = True
                        Case "#"
                            continuecollect = True
                        Case "|"
                            continuecollect = True
                        Case "\"
                            continuecollect = True
                        Case "~"
                            continuecollect = True
                        Case "^"
                            continuecollect = True
                    End Select
                    If continuecollect = False Then
                        myStart = n
                    Else
                        Exit For
                    End If
                Next
                If myStart > 0 Then
                    ' For "x <- mean" with the caret at column 9, just after "mean", the scan
                    ' stops at the space at index 4, so myStart = 6 and the length is 9 - 6 + 1 =
                    ' 4, giving "mean". Only text left of the caret counts, so a caret inside a
                    ' word takes just its left part.
                    myText = current_Line_Content.Substring(myStart - 1, (current_ColumnNumber - myStart) + 1)
                End If
                Dim myFunctions As New List(Of R_Functions)
                ' Collects every catalogue row whose Command equals the word exactly, with case.
                For i As Integer = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(i).Command = myText Then
                        myFunctions.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, Nothing))
                    End If
                Next
                ' When the command appears under several libraries, only the first row found
                ' supplies the inserted text. Its Parameters go in at the caret, so F1 after "ls"
                ' inserts "()" for a row whose field was NA.
                If myFunctions.Count > 0 Then
                    myEditor.InsertText(myFunctions(0).Parameters)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on every edit, including the assignment made at first load.
    ''' </summary>
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged
        ' After the first load, every edit is copied to the object. This statement sits outside
        ' the Try, so an exception here is not caught by this handler.
        If FirstLoad = False Then
            CurrentObject.r = myEditor.Text
        End If

        Try
            If IsSyntaxHighlithing = True Then
                ' Only the changed range is refolded, cleared and restyled. Folding pairs "{" with
                ' "}", and the patterns below are applied in this order to the same range.
                e.ChangedRange.ClearFoldingMarkers()
                e.ChangedRange.SetFoldingMarkers("{", "}")
                e.ChangedRange.ClearStyle()
                ' Comments run from "#" to line end; Multiline lets "$" match at each line end
                ' inside the searched text.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", Text.RegularExpressions.RegexOptions.Multiline)
                ' Without Multiline, "^" anchors only at the start of the text being searched, and
                ' Singleline lets "." run across line breaks.
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", Text.RegularExpressions.RegexOptions.Singleline)
                ' A string is the shortest run between two double quotes; single-quoted text is
                ' not given StringStyle.
                e.ChangedRange.SetStyle(StringStyle, Chr(34) & "(.*?)" & Chr(34), Text.RegularExpressions.RegexOptions.Singleline)
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", Text.RegularExpressions.RegexOptions.Singleline)
                ' Marks a name directly followed by "(", with up to two dotted prefixes. The
                ' three-part alternative comes first, so "a.b.c(" is taken whole, and the match
                ' includes the "(". Since \w covers digits and underscore, "f_2(" matches, while
                ' "mean (" with a space does not.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", Text.RegularExpressions.RegexOptions.Singleline)
                ' Same shape for a name directly followed by "=", which marks named arguments:
                ' "na.rm=TRUE" marks "na.rm=", but "na.rm = TRUE" is not marked.
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", Text.RegularExpressions.RegexOptions.Singleline)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs after typing pauses and only re-marks URLs: blueStyle is removed from the changed range
    ''' and set again on text matching an http, https or ftp address.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChangedDelayed
        Try
            If IsSyntaxHighlithing = True Then
                e.ChangedRange.ClearStyle(blueStyle)
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the hover tooltip for an R command. It finds the word around the hovered place with
    ''' the same delimiters as F1, but scans both left and right, then looks the word up by Command
    ''' in R_Func.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded(sender As Object, e As ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If IsTooltip = True Then
                ' The hovered word is the default title, so a word not in the catalogue still gets
                ' a title but no text from this handler.
                e.ToolTipTitle = e.HoveredWord
                Dim myLine As Integer = e.Place.iLine
                Dim current_ColumnNumber As Integer = e.Place.iChar
                Dim currentLine As String = myEditor.GetLine(myLine).Text.ToString
                Dim myLastCar As String
                Dim myStart As Integer = current_ColumnNumber + 1
                Dim myEnd As Integer = -1
                Dim continuecollect As Boolean = False
                ' Walks left from the hovered column, and myStart ends at the 1-based column of
                ' the word's first character. If the hover is at column 0, or the character just
                ' before it is a delimiter, myStart stays current_ColumnNumber + 1, the hovered
                ' character itself.
                For n As Integer = current_ColumnNumber To 1 Step -1
                    myLastCar = currentLine.Substring(n - 1, 1)
                    continuecollect = False
                    Select Case myLastCar
                        Case " "
                            continuecollect = True
                        Case "="
                            continuecollect = True
                        Case "("
                            continuecollect = True
                        Case ")"
                            continuecollect = True
                        Case ","
                            continuecollect = True
                        Case "+"
                            continuecollect = True
                        Case "-"
                            continuecollect = True
                        Case "/"
                            continuecollect = True
                        Case "*"
                            continuecollect = True
                        Case "["
                            continuecollect = True
                        Case "]"
                            continuecollect = True
                        Case "{"
                            continuecollect = True
                        Case "}"
                            continuecollect = True
                        Case "#"
                            continuecollect = True
                        Case "|"
                            continuecollect = True
                        Case "\"
                            continuecollect = True
                        Case "~"
                            continuecollect = True
                        Case "^"
                            continuecollect = True
                    End Select
                    If continuecollect = False Then
                        myStart = n
                    Else
                        Exit For
                    End If
                Next
                continuecollect = False
                ' Walks right from the hovered character. myEnd ends as the 0-based index of the
                ' word's last character, or stays -1 when the hovered character is itself a
                ' delimiter.
                For n As Integer = current_ColumnNumber To currentLine.Length - 1
                    myLastCar = currentLine.Substring(n, 1)
                    continuecollect = False
                    Select Case myLastCar
                        Case " "
                            continuecollect = True
                        Case "="
                            continuecollect = True
                        Case "("
                            continuecollect = True
                        Case ")"
                            continuecollect = True
                        Case ","
                            continuecollect = True
                        Case "+"
                            continuecollect = True
                        Case "-"
                            continuecollect = True
                        Case "/"
                            continuecollect = True
                        Case "*"
                            continuecollect = True
                        Case "["
                            continuecollect = True
                        Case "]"
                            continuecollect = True
                        Case "{"
                            continuecollect = True
                        Case "}"
                            continuecollect = True
                        Case "#"
                            continuecollect = True
                        Case "|"
                            continuecollect = True
                        Case "\"
                            continuecollect = True
                        Case "~"
                            continuecollect = True
                        Case "^"
                            continuecollect = True
                    End Select
                    If continuecollect = False Then
                        myEnd = n
                    Else
                        Exit For
                    End If
                Next
                ' myStart is at least 1 from its start value, so this test turns on myEnd. For "y
                ' <- mean(x)" hovered at column 6, myStart = 6 and myEnd = 8, so Substring(5, 8 -
                ' 6 + 2) gives "mean".
                If myStart > -1 And myEnd > -1 Then
                    Dim myFunctionName As String = currentLine.Substring(myStart - 1, (myEnd - myStart) + 2)
                    ' The loop does not stop at a match, so when several rows share the Command,
                    ' the last one found supplies the tooltip. The text shows the package, the
                    ' description, a blank line, then the command with its parameters.
                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = myFunctionName Then
                            e.ToolTipTitle = myFunctionName
                            e.ToolTipText = "Package: " & My.Application.R_Func(i).Library & vbCrLf & "Description: " & My.Application.R_Func(i).Description & vbCrLf & vbCrLf & My.Application.R_Func(i).Command & My.Application.R_Func(i).Parameters
                        End If
                    Next
                Else
                    e.ToolTipTitle = e.HoveredWord
                    e.ToolTipTitle = e.HoveredWord
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Pairs a display name with a WPF colour; its members read and write only its own two fields.
    ''' </summary>
    Public Class R_Color
        Private m_Name As String
        Private m_Color As Color
        Property Name As String
            Set(value As String)
                m_Name = value
            End Set
            Get
                Return m_Name
            End Get
        End Property
        Property Color As Color
            Set(value As Color)
                m_Color = value
            End Set
            Get
                Return m_Color
            End Get
        End Property
        Sub New(Name As String, Color As Color)
            m_Name = Name
            m_Color = Color
        End Sub
        ''' <summary>
        ''' Builds a new brush from the stored colour on every read, so a changed Color shows the
        ''' next time the property is read.
        ''' </summary>
        ReadOnly Property myBackground As SolidColorBrush
            Get
                myBackground = New SolidColorBrush(m_Color)
            End Get
        End Property
    End Class
End Class
