' Runs an R console pane (myEditor) and an R script pane (myEditor2), both FastColoredTextBox
' controls, and passes what the user runs to the R session through StreamInput. On the first load
' in the application, a tab-separated function list is read into the shared My.Application.R_Func.
' That list then feeds the autocomplete menu, both hover tooltips and the F1 argument lookup.
' Load_Editor copies the user's colour and font settings onto the TextStyle fields that the
' TextChanged handlers later apply. Output added through AddText_ gets a "> " prefix, which
' colours it as output and keeps the Enter handler from sending it back. Toolbar and menu commands
' act on ActiveEditor, the pane that last received focus.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports FastColoredTextBoxNS

Public Class RConsole

    ''' <summary>
    ''' Only the two GotFocus handlers set this. It stays Nothing until one pane has been focused,
    ''' so the toolbar commands that use it need a prior focus.
    ''' </summary>
    Dim ActiveEditor As FastColoredTextBox
    ''' <summary>
    ''' Per-instance guard. WPF can raise Loaded more than once, and this flag keeps Load_Editor
    ''' from running again and attaching a second autocomplete menu to the same pane.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    ''' <summary>
    ''' Both ToolTipNeeded handlers check this. When it is False, they set no tooltip title or text.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Gates only the console pane's output and URL styling. The script pane's TextChanged handlers
    ''' do not check it.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True

    ''' <summary>
    ''' These are defaults that Load_Editor overwrites from settings. blueStyle is not read from
    ''' settings and marks URLs in both panes. In the script pane, FunctionStyle is applied to
    ''' numeric literals and FunctionStyle2 to operator and bracket characters.
    ''' </summary>
    Dim blueStyle As TextStyle = New TextStyle(Brushes.Blue, Brushes.Transparent, System.Drawing.FontStyle.Underline)
    Dim CommentStyle As TextStyle = New TextStyle(Brushes.Green, Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim OutPutStyle As TextStyle = New TextStyle(Brushes.Red, Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim StringStyle As TextStyle = New TextStyle(Brushes.Brown, Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim FunctionStyle As TextStyle = New TextStyle(New SolidBrush(Color.Aquamarine), Brushes.Transparent, System.Drawing.FontStyle.Italic)
    Dim FunctionStyle2 As TextStyle = New TextStyle(Brushes.Blue, Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim ArgumentStyle As TextStyle = New TextStyle(New SolidBrush(Color.FromArgb(255, 92, 92, 92)), Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim UnknownFunctionStyle As TextStyle = New TextStyle(New SolidBrush(Color.FromArgb(255, 80, 156, 167)), Brushes.Transparent, System.Drawing.FontStyle.Bold)

#Region " Main Console Commands "

    ''' <summary>
    ''' Stores this instance in the shared ActiveConsole each time it gains focus, as Loaded also
    ''' does. The empty Catch swallows any failure.
    ''' </summary>
    Private Sub RConsole_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        Try
            ActiveConsole = Me
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Fills the shared function list at most once per application run, then sets up this
    ''' instance's editors. Any exception ends the method silently through the empty Catch.
    ''' </summary>
    Private Sub RConsole_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            'R Studio Starting Commands
            ActiveConsole = Me

            'Fillin R Functions list, running only once
            If FirstConsoleStart = True Then
                ' When the list file is missing, R_Func stays empty and the flag below is still
                ' cleared, so no later console tries again. Autocomplete, tooltips and F1 then
                ' find nothing to match.
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                    Using R_List As System.IO.StreamReader = New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                    ' Discards the first line of the file, which is treated as a header.
                    R_List.ReadLine()
                    Do
                        Dim Row As String = R_List.ReadLine
                        If Row Is Nothing Then Exit Do
                        ' Every row needs at least five fields. A shorter row is skipped.
                        Dim Parts As String() = Row.Split(Chr(9))
                        If Parts.Length < 5 Then Continue Do
                        ' Literal NA fields are replaced before use. For example, a row mean,
                        ' base, NA, NA, NA is stored with "()" in column 2, FALSE in column 3 and
                        ' an empty string in column 4.
                        If Parts(2) = "NA" Then Parts(2) = "()"
                        If Parts(4) = "NA" Then Parts(4) = ""
                        If Parts(3) = "NA" Then Parts(3) = "FALSE"
                        ' Boolean.TryParse accepts only true or false in any letter case. A row
                        ' with any other value in column 3, such as 1 or yes, is skipped here, so
                        ' an unconvertible value cannot reach CBool and end the whole load through
                        ' the outer Catch.
                        If Not Boolean.TryParse(Parts(3), Nothing) Then Continue Do
                        ' Column 1 goes to the first constructor argument and column 0 to the
                        ' second, so the file's column order differs from the argument order.
                        Dim ToAdd As New R_Functions(Parts(1), Parts(0), Parts(2), Parts(4), CBool(Parts(3)))
                        My.Application.R_Func.Add(ToAdd)
                    Loop
                    End Using
                End If
                ' Cleared whether or not the file existed, so this shared flag limits loading to
                ' one attempt per run.
                FirstConsoleStart = False

            End If

            ' After setup, focus goes to the script pane. Its GotFocus handler then makes it the
            ' initial ActiveEditor.
            If FirstLoad = True Then
                Load_Editor()
                FirstLoad = False
                myEditor2.Focus()
            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a line at the console's caret through Dispatcher.Invoke, so callers on a non-UI
    ''' thread can use it. For example, AddText_("[1] 2") inserts "&gt; [1] 2" and a newline, which
    ''' the console's TextChanged rule colours with OutPutStyle. The Enter handler does not resend
    ''' such a line.
    ''' </summary>
    Sub AddText_(Text As String) 'add output formating
        Try
            Dispatcher.Invoke(Sub()
                                  myEditor.InsertText("> " & Text & vbNewLine, False)
                              End Sub)
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Configures both panes, builds the shared autocomplete list, and then maps each setting onto
    ''' a TextStyle in a fixed order. If one colour string fails to convert, the Catch ends the
    ''' method and every later style keeps its current value.
    ''' </summary>
    Sub Load_Editor()
        Try
            myEditor.ShowFoldingLines = True
            myEditor2.ShowFoldingLines = True
            ' Edited lines in the script pane get a translucent tint (alpha 59 of 255).
            myEditor2.ChangedLineColor = Color.FromArgb(59, 248, 181, 162)

            Dim R_Func_List As New List(Of R_Functions)
            R_Func_List.AddRange(My.Application.R_Func)
            ' The shared R_Autocomplete is filled only while it is empty, so later consoles reuse
            ' the same items. If R_Func was empty, nothing is added and the next Load_Editor call
            ' tries again.
            If My.Application.R_Autocomplete.Count = 0 AndAlso (R_Func_List.Count > 0) Then
                For i = 0 To R_Func_List.Count - 1
                    ' Each item inserts the command name. Its tooltip title is "Package: " plus
                    ' the library, and its text is the description followed by the command joined
                    ' to its parameters, for example mean followed by "(x, ...)" gives "mean(x,
                    ' ...)".
                    My.Application.R_Autocomplete.Add(New AutocompleteItem(R_Func_List(i).Command, 0, R_Func_List(i).Command, "Package: " & R_Func_List(i).Library & vbNewLine, R_Func_List(i).Description & vbNewLine & R_Func_List(i).Command & R_Func_List(i).Parameters))
                Next
            End If

            ' The menu is bound to the shared item list. MinFragmentLength 1 lets it open after
            ' one typed character, and AppearInterval 5 gives a 5 ms delay before it appears.
            Dim autocompleteMenu2 As New AutocompleteMenu(myEditor2)
            autocompleteMenu2.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            autocompleteMenu2.MinFragmentLength = 1
            autocompleteMenu2.AppearInterval = 5
            autocompleteMenu2.AutoSize = True
            autocompleteMenu2.HoveredColor = Color.Yellow
            autocompleteMenu2.ToolTipDuration = 50000


            ' Each colour setting is parsed by WPF's ColorConverter, which takes named colours or
            ' hex such as #FF0000FF. Its A, R, G and B bytes are then rebuilt as a System.Drawing
            ' colour, because TextStyle paints with GDI+ brushes.
            Dim _colormedia As Windows.Media.Color

            'Interpreter Syntax Changer
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
            ArgumentStyle.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
            ArgumentStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            ' The font setting is matched against the ToString text of a WPF ComboBoxItem whose
            ' content is the style name. Any other text, including a plain "Bold", matches no Case
            ' and leaves the style's FontStyle unchanged.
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

            ' The KnownFunctions settings go to FunctionStyle, which the script pane applies to
            ' numeric literals.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
            FunctionStyle.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
            FunctionStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))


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

            ' UnknownFunctionStyle colours any name written directly before an opening parenthesis
            ' in the script pane.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
            UnknownFunctionStyle.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
            UnknownFunctionStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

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

            ' The Basic settings go to FunctionStyle2, which the script pane applies to operator
            ' and bracket characters.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
            FunctionStyle2.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
            FunctionStyle2.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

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


            ' Quoted strings in the script pane use StringStyle.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
            StringStyle.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
            StringStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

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

            ' CommentStyle covers text from # to the end of the line in the script pane.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)
            CommentStyle.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
            CommentStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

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

            ' OutPutStyle is applied only in the console pane, to text beginning with >.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)
            OutPutStyle.ForeBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
            OutPutStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B))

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


            ' Both panes get the same background and foreground colours from the console settings.
            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            myEditor.BackColor = System.Drawing.Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B)
            myEditor2.BackColor = System.Drawing.Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B)

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B)
            myEditor2.ForeColor = System.Drawing.Color.FromArgb(_colormedia.A, _colormedia.R, _colormedia.G, _colormedia.B)

            _colormedia = Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)

        Catch ex As Exception
        End Try
    End Sub


