' Provides a window around the myEditor2 code editor that adds syntax colouring and function
' autocompletion, and closes itself on a key press. On the first Loaded event it can fill the
' application-wide R_Func list from the tab-separated fun_All.txt, guarded by the shared
' FirstConsoleStart flag. Load_Editor then turns that list into shared autocomplete items and
' copies colours and font styles from the settings into the TextStyle fields. TextChanged applies
' those styles to each edited range through regex rules, and TextChangedDelayed adds link styling
' afterwards. Pressing F11 in the editor sets isApply and closes the window.
Imports FastColoredTextBoxNS
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Forms
Public Class win_TextExtender
    ''' <summary>
    ''' Set to True only by the two key handlers, just before Close, so a key-triggered close can be
    ''' told apart from any other way of closing the window.
    ''' </summary>
    Public isApply As Boolean = False
    Public AppClosing As Boolean = False


    Public Sub New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Keys and KeyEventArgs are the Windows Forms types because the editor is a Windows Forms
    ''' control; the check runs on key release, so holding F11 does not repeat it.
    ''' </summary>
    Private Sub myEditor2_KeyUp(sender As Object, e As KeyEventArgs) Handles myEditor2.KeyUp
        If e.KeyCode = Keys.F11 Then
            isApply = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same set-then-close order as the editor handler, keyed to NumPad4 instead of
    ''' F11.
    ''' </summary>
    Private Sub win_TextExtender_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.NumPad4 Then
            isApply = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Guards Load_Editor so that a second Loaded event does not attach another autocomplete menu
    ''' to the editor or rebuild the styles.
    ''' </summary>
    Public firstLoad As Boolean = True

    ''' <summary>
    ''' Any exception inside the Try ends the handler silently. For example, if reading the file
    ''' throws, FirstConsoleStart stays True and Load_Editor is skipped for this load, so the editor
    ''' keeps the field-initializer styles.
    ''' </summary>
    Private Sub win_TextExtender_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            myEditor2.Focus()

            ' FirstConsoleStart is shared beyond this window, and clearing it after parsing means
            ' the file is read once and later windows reuse the entries already in
            ' My.Application.R_Func.
            If FirstConsoleStart = True Then
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") = True Then
                    Using tStream As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                    ' The first line is read and thrown away as a header.
                    tStream.ReadLine()

                    While True
                        Dim t As String = tStream.ReadLine
                        If t Is Nothing = True Then Exit While
                        ' Tab-separated. A line with fewer than five columns is skipped.
                        Dim b = t.Split(vbTab)
                        If b.Length < 5 Then Continue While
                        ' "NA" cells get defaults: column 2 becomes "()", column 4 becomes empty
                        ' and column 3 becomes "FALSE". A row whose last three cells are all NA
                        ' therefore still yields an entry.
                        If b(2) = "NA" Then b(2) = "()"
                        If b(4) = "NA" Then b(4) = ""
                        If b(3) = "NA" Then b(3) = "FALSE"
                        ' Column 3 must parse as a Boolean ("True" or "False", in any case). A row
                        ' with "yes" there is skipped, which is what keeps the CBool call below
                        ' from throwing.
                        If Not Boolean.TryParse(b(3), Nothing) Then Continue While
                        ' The constructor receives the columns in the order 1, 0, 2, 4, 3, not in
                        ' file order.
                        Dim R_Functions As New R_Functions(b(1), b(0), b(2), b(4), CBool(b(3)))
                        My.Application.R_Func.Add(R_Functions)
                    End While
                    End Using
                End If

                FirstConsoleStart = False
            End If
            If firstLoad = True Then
                Load_Editor()
                firstLoad = False
                myEditor2.Focus()
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs the autocomplete setup first, then the seven style blocks, then the editor colours. The
    ''' first exception, such as a colour string ColorConverter cannot parse, abandons everything
    ''' after it and leaves those styles at their field defaults.
    ''' </summary>
    Sub Load_Editor()
        Try
            ' Syntax 
            Dim Col As System.Windows.Media.Color

            ' The loop below indexes this snapshot rather than R_Func itself, so its count is
            ' fixed before iteration starts.
            Dim copy_list As New List(Of R_Functions)
            copy_list.AddRange(My.Application.R_Func)

            ' Items are built only while the shared R_Autocomplete list is empty, so reopened
            ' windows reuse them. If R_Func was still empty at that moment, nothing is built and a
            ' later call tries again.
            If My.Application.R_Autocomplete.Count = 0 AndAlso copy_list.Count > 0 Then
                For i = 0 To copy_list.Count - 1 Step 1
                    ' Each item inserts and lists the Command, uses "Package: " plus the Library
                    ' as tooltip title, and uses Description, a new line, then Command joined
                    ' directly to Parameters as tooltip text. For example, Command "mean" with the
                    ' NA default "()" shows "mean()".
                    My.Application.R_Autocomplete.Add(New AutocompleteItem(copy_list(i).Command, 0, copy_list(i).Command, "Package: " & copy_list(i).Library & vbNewLine, copy_list(i).Description & vbNewLine & copy_list(i).Command & copy_list(i).Parameters))
                Next
            End If
            ' A fresh menu is bound to myEditor2 on every call; the firstLoad flag limits that to
            ' one per window.
            Dim AutoCompleteMenu1 As New AutocompleteMenu(myEditor2)
            AutoCompleteMenu1.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' The menu can open after a single typed character and checks at a 5 ms interval; the
            ' tooltip duration of 50000 is in milliseconds, so tooltips stay up for 50 seconds.
            AutoCompleteMenu1.MinFragmentLength = 1
            AutoCompleteMenu1.AppearInterval = 5
            AutoCompleteMenu1.AutoSize = True
            AutoCompleteMenu1.HoveredColor = System.Drawing.Color.Yellow
            AutoCompleteMenu1.ToolTipDuration = 50000


            ' Each colour setting is a string parsed by the WPF ColorConverter into a Media.Color,
            ' then rebuilt with its alpha as a System.Drawing.Color for the Windows Forms editor.
            ' For example, "Red" gives A 255, R 255, G 0, B 0.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
            ArgumentStyle.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
            ArgumentStyle.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))

            ' The accepted values are the ToString form of a WPF ComboBoxItem, meaning its type
            ' name, a colon and its content. Any other text matches no Case and leaves the style's
            ' initial FontStyle in place.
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

            ' The known-functions settings feed FunctionStyle, which TextChanged applies to
            ' numeric literals.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
            FunctionStyle.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
            FunctionStyle.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))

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

            ' The unknown-functions settings feed UnknownFunctionStyle, which TextChanged applies
            ' to a name directly followed by an opening parenthesis.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
            UnknownFunctionStyle.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
            UnknownFunctionStyle.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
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

            ' The "Basic" settings feed FunctionStyle2, the style for brackets, operators and
            ' punctuation.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
            FunctionStyle2.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
            FunctionStyle2.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))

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

            ' The strings settings feed StringStyle, used for double-quoted text.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
            StringStyle.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
            StringStyle.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))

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

            ' The comments settings feed CommentStyle, used from "#" to the end of a line.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)

            CommentStyle.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
            CommentStyle.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))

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

            ' The output settings feed OutPutStyle.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)

            OutPutStyle.ForeBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
            OutPutStyle.BackgroundBrush = (New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)))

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

            ' The editor's own background and default text colour come from the general console
            ' colours, so unstyled text uses these.
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            myEditor2.BackColor = System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor2.ForeColor = System.Drawing.Color.FromArgb(Col.A, Col.R, Col.G, Col.B)
            Col = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' These initializers are the defaults until Load_Editor replaces brushes and font styles from
    ''' the settings. blueStyle is never changed by the settings and is used only for links.
    ''' </summary>
    Private blueStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    Private CommentStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private OutPutStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private StringStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private FunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.Aquamarine), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Italic)
    Private FunctionStyle2 As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private ArgumentStyle As TextStyle = New TextStyle((New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92))), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private UnknownFunctionStyle As TextStyle = New TextStyle((New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167))), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)

    ''' <summary>
    ''' Restyles only e.ChangedRange on every edit. The rules run in the order below, and a later
    ''' rule is not limited to text that earlier rules left unmatched.
    ''' </summary>
    Private Sub myEditor2_TextChanged(sender As Object, e As TextChangedEventArgs) Handles myEditor2.TextChanged
        Try
            'change text color
            e.ChangedRange.ClearFoldingMarkers()
            ' Braces become folding markers, so a "{ ... }" block in the edited range can be
            ' collapsed.
            e.ChangedRange.SetFoldingMarkers("{", "}")                                      'allow to collapse brackets block

            ' Removes every style from the range, including the link style, which the delayed
            ' handler puts back.
            e.ChangedRange.ClearStyle()
            ' Multiline makes "$" match at each line end, so in "x <- 1 # note" only "# note" gets
            ' the comment style.
            e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)
            ' The lazy quantifier stops at the next quote, and Singleline lets "." cross line
            ' breaks, so a quote left open can pair with one on a later line of the same range.
            e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)
            ' Each alternative is a one-character class covering brackets, operators and
            ' punctuation. In "mean(a, b)", the "(", "," and ")" get this style.
            e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
            ' Matches an optional sign, an integer or decimal part, and an optional exponent, so
            ' "-1.5e3" is styled whole. The "\b" before the digits stops "2" in "x2" from
            ' matching, because no word boundary falls between "x" and "2".
            e.ChangedRange.SetStyle(FunctionStyle, "[-+]?(?:\b[0-9]+(?:\.[0-9]*)?|\.[0-9]+\b)(?:[eE][-+]?[0-9]+\b)?", RegexOptions.Singleline)


            ' The dotted alternatives come first, so "stats.na.omit(" is styled as one match. The
            ' match includes "(", which therefore carries this style as well as the bracket style.
            e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)
            ' A name, with up to two dotted parts, followed directly by "=" is styled as an
            ' argument. For example, "na.rm=" in "mean(x, na.rm=TRUE)".
            e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Raised by the editor after edits pause rather than on each keystroke. Clearing only
    ''' blueStyle leaves the styles set by TextChanged in place before links are marked again.
    ''' </summary>
    Private Sub myEditor2_TextChangedDelayed(sender As Object, e As TextChangedEventArgs) Handles myEditor2.TextChangedDelayed
        Try
            'clear style of changed range
            e.ChangedRange.ClearStyle(blueStyle)
            'hyperlink style
            e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")
        Catch
        End Try
    End Sub

End Class
