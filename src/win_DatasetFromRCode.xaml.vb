' Lets the user write R code in a FastColoredTextBox editor and save it as a new named dataset. On
' the first load in a session, a tab-separated function catalog beside the executable is read into
' the shared R_Func list. Load_Editor then builds the shared autocomplete list and copies the
' user's console colour and font settings into the TextStyle fields. TextChanged applies those
' styles as the user types, while the F1 key and the hover tooltip look the word at the cursor up
' in R_Func. Creating a dataset checks the name against existing datasets and plots, wraps the
' editor text in a custom step, runs it in R, and refreshes the dataset display, which closing the
' window also does.
Imports FastColoredTextBoxNS
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Media


Public Class win_DatasetFromRCode
    ''' <summary>
    ''' Guards Load_Editor so the autocomplete menu and styles are built once per window instance,
    ''' even if Loaded is raised again.
    ''' </summary>
    Private FirstLoad As Boolean = True

        ''' <summary>
        ''' Pairs a display name with a WPF Color.
        ''' </summary>
        Public Class R_Color
            Private m_Name As String
            Private m_Color As Color

            Public Property Name() As String
                Get
                    Return m_Name
                End Get
                Set(value As String)
                    m_Name = value
                End Set
            End Property
            Public Property Color() As Color
                Get
                    Return m_Color
                End Get
                Set(value As Color)
                    m_Color = value
                End Set
            End Property

            Sub New(Name As String, Color As Color)
                m_Name = Name
                m_Color = Color
            End Sub
            ''' <summary>
            ''' A new brush is built on every read, so two reads never return the same instance.
            ''' </summary>
            Public ReadOnly Property myBackground() As SolidColorBrush
                Get
                    Return New SolidColorBrush(m_Color)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' When False, ToolTipNeeded leaves the tooltip arguments untouched, so FastColoredTextBox
        ''' shows its own default for the hovered word.
        ''' </summary>
        Public IsTooltip As Boolean = True
        ''' <summary>
        ''' When False, neither TextChanged nor TextChangedDelayed touches folding markers or
        ''' styles, so typed text keeps whatever styling it already had.
        ''' </summary>
        Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss, tx_obj, tx_hlp As String

    ''' <summary>
    ''' Marks URLs. It is the only style set in TextChangedDelayed, and only it is cleared there, so
    ''' the styles set in TextChanged survive.
    ''' </summary>
    Dim blueStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' The colours and font styles given to this style and the six after it are defaults only.
    ''' Load_Editor replaces their brushes and font style from the user's settings before any text
    ''' is styled.
    ''' </summary>
    Dim CommentStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim OutPutStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim StringStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim FunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim FunctionStyle2 As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim ArgumentStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim UnknownFunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)

 
    ''' <summary>
    ''' Runs however the window closes, including after Button_Click_1, so the dataset list is
    ''' refreshed on every path out.
    ''' </summary>
    Private Sub win_DatasetFromRCode_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        DisplayDataSets()
    End Sub

    ''' <summary>
    ''' Any exception here is caught and ignored. A failure while reading the catalog can therefore
    ''' also skip Load_Editor for this load.
    ''' </summary>
    Private Sub win_DatasetFromRCode_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' FirstConsoleStart is shared beyond this window. Clearing it after reading means the
            ' catalog is appended to R_Func only once, however many windows open.
            If FirstConsoleStart Then
                ' If the file is absent, R_Func keeps whatever it already holds, and the flag is
                ' still cleared below, so no later load retries.
                If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\fun_All.txt") Then
                    Using sr As New IO.StreamReader(My.Application.Info.DirectoryPath + "\fun_All.txt")
                    ' The first line holds column titles, so it is read and discarded before the
                    ' data rows.
                    sr.ReadLine() 'skips the header
                    Do
                        Dim lineOutput = sr.ReadLine()
                        If lineOutput Is Nothing Then Exit Do
                        ' Each row is tab-separated with at least five cells: command, package,
                        ' parameters, then the fourth and fifth constructor values in swapped
                        ' order. A shorter row is skipped.
                        Dim Subs As String() = lineOutput.Split(vbTab)
                        If Subs.Length < 5 Then Continue Do
                        ' A missing parameter list becomes "()". Command plus parameters then
                        ' still reads like a call, for example "ls" followed by "()" gives "ls()".
                        If Subs(2) = "NA" Then Subs(2) = "()"
                        If Subs(4) = "NA" Then Subs(4) = ""
                        ' Cell 3 must parse as a Boolean. "NA" becomes "FALSE", while a cell such
                        ' as "yes" fails TryParse and the whole row is dropped.
                        If Subs(3) = "NA" Then Subs(3) = "FALSE"
                        If Not Boolean.TryParse(Subs(3), Nothing) Then Continue Do
                        ' The constructor takes the package before the command, so cells 1 and 0
                        ' are passed in that order. The same order appears in the F1 lookup below.
                        Dim acfun As New R_Functions(Subs(1), Subs(0), Subs(2), Subs(4), Subs(3))
                        My.Application.R_Func.Add(acfun)
                    Loop
                    End Using
                End If
                ' Cleared whether or not the file existed.
                FirstConsoleStart = False
            End If

            If FirstLoad Then
                Load_Editor()
                FirstLoad = False
            End If

           
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any conversion that throws ends the method. The styles after that point keep their defaults,
    ''' and the editor colours stay unchanged.
    ''' </summary>
    Sub Load_Editor()
        Try

        
        myEditor.ShowFoldingLines = True
        ' Works on a local copy of R_Func, so the loop below reads a fixed list.
        Dim myMethods As New List(Of R_Functions)
            myMethods.AddRange(My.Application.R_Func)
        Dim myColor As Color

        ' The shared autocomplete list is filled only while it is empty. A second window reuses
        ' the items built by the first instead of adding duplicates. If R_Func is empty, the list
        ' stays empty and the next window tries again.
        If My.Application.R_Autocomplete.Count = 0 AndAlso myMethods.Count > 0 Then
            For i As Integer = 0 To myMethods.Count - 1
                ' Arguments are the inserted text, image index, menu text, tooltip title and
                ' tooltip body. For a row with command "mean", package "base" and parameters "(x,
                ' ...)", the title is "Package: base" and the body ends with "mean(x, ...)".
                My.Application.R_Autocomplete.Add(New AutocompleteItem(myMethods(i).Command, 0, myMethods(i).Command, "Package: " + myMethods(i).Library + vbCrLf, myMethods(i).Description + vbCrLf + myMethods(i).Command + myMethods(i).Parameters))
            Next
        End If

        ' The menu attaches itself to myEditor and works from the shared item list set on the next
        ' line.
        Dim myacmenu As New AutocompleteMenu(myEditor)
        myacmenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)

        ' One typed character is enough to open the menu, and it appears after 5 milliseconds.
        myacmenu.MinFragmentLength = 1
        myacmenu.AppearInterval = 5

        myacmenu.AutoSize = True
        myacmenu.HoveredColor = System.Drawing.Color.Yellow

        ' The tooltip duration is in milliseconds, so item tooltips stay up for 50 seconds.
        myacmenu.ToolTipDuration = 50000

        'create arguments syntax style
        myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
        ' Settings hold colours as strings, which ColorConverter turns into WPF Colors.
        ' FastColoredTextBox uses System.Drawing, so the four channels are copied across. For
        ' example, "#FF808080" gives A 255, R 128, G 128, B 128.
        ArgumentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
        myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
        ArgumentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))

        ' Font styles are stored as the ToString of a ComboBoxItem, hence the full type-name
        ' prefix. Any other text matches no case and leaves the current FontStyle in place.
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

            'create function syntax style
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
        ' Known-function colours from the settings are copied into FunctionStyle in the same way
        ' as the argument colours.
        FunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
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


        'create unknown function syntax style
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
        ' The unknown-function colours feed UnknownFunctionStyle, which TextChanged applies to any
        ' word followed by an opening parenthesis.
        UnknownFunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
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

        'create Basic function syntax style
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
        ' The Basic settings feed FunctionStyle2, which TextChanged applies to single punctuation
        ' and operator characters.
        FunctionStyle2.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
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


        'create string syntax style
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
        ' String colours are used for text between double quotes.
        StringStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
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

        'create comment syntax style
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)
        ' Comment colours are used from a # sign to the end of its line.
        CommentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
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

        'create output syntax style
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)
        ' Output colours are used for text starting with ">".
        OutPutStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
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

        'background and foreground
        myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            ' The editor's own back and fore colours come from the general console settings, not
            ' from any one syntax category.
            myEditor.BackColor = System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B)
            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B)

            myColor = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub myeditor_KeyDown(sender As Object, e As Forms.KeyEventArgs) Handles myEditor.KeyDown

        Try

            ' Modifiers must equal Control exactly, so Ctrl+Shift+L does not clear the editor.
            If e.KeyCode = Forms.Keys.L And e.Modifiers = Forms.Keys.Control Then
                myEditor.Text = ""
            End If

            ' The selected text is echoed at the end of the editor and then sent to StreamInput,
            ' followed by an extra line break. With nothing selected, only the two line breaks are
            ' sent.
            If e.KeyCode = Forms.Keys.F5 Then
                Dim stSelected As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(stSelected + vbCrLf, True)
                StreamInput(stSelected + vbCrLf)
                StreamInput(vbCrLf)
            ElseIf e.KeyCode = Forms.Keys.F1 Then
            Dim stFunction As String = ""

            ' iChar is the caret's 0-based column, which is also the 1-based index of the
            ' character just left of the caret.
            Dim iLine As Integer = myEditor.Selection.Start.iLine
            Dim iChar As Integer = myEditor.Selection.Start.iChar

            Dim stLineText As String = myEditor.GetLineText(iLine).ToString
            Dim FoundChar As String
            Dim iPosStart As Integer = 0
            Dim found As Boolean = False

            ' Walks left over characters outside the delimiter set. For "x <- mean" with the caret
            ' after "n", iChar is 9. The walk accepts columns 9 down to 6 and stops on the space,
            ' so iPosStart is 6 and the substring is "mean".
            For i As Integer = iChar To 1 Step -1
                FoundChar = stLineText.Substring(i - 1, 1)
                found = False
                Select Case FoundChar
                    Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                    Case Else
                        found = True
                End Select

                If found = False Then Exit For
                iPosStart = i
            Next


            ' iPosStart stays 0 when the caret is at the line start or just after a delimiter.
            ' stFunction is then empty and normally matches no command.
            If iPosStart > 0 Then
                stFunction = stLineText.Substring(iPosStart - 1, iChar - iPosStart + 1)
            End If

            Dim FoundFunction As New List(Of R_Functions)

            ' Every catalog entry with this exact command is collected, but only the first in
            ' R_Func order is used.
            For i As Integer = 0 To My.Application.R_Func.Count - 1
                If My.Application.R_Func(i).Command = stFunction Then
                    FoundFunction.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, False))
                End If
            Next

            If FoundFunction.Count > 0 Then
                ' The parameter text goes in at the caret, so "mean" followed by F1 becomes
                ' "mean(x, ...)" for that catalog row.
                myEditor.InsertText(FoundFunction(0).Parameters)
            End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged
        Try
            If IsSyntaxHighlithing = True Then
                ' Folding markers are rebuilt for the changed range only, so each brace pair can
                ' be collapsed.
                e.ChangedRange.ClearFoldingMarkers()
                e.ChangedRange.SetFoldingMarkers("{", "}")

                e.ChangedRange.ClearStyle()
                ' Multiline lets $ match at each line end, so a comment stops at its own line.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", RegexOptions.Singleline)
                ' The lazy quantifier ends each match at the next quote, so "a" + "b" yields two
                ' separate strings rather than one.
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)
                ' Each alternative is a one-character class, so every listed bracket or operator
                ' is styled on its own.
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
                ' Matches a word, optionally with one or two dotted prefixes, directly followed by
                ' "(". The parenthesis is styled too. The three-part form is tried first, so
                ' "stats.median(" is taken whole.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)
                ' Matches an argument name directly followed by "=". For example, "na.rm=" is
                ' styled as one piece through the two-part alternative.
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' FastColoredTextBox raises this after typing pauses, so the longer URL pattern does not run
    ''' on every keystroke.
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


    Private Sub myeditor_ToolTipNeeded(sender As Object, e As ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If Me.IsTooltip Then
                ' The hovered word is the fallback title. It is replaced only if the word at the
                ' pointer matches a catalog command.
                e.ToolTipTitle = e.HoveredWord
                Dim iLine As Integer = e.Place.iLine
                Dim iChar As Integer = e.Place.iChar

                Dim stLineText As String = myEditor.GetLine(iLine).Text.ToString
                Dim FoundChar As String
                Dim iPosEnd As Integer = -1
                Dim iPosStart As Integer = iChar + 1
                Dim found As Boolean = False

                ' Walks left from the hovered position over characters outside the delimiter set.
                ' iPosStart ends as the 1-based index of the word's first character, or stays
                ' iChar + 1 when iChar is 0 or the word's first character.
                For i As Integer = iChar To 1 Step -1
                    FoundChar = stLineText.Substring(i - 1, 1)
                    found = False
                    Select Case FoundChar
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            found = True
                    End Select

                    If found = False Then Exit For
                    iPosStart = i
                Next

                found = False
            ' Walks right from the 0-based column iChar. iPosEnd ends as the 0-based index of the
            ' word's last character, or stays -1 when that column is a delimiter or past the line
            ' end.
            For i As Integer = iChar To stLineText.Length - 1
                FoundChar = stLineText.Substring(i, 1)
                found = False
                Select Case FoundChar
                    Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                    Case Else
                        found = True
                End Select

                If found = False Then Exit For
                iPosEnd = i
            Next
            Dim stFunction As String
                ' iPosStart never drops below 1, so this test depends on iPosEnd alone.
                If iPosEnd > -1 And iPosStart > -1 Then
                    ' The length spans 0-based start iPosStart - 1 through iPosEnd. For "y <-
                    ' mean(x)" hovered at column 7, iPosStart is 6 and iPosEnd is 8, giving
                    ' Substring(5, 4), which is "mean".
                    stFunction = stLineText.Substring(iPosStart - 1, iPosEnd - iPosStart + 2)
                    ' The loop runs to the end of R_Func, so when a command appears more than
                    ' once, the last entry's package and description are shown.
                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = stFunction Then
                            e.ToolTipTitle = stFunction
                            e.ToolTipText = "Package: " + My.Application.R_Func(i).Library + vbCrLf + "Description: " + My.Application.R_Func(i).Description + vbCrLf + vbCrLf + My.Application.R_Func(i).Command + My.Application.R_Func(i).Parameters
                        End If
                    Next
                Else
                    ' With no word at the pointer, the title stays the hovered word and no tooltip
                    ' text is set.
                    e.ToolTipTitle = e.HoveredWord

                    e.ToolTipTitle = e.HoveredWord
                End If


            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Refreshes and closes without creating anything. The Closed handler then refreshes the
    ''' display again.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        DisplayDataSets()
        Close()
    End Sub

    ''' <summary>
    ''' Creates a dataset from the editor text, named by txt_DatasetName.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            Dim DatasetName As String = txt_DatasetName.Text.ToString

            ' A duplicate name shows an error and selects the name box so it can be retyped.
            ' Nothing is created.
            For Each item In My.Application.lst_DataSets
                If item.Name = DatasetName Then
                    Forms.MessageBox.Show("Your new dataset must have unique name.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    Me.txt_DatasetName.Focus()
                    Me.txt_DatasetName.SelectAll()
                    Exit Sub
                End If
            Next

            ' Plots share the same name space as datasets, so a plot's name is refused too.
            For Each item In My.Application.lst_Plot
                If item.Name = DatasetName Then
                    Forms.MessageBox.Show("Your new dataset must have unique name.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    Me.txt_DatasetName.Focus()
                    Me.txt_DatasetName.SelectAll()
                    Exit Sub
                End If
            Next
        
            ' The dataset joins lst_DataSets before R runs. ExecuteInR only sends the script to R:
            ' an R error shows in the Log panel and dt stays listed, so its step can be fixed and
            ' run again.
            Dim dt As New DataProcClass.DataSet2(DatasetName)
            My.Application.lst_DataSets.Add(dt)
            ' The whole editor text becomes the script of a single custom step, stored in its
            ' dataset field and held in dt.Objects.
            Dim clp As New DataProcClass.custom(dt)
            clp.dataset = myEditor.Text
            dt.Objects.Add(clp)
            dt.ExecuteInR(True)
            ' The display is refreshed here and again by the Closed handler that Close triggers.
            DisplayDataSets()
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

End Class