#Region "Editor behaviour"

    ''' <summary>
    ''' Recomputes brace folding for the changed range and reapplies the highlight rules in a fixed
    ''' order. SetStyle adds a style to every character a pattern matches, so a character hit by two
    ''' rules, such as a digit inside a quoted string, carries both styles.
    ''' </summary>
    Private Sub myEditor2_TextChanged _
    (ByVal sender As Object, ByVal e As TextChangedEventArgs) _
    Handles myEditor2.TextChanged
        Try
            e.ChangedRange.ClearFoldingMarkers()
            e.ChangedRange.SetFoldingMarkers("{", "}") 'allow to collapse brackets block

            e.ChangedRange.ClearStyle()
            ' Multiline lets $ match at each line end, so each comment stops at its own line. A #
            ' inside a quoted string also starts a comment match.
            e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)


            ' The lazy .*? stops at the next double quote, so "a" + "b" yields two matches rather
            ' than one spanning the +. Singleline lets a string continue across lines within the
            ' range.
            e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)

            ' Each bracket class holds one operator or bracket character. For example, in x[1] <-
            ' f(y), the characters [, ], <, -, ( and ) are coloured.
            e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
            ' Matches numbers with an optional sign, decimal part and exponent: 3, -2.5, .5 and
            ' 1e-3 all match. The \b keeps the 2 in x2 from matching, since no word boundary lies
            ' between x and 2.
            e.ChangedRange.SetStyle(FunctionStyle, "[-+]?(?:\b[0-9]+(?:\.[0-9]*)?|\.[0-9]+\b)(?:[eE][-+]?[0-9]+\b)?", RegexOptions.Singleline)
            ' Matches a name, or two or three dot-joined names, directly followed by (, with the (
            ' included. as.numeric( matches whole, while mean ( with a space does not match.
            e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)
            ' Uses the same name shapes followed by =, so named arguments such as na.rm= get
            ' ArgumentStyle. In x==1, the x= part also matches.
            e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs after typing pauses. Only blueStyle is removed and reapplied, so the other highlight
    ''' styles in the range are left as the TextChanged handler set them.
    ''' </summary>
    Private Sub myEditor2_TextChangedDelayed _
      (ByVal sender As Object, ByVal e As TextChangedEventArgs) _
      Handles myEditor2.TextChangedDelayed
        Try
            e.ChangedRange.ClearStyle(blueStyle)

            e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?") 'url

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes the console pane the target of the toolbar commands and of the Tag checks in
    ''' Save_Click and Oeen_Click.
    ''' </summary>
    Private Sub myEditor_GotFocus _
    (sender As Object, e As EventArgs) Handles myEditor.GotFocus
        ActiveEditor = myEditor
    End Sub

    ''' <summary>
    ''' On Enter, the caret moves to the end and the console's last line is taken as the command. A
    ''' non-empty line not starting with &gt; is streamed without a trailing newline; anything else
    ''' sends a bare newline. For example, typing sum(1:3) streams "sum(1:3)", and a line break is
    ''' then inserted.
    ''' </summary>
    Private Sub myeditor_KeyDown(sender As Object, e As KeyEventArgs) Handles myEditor.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then
                myEditor.GoEnd()
                Dim ToAdd As String = myEditor.GetLineText(myEditor.Range.End.iLine)
                If ToAdd <> "" And ToAdd.StartsWith(">") = False Then
                    StreamInput(ToAdd)
                Else
                    StreamInput(vbNewLine)
                End If

                myEditor.InsertText(vbNewLine, True)
            End If
            ' Ctrl+V passes the clipboard text through RunCode. A multi-line paste is echoed and
            ' streamed at once, while a single line is only placed at the end of the console to
            ' wait for Enter.
            If e.KeyCode = Keys.V And e.Modifiers = Keys.Control Then
                If Clipboard.ContainsText = True Then
                    myEditor.GoEnd()
                    RunCode(Clipboard.GetText)
                    e.Handled = True
                End If
            End If
            'L clears
            If e.KeyCode = Keys.L And e.Modifiers = Keys.Control Then
                ' Ctrl+L clears only the console pane's text. Nothing is sent to R.
                myEditor.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Without Multiline, ^ anchors at the start of the changed range's text, and Singleline lets
    ''' .+ run across line breaks. So when that range begins with &gt;, the whole rest of it gets
    ''' OutPutStyle.
    ''' </summary>
    Private Sub myeditor_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs) _
    Handles myEditor.TextChanged
        Try
            If IsSyntaxHighlithing Then
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", RegexOptions.Singleline)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same URL restyling as the script pane, but skipped while IsSyntaxHighlithing is False.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed _
    (ByVal sender As Object, ByVal e As TextChangedEventArgs) _
    Handles myEditor.TextChangedDelayed
        Try
            If IsSyntaxHighlithing Then
                e.ChangedRange.ClearStyle(blueStyle)
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?") 'url
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the whole word under the mouse by scanning left and right from e.Place.iChar over
    ''' characters outside the delimiter list, then looks it up by Command in R_Func. Because . is
    ''' not a delimiter, read.csv is looked up whole. If several entries share a command, the last
    ''' one sets the text, since the loop does not stop at a match.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded _
    (ByVal sender As Object, ByVal e As ToolTipNeededEventArgs) _
    Handles myEditor.ToolTipNeeded
        Try
            If IsTooltip Then
                e.ToolTipTitle = e.HoveredWord

                Dim Str_Start As Integer = e.Place.iLine
                Dim Char_Start As Integer = e.Place.iChar
                Dim Str_Selected As String = myEditor.GetLine(Str_Start).Text.ToString
                Dim _string As String
                Dim Char_End As Integer = Char_Start + 1
                Dim Output As Integer = -1
                Dim isWordChar As Boolean = False

                ' Walks left while the character before i is not a delimiter. Char_End ends as the
                ' 1-based start of the word, or iChar + 1 if iChar is the word's first character.
                For i As Integer = Char_Start To 1 Step -1
                    _string = Str_Selected.Substring(i - 1, 1)
                    isWordChar = False
                    Select Case _string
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
                            isWordChar = True
                    End Select
                    If Not isWordChar Then
                        Exit For
                    End If
                    Char_End = i
                Next
                isWordChar = False
                ' Scans right, starting at the hovered character itself. Output ends as the
                ' 0-based index of the word's last character, or stays -1 when the hovered
                ' character is a delimiter.
                For i As Integer = Char_Start To Str_Selected.Length - 1 Step 1
                    _string = Str_Selected.Substring(i, 1)
                    isWordChar = False
                    Select Case _string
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
                            isWordChar = True
                    End Select
                    If Not isWordChar Then
                        Exit For
                    End If
                    Output = i
                Next
                If Output > -1 And Char_End > -1 Then
                    ' Worked example: on the line x <- mean(y) hovered at the e (iChar 6), the
                    ' left scan leaves Char_End at 6 and the right scan leaves Output at 8.
                    ' Substring(5, 8 - 6 + 2 = 4) then gives mean.
                    Dim SearchString As String = Str_Selected.Substring(Char_End - 1, Output - Char_End + 2)
                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = SearchString Then
                            e.ToolTipTitle = SearchString

                            e.ToolTipText = "Package: " & My.Application.R_Func(i).Library & vbNewLine & "Description: " & My.Application.R_Func(i).Description _
                                & vbNewLine & vbNewLine & My.Application.R_Func(i).Command _
                                & My.Application.R_Func(i).Parameters
                        End If
                    Next

                Else
                    ' With no word found, the title stays the hovered word and no tooltip text is
                    ' set.
                    e.ToolTipTitle = e.HoveredWord
                    e.ToolTipTitle = e.HoveredWord
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Console Control Bar "


    ''' <summary>
    ''' Clears whichever pane last had focus. This needs ActiveEditor to be set, which only the
    ''' GotFocus handlers do.
    ''' </summary>
    Private Sub Clear_Console_Click(sender As Object, e As RoutedEventArgs)
        ActiveEditor.Text = ""
    End Sub

    Sub fold_Block()
        ' Folds the lines from the selection's start line to its end line in the active pane.
        ActiveEditor.CollapseBlock(ActiveEditor.Selection.Start.iLine, ActiveEditor.Selection.End.iLine)
    End Sub

    Sub add_Bookmark()
        ' Bookmarks are keyed by the line of the selection start. The previous and next commands
        ' below search from that same line.
        ActiveEditor.Bookmarks.Add(ActiveEditor.Selection.Start.iLine)
    End Sub
    Sub remove_Bookmark()
        ActiveEditor.Bookmarks.Remove(ActiveEditor.Selection.Start.iLine)
    End Sub
    Sub prev_Bookmark()
        ActiveEditor.GotoPrevBookmark(ActiveEditor.Selection.Start.iLine)
    End Sub
    Sub next_Bookmark()
        ActiveEditor.GotoNextBookmark(ActiveEditor.Selection.Start.iLine)
    End Sub

    ''' <summary>
    ''' Shows page setup, preview and print dialogs before printing the active pane with line
    ''' numbers. The footer is today's date converted to text.
    ''' </summary>
    Sub print()
        Try
            Dim Settings As PrintDialogSettings = New PrintDialogSettings()
            Settings.IncludeLineNumbers = True
            Settings.ShowPageSetupDialog = True
            Settings.ShowPrintPreviewDialog = True
            Settings.ShowPrintDialog = True
            Settings.Title = "Norvetix R Code"
            Settings.Header = "R code from Norvetix software (software.example)"
            Settings.Footer = Today
            ActiveEditor.Print(Settings)
        Catch ex As Exception
        End Try
    End Sub

    Sub goToLine()
        ActiveEditor.ShowGoToDialog()
    End Sub
    Sub Undo()
        ActiveEditor.Undo()
    End Sub
    Sub Redo()
        ActiveEditor.Redo()
    End Sub

    Private Sub OutputWidth_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim readOut As String
            ' TryParse leaves read at 0 for non-numeric input, which falls into the warning.
            ' Values from 10 to 9999 are sent as an R option; for example, 120 sends
            ' options(width=120) and a newline.
            readOut = InputBox("Type value of number of columns used in console output print. Predefined value is 80.", "Console Output Width", "80")
            Dim read As Integer
            Integer.TryParse(readOut, read)
            If read >= 10 And read < 10000 Then
                StreamInput("options(width=" & read & ")" & vbNewLine)
            Else
                System.Windows.Forms.MessageBox.Show("Defined value is out of the valid range.", "Output Width", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Code Runner Methods "
    ''' <summary>
    ''' Code containing a carriage return is treated as a block: it is echoed on its own lines and
    ''' streamed as is. Single-line code, including text broken only by line feeds, is placed at the
    ''' end of the console without being streamed, and it runs when Enter sends the last line. Empty
    ''' code does nothing.
    ''' </summary>
    Sub RunCode(Code As String)
        If Code <> "" Then
            Try
                If Code.Split(Chr(13)).Length > 1 Then
                    myEditor.GoEnd()
                    myEditor.InsertText(vbNewLine & Code & vbNewLine, True)
                    myEditor.GoEnd()
                    StreamInput(Code)
                Else
                    myEditor.GoEnd()
                    myEditor.InsertText(Code, True)
                    myEditor.GoEnd()
                End If
                ' Focus moves to this control and then to the console pane, whose GotFocus handler
                ' makes it ActiveEditor.
                Me.Focus()
                myEditor.Focus()
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sends two R calls, each followed by an extra blank line. Both functions are called by name,
    ''' so they must already exist in the R session to produce output.
    ''' </summary>
    Sub GetBrowser()
        Try
            StreamInput("ls.objects()" & vbNewLine)
            StreamInput(vbNewLine)
            StreamInput("ls.usedPackages()" & vbNewLine)
            StreamInput(vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Sub GetHelp()
        Try
            ' Starts R's dynamic help server, then calls fstr_Port, which must already exist in
            ' the session.
            StreamInput("tools::startDynamicHelp()" & vbNewLine)
            StreamInput(vbNewLine)
            StreamInput("fstr_Port()" & vbNewLine)
            StreamInput(vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

#Region " Package Manipulation Menu "

    Private Sub mn_LoadPackage_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Wrapping the code in local() keeps pkg out of the global workspace. select.list
            ' shows installed packages in a graphical list, and nchar(pkg) skips library() when
            ' the list is cancelled and returns an empty string.
            StreamInput("local({pkg <- select.list(sort(.packages(all.available = TRUE)),graphics=TRUE)" & vbNewLine _
                        & "if(nchar(pkg)) library(pkg, character.only=TRUE)})" & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mn_SetCrannMirror_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' This and the following menu handlers only send a call. The dialogs that appear come
            ' from R itself.
            StreamInput("chooseCRANmirror()" & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mn_SelectRepositiories_Click(sender As Object, e As RoutedEventArgs)
        Try
            StreamInput("setRepositories()" & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mn_InstallPackage_Click(sender As Object, e As RoutedEventArgs)
        Try
            StreamInput("utils:::menuInstallPkgs()" & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mn_InstallFromZip_Click(sender As Object, e As RoutedEventArgs)
        Try
            StreamInput("utils:::menuInstallLocal()" & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mn_UpdatePackage_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' ask='graphics' has R ask about each update in a dialog, and checkBuilt=TRUE also
            ' updates packages built under an older R version.
            StreamInput("update.packages(ask='graphics',checkBuilt=TRUE)" & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Code Editor "

    'Lets Create Code Editor
    Private Sub myEditor2_GotFocus(sender As Object, e As EventArgs) Handles myEditor2.GotFocus
        ' Makes the script pane the target of the toolbar commands and of the Tag checks in
        ' Save_Click and Oeen_Click.
        ActiveEditor = myEditor2
    End Sub

    Private Sub myEditor2_KeyDown(sender As Object, e As KeyEventArgs) Handles myEditor2.KeyDown
        Try
            If e.KeyCode = Keys.L And e.Modifiers = Keys.Control Then
                myEditor2.Text = ""
            End If
            ' F5 echoes code into the console and streams it, followed by an extra blank line. It
            ' sends the selection if there is one, otherwise the whole line holding the selection
            ' start.
            If e.KeyCode = Keys.F5 Then
                'Send Selected Text to Run
                If myEditor2.SelectedText.ToString.Length > 0 Then
                    myEditor.GoEnd()
                    myEditor.InsertText(myEditor2.SelectedText.ToString & vbNewLine, True)
                    StreamInput(myEditor2.SelectedText.ToString & vbNewLine)
                    StreamInput(vbNewLine)
                Else
                    myEditor.GoEnd()
                    myEditor.InsertText(myEditor2.GetLineText(myEditor2.Selection.Bounds.iStartLine) & vbNewLine)
                    StreamInput(myEditor2.GetLineText(myEditor2.Selection.Bounds.iStartLine) & vbNewLine)
                    StreamInput(vbNewLine)
                End If

            ElseIf e.KeyCode = Keys.F1 Then
                'Search for Help
                Dim SearchString As String = ""
                Dim Line_Selected As Integer = myEditor2.Selection.Start.iLine
                Dim Char_Selected As Integer = ((myEditor2.Selection.Start.iChar))
                Dim str_Selected As String = myEditor2.GetLineText(Line_Selected).ToString
                Dim _string As String
                Dim Char_Start As Integer = 0
                Dim isWordChar As Boolean = False
                ' Only characters left of the caret are scanned. With the caret in the middle of
                ' mean after me, the search is for me.
                For i As Integer = Char_Selected To 1 Step -1
                    _string = str_Selected.Substring(i - 1, 1)
                    isWordChar = False
                    Select Case _string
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
                            isWordChar = True
                    End Select
                    If Not isWordChar Then
                        Exit For
                    End If
                    Char_Start = i
                Next
                ' Example: for the line mean with the caret after n (iChar 4), the scan leaves
                ' Char_Start at 1, and Substring(0, 4 - 1 + 1 = 4) gives mean. A caret at column 0
                ' or just after a delimiter leaves Char_Start at 0, and SearchString stays empty.
                If Char_Start > 0 Then
                    SearchString = str_Selected.Substring(Char_Start - 1, Char_Selected - Char_Start + 1)
                End If
                Dim Found As New List(Of R_Functions)
                For i = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(i).Command = SearchString Then
                        Found.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, False))
                    End If
                Next
                ' Only the first match's Parameters are inserted at the caret. For example, (x,
                ' ...) is typed after mean.
                If Found.Count > 0 Then
                    myEditor2.InsertText(Found(0).Parameters)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub myEditor2_ToolTipNeeded _
    (ByVal sender As Object, ByVal e As ToolTipNeededEventArgs) _
    Handles myEditor2.ToolTipNeeded
        ' Same word scan and R_Func lookup as the console pane's tooltip handler, applied to the
        ' script pane's line.
        Try
            If IsTooltip Then
                e.ToolTipTitle = e.HoveredWord

                Dim Str_Start As Integer = e.Place.iLine
                Dim Char_Start As Integer = e.Place.iChar
                Dim Str_Selected As String = myEditor2.GetLine(Str_Start).Text.ToString
                Dim _string As String
                Dim Char_End As Integer = Char_Start + 1
                Dim Output As Integer = -1
                Dim isWordChar As Boolean = False

                For i As Integer = Char_Start To 1 Step -1
                    _string = Str_Selected.Substring(i - 1, 1)
                    isWordChar = False
                    Select Case _string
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
                            isWordChar = True
                    End Select
                    If Not isWordChar Then
                        Exit For
                    End If
                    Char_End = i
                Next
                isWordChar = False
                For i As Integer = Char_Start To Str_Selected.Length - 1 Step 1
                    _string = Str_Selected.Substring(i, 1)
                    isWordChar = False
                    Select Case _string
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
                            isWordChar = True
                    End Select
                    If Not isWordChar Then
                        Exit For
                    End If
                    Output = i
                Next
                If Output > -1 And Char_End > -1 Then
                    ' Same arithmetic as the console pane: Char_End is the 1-based first character
                    ' and Output is the 0-based last, so the length is Output - Char_End + 2.
                    Dim SearchString As String = Str_Selected.Substring(Char_End - 1, Output - Char_End + 2)
                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = SearchString Then
                            e.ToolTipTitle = SearchString

                            e.ToolTipText = "Package: " & My.Application.R_Func(i).Library & vbNewLine & "Description: " & My.Application.R_Func(i).Description _
                                & vbNewLine & vbNewLine & My.Application.R_Func(i).Command _
                                & My.Application.R_Func(i).Parameters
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
    ''' Streams only the current selection, with no fallback to the caret line as F5 has. An empty
    ''' selection sends only line breaks.
    ''' </summary>
    Private Sub Run_code_Click(sender As Object, e As RoutedEventArgs)
        Try
            myEditor.GoEnd()
            myEditor.InsertText(myEditor2.SelectedText.ToString & vbNewLine, True)
            StreamInput(myEditor2.SelectedText.ToString & vbNewLine)
            StreamInput(vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Save_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' When the focused pane's Tag is "editor", the script pane's text is written to a .R
            ' file. Otherwise, R saves its workspace with save.image.
            If ActiveEditor.Tag = "editor" Then
                'Save Source .R Code
                Try
                    Dim Save_As As New System.Windows.Forms.SaveFileDialog
                    Save_As.Filter = ""
                    Save_As.DefaultExt = ".R"
                    Save_As.CheckPathExists = True
                    Save_As.FileName = "R_script"
                    Save_As.Title = "Save Your Scripts from Code Editor"
                    Save_As.OverwritePrompt = True
                    Save_As.Filter = "R code file (.R)|*.R"
                    If Save_As.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        ' An existing file is deleted before the new one is written, and the
                        ' StreamWriter opens with append set to False.
                        If IO.File.Exists(Save_As.FileName) Then
                            IO.File.Delete(Save_As.FileName) 'Remove File if exists.
                        End If
                        Dim source As New System.IO.StreamWriter(Save_As.FileName, False)
                        source.Write(myEditor2.Text)
                        source.Close()
                    End If
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                End Try

            Else
                Dim Save_As As New System.Windows.Forms.SaveFileDialog
                Save_As.Filter = ""
                Save_As.DefaultExt = ".RData"
                Save_As.CheckPathExists = True
                Save_As.FileName = "R_workspace"
                Save_As.Title = "Save Your Current R Workspace"
                Save_As.OverwritePrompt = True
                Save_As.Filter = "R workspace (.RData)|*.RData"
                If Save_As.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If IO.File.Exists(Save_As.FileName) Then
                        IO.File.Delete(Save_As.FileName) 'Remove File if exists.
                    End If
                    ' Backslashes become forward slashes because R reads \ in a string literal as
                    ' an escape.
                    StreamInput("save.image(file=""" & Save_As.FileName.Replace("\", "/") & """)")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Oeen_Click(sender As Object, e As RoutedEventArgs)
        Try

            ' Mirrors Save_Click. With the script pane focused, a chosen .R file replaces
            ' myEditor2's text; otherwise, the chosen .RData is loaded into the R session, with
            ' slashes converted the same way.
            If ActiveEditor.Tag = "editor" Then
                Dim OpenAs As New System.Windows.Forms.OpenFileDialog
                OpenAs.Filter = ""
                OpenAs.DefaultExt = ".R"
                OpenAs.Filter = "R code file (.R)|*.R"
                OpenAs.Title = "OPpen Your Scripts to Code Editor"
                OpenAs.Multiselect = False
                OpenAs.CheckFileExists = True
                If OpenAs.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim source As New System.IO.StreamReader(OpenAs.FileName)
                    myEditor2.Text = (source.ReadToEnd())
                    source.Close()
                End If
            Else
                Dim OpenAs As New System.Windows.Forms.OpenFileDialog
                OpenAs.Filter = ""
                OpenAs.DefaultExt = ".RData"
                OpenAs.Filter = "R workspace (.RData)|*.RData"
                OpenAs.Title = "Open Your R Workspace"
                OpenAs.Multiselect = False
                OpenAs.CheckFileExists = True
                If OpenAs.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    StreamInput("load(""" & OpenAs.FileName.Replace("\", "/") & """)")
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Hpl_Click(sender As Object, e As RoutedEventArgs)
        ' Of the listed keys, this class handles F5 and F1 in the script pane and Ctrl+V in the
        ' console itself. The rest are not handled in this class.
        System.Windows.Forms.MessageBox.Show("" & _
        "F5 - run R stript" & vbNewLine & _
        "F1 - get function arguments" & vbNewLine & _
        "Left, Right, Up, Down, Home, End, PageUp, PageDown - moves caret" & vbNewLine & _
        "Shift+(Left, Right, Up, Down, Home, End, PageUp, PageDown) - moves caret with selection" & vbNewLine & _
        "Ctrl+F, Ctrl+H - shows Find and Replace dialogs" & vbNewLine & _
        "F3 - find next" & vbNewLine & _
        "Ctrl+G - shows GoTo dialog" & vbNewLine & _
        "Ctrl+(C, V, X) - standard clipboard operations" & vbNewLine & _
        "Ctrl+A - selects all text" & vbNewLine & _
        "Ctrl+Z, Alt+Backspace, Ctrl+R - Undo/Redo opertions" & vbNewLine & _
        "Tab, Shift+Tab - increase/decrease left indent of selected range" & vbNewLine & _
        "Ctrl+Home, Ctrl+End - go to first/last char of the text" & vbNewLine & _
        "Shift+Ctrl+Home, Shift+Ctrl+End - go to first/last char of the text with selection" & vbNewLine & _
        "Ctrl+Left, Ctrl+Right - go word left/right" & vbNewLine & _
        "Shift+Ctrl+Left, Shift+Ctrl+Right - go word left/right with selection" & vbNewLine & _
        "Ctrl+-, Shift+Ctrl+- - backward/forward navigation" & vbNewLine & _
        "Ctrl+U, Shift+Ctrl+U - converts selected text to upper/lower case" & vbNewLine & _
        "Ctrl+Shift+C - inserts/removes comment prefix in selected lines" & vbNewLine & _
        "Ins - switches between Insert Mode and Overwrite Mode" & vbNewLine & _
        "Ctrl+Backspace, Ctrl+Del - remove word left/right" & vbNewLine & _
        "Alt+Mouse, Alt+Shift+(Up, Down, Right, Left) - enables column selection mode" & vbNewLine & _
        "Alt+Up, Alt+Down - moves selected lines up/down" & vbNewLine & _
        "Shift+Del - removes current line" & vbNewLine & _
        "Ctrl+B, Ctrl+Shift-B, Ctrl+N, Ctrl+Shift+N - add, removes and navigates to bookmark" & vbNewLine & _
        "Esc - closes all opened tooltips, menus and hints" & vbNewLine & _
        "Ctrl +Wheel - zooming" & vbNewLine & _
        "Ctrl+M, Ctrl+E - start/stop macro recording, executing of macro" & vbNewLine & _
        "Alt+F [char] - finds nearest [char]" & vbNewLine & _
        "Ctrl+(Up, Down) - scrolls Up/Down" & vbNewLine & _
        "Ctrl+(NumpadPlus, NumpadMinus, 0) - zoom in, zoom out, no zoom", _
                "Hotkeys description", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
    End Sub
#End Region

End Class
