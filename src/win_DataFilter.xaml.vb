' Hosts a code editor where the user writes an R filter expression for a plot's data, and reports
' back through isApply and GetFilter once the window closes. On load it fills the R_Func list held
' on My.Application from the tab-separated fun_All.txt beside the executable and from the columns
' of ObjData. Load_Editor then turns that list into autocomplete entries and copies the console
' colour settings into the highlighting styles. Editor events reuse the same list: F1 inserts a
' command's parameter text, hovering shows its package and description, and every edit restyles
' the changed range. Enter in the Data tree inserts column names or filter templates containing
' the _Col_ placeholder, and closing the window empties R_Func and R_Autocomplete again.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports FastColoredTextBoxNS

Public Class win_DataFilter
    ''' <summary>
    ''' Late-bound, so Loaded can read its DataFilter member without knowing the type. If that read
    ''' throws, the Catch in Loaded swallows it and Load_Editor never runs, leaving autocomplete and
    ''' the settings colours unset.
    ''' </summary>
    Public ObjPlot As Object
    ''' <summary>
    ''' Its Columns feed both the tr_Data tree items and extra R_Func entries. When it is Nothing,
    ''' Loaded adds neither and leaves FirstConsoleStart untouched.
    ''' </summary>
    Public ObjData As DataProcClass.DataSet2
    ''' <summary>
    ''' Only btn_Apply sets this, so Cancel, the title-bar close or any other close leaves it False.
    ''' A caller reads it after the window closes to decide whether GetFilter's text should be used.
    ''' </summary>
    Public isApply As Boolean = False
    ''' <summary>
    ''' Limits the editor-text and Load_Editor step of Loaded to the first Loaded event of this
    ''' instance. The file read and the column additions before it are not guarded and run on every
    ''' Loaded.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Dim fnc As String = ""
    ''' <summary>
    ''' Read on each ToolTipNeeded event; when False the handler leaves the event arguments as the
    ''' editor supplied them.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Read by both text-changed handlers. When False, no folding or styles are applied to new
    ''' edits, and styling already applied stays.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss As String
    Public tx_obj As String
    Public tx_hlp As String
    ''' <summary>
    ''' Used only by the delayed text-changed handler to underline URLs; Load_Editor does not touch
    ''' it, so its colours stay as constructed here.
    ''' </summary>
    Private blueStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' This style and the six below start with these constructor values, and Load_Editor overwrites
    ''' their brushes and font style from the console syntax settings. Because that work sits in one
    ''' Try, a setting that fails to convert leaves this and every later style at its defaults.
    ''' </summary>
    Private CommentStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' TextChanged applies this style to the _Col_A_, _Col_B_ and _Col_ placeholders that the tree
    ''' templates insert, so they stand out in the filter text.
    ''' </summary>
    Private OutPutStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Coral, System.Drawing.FontStyle.Regular)
    Private StringStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' Applied by TextChanged to numeric literals and coloured from the KnownFunctions settings.
    ''' </summary>
    Private FunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    ''' <summary>
    ''' Applied to brackets and operator characters and coloured from the Basic settings.
    ''' </summary>
    Private FunctionStyle2 As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    ''' <summary>
    ''' Applied to a name directly followed by "=" and coloured from the Arguments settings.
    ''' </summary>
    Private ArgumentStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' Applied to a name directly followed by "(" and coloured from the UnKnownFunctions settings.
    ''' </summary>
    Private UnknownFunctionStyle As TextStyle = New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' Returns the editor text exactly as typed, including any _Col_ placeholders left from the
    ''' templates; nothing is checked here.
    ''' </summary>
    Public Function GetFilter() As String
        Return myEditor.Text
    End Function
    Private Sub btn_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub
    Private Sub btn_Apply_Click(sender As Object, e As RoutedEventArgs) Handles btn_Apply.Click
        ' Set before Close so the flag is already True when the caller regains control after the
        ' window closes.
        Me.isApply = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Empties the lists on My.Application that Loaded and Load_Editor filled, so the column
    ''' entries added for this dataset are not left in R_Func or R_Autocomplete after the window is
    ''' gone.
    ''' </summary>
    Private Sub win_DataFilter_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        My.Application.R_Func.Clear()
        My.Application.R_Autocomplete.Clear()
    End Sub
    Private Sub win_DataFilter_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' R_Func lives on My.Application, so it is cleared before refilling; otherwise each
            ' Loaded would append a second copy of every command.
            My.Application.R_Func.Clear()
            ' The function list is optional. Without fun_All.txt in the executable's directory,
            ' R_Func holds only the dataset column entries.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                Using sr As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                ' Discards the first line as a header row before the record loop starts.
                sr.ReadLine()
                Do While True
                    Dim data As String = sr.ReadLine
                    If data Is Nothing Then Exit Do
                    ' Fields are tab-separated: 0 command, 1 package, 2 parameters, 3 the fifth
                    ' constructor value, 4 description. A line with fewer than five fields is
                    ' skipped.
                    Dim res() As String = data.Split(vbTab)
                    ' Split keeps empty fields, so a line needs at least four tabs to pass; fields
                    ' after the fifth are ignored.
                    If res.Length < 5 Then Continue Do
                    ' Missing values are written NA in the file. Parameters become "()" so F1 and
                    ' tooltips still show, for example, "mean()", and the description becomes
                    ' empty.
                    If res(2) = "NA" Then res(2) = "()"
                    If res(4) = "NA" Then res(4) = ""
                    If res(3) = "NA" Then res(3) = "FALSE"
                    ' Boolean.TryParse ignores case, so "FALSE" or "true" pass, while a field such
                    ' as "1" or "yes" makes the whole line be skipped.
                    If Not Boolean.TryParse(res(3), Nothing) Then Continue Do
                    ' The constructor takes package before command, so fields 1 and 0 are swapped
                    ' here; the column entries below and the F1 handler use the same argument
                    ' order.
                    Dim a As New R_Functions(res(1), res(0), res(2), res(4), res(3))
                    My.Application.R_Func.Add(a)
                Loop
                End Using
            End If

            If IsNothing(ObjData) = False Then
                ' Each column becomes a tree item whose Tag is the column name, which
                ' TreeView_KeyUp inserts verbatim on Enter.
                For iii As Integer = 0 To ObjData.Columns.Count - 1
                    Dim a As New TreeViewItem
                    a.Header = ObjData.Columns(iii)
                    a.Tag = ObjData.Columns(iii)
                    ' Also registered as an entry with package "DataSet" and empty parameters, so
                    ' column names autocomplete and show "DataSet Column Name" when hovered.
                    Dim b As New R_Functions("DataSet", ObjData.Columns(iii), "", "DataSet Column Name", False)
                    My.Application.R_Func.Add(b)
                    tr_Data.Items.Add(a)
                Next
                ' Set only when ObjData is present, after every column has been registered.
                Functions.FirstConsoleStart = True
            End If

            ' Load_Editor must run after R_Func is complete, because it copies that list into the
            ' autocomplete items; calling it earlier would leave out the file commands or the
            ' columns.
            If FirstLoad = True Then
                myEditor.Text = ObjPlot.DataFilter

                Load_Editor()

                FirstLoad = False
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds R_Autocomplete from R_Func, attaches a new autocomplete menu to myEditor, and
    ''' copies each console syntax setting into the matching TextStyle and the editor's own colours.
    ''' Settings are parsed with WPF's ColorConverter and rebuilt as System.Drawing colours because
    ''' the editor takes WinForms brushes. Any exception silently stops the remaining steps.
    ''' </summary>
    Public Sub Load_Editor()
        Try

            myEditor.ShowFoldingLines = (True)
            ' Works on a copy of the R_Func references, so the loop below iterates a local list.
            Dim ls As New List(Of R_Functions)
            ls.AddRange(My.Application.R_Func)

            ' Cleared first so repeated calls do not duplicate entries.
            My.Application.R_Autocomplete.Clear()
            If ls.Count > 0 Then
                For i As Integer = 0 To ls.Count - 1
                    ' Arguments are text, image index, menu text, tooltip title and tooltip text.
                    ' For a command "mean" with parameters "(x, ...)", the title is "Package: "
                    ' plus the library, and the text is the description followed by "mean(x,
                    ' ...)".
                    My.Application.R_Autocomplete.Add(New AutocompleteItem(ls(i).Command, 0, ls(i).Command, "Package: " & ls(i).Library & vbCrLf, ls(i).Description & vbCrLf & ls(i).Command & ls(i).Parameters))
                Next

            End If

            ' A fresh menu is created and bound to myEditor on every call.
            Dim AutocompleteMenu1 As New AutocompleteMenu(myEditor)

            AutocompleteMenu1.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' A single typed character is enough to open the menu, after a 5 ms pause.
            AutocompleteMenu1.MinFragmentLength = 1
            AutocompleteMenu1.AppearInterval = 5
            AutocompleteMenu1.AutoSize = True

            AutocompleteMenu1.HoveredColor = System.Drawing.Color.Yellow

            ' In milliseconds, so an item's tooltip stays up for 50 seconds.
            AutocompleteMenu1.ToolTipDuration = 50000
            Dim c As System.Windows.Media.Color


            ' ConvertFromString accepts forms such as "#FF2B91AF" or a named colour like "Red".
            ' The alpha channel is carried over, so a transparent setting gives a transparent
            ' brush; a string it cannot parse throws into the Catch.
            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor), System.Windows.Media.Color)
            ArgumentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor), System.Windows.Media.Color)
            ArgumentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            ' The stored setting is matched on its ToString text, which for a WPF ComboBoxItem is
            ' the type name, a colon and its content. Any other text leaves the style's current
            ' font style, and the same pattern repeats for each style below.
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

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor), System.Windows.Media.Color)
            FunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor), System.Windows.Media.Color)
            FunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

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

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor), System.Windows.Media.Color)
            UnknownFunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor), System.Windows.Media.Color)
            UnknownFunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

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

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor), System.Windows.Media.Color)
            FunctionStyle2.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor), System.Windows.Media.Color)
            FunctionStyle2.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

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

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor), System.Windows.Media.Color)
            StringStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor), System.Windows.Media.Color)
            StringStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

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

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor), System.Windows.Media.Color)
            CommentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor), System.Windows.Media.Color)
            CommentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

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

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor), System.Windows.Media.Color)
            OutPutStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor), System.Windows.Media.Color)
            OutPutStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))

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

            ' The editor background and default text colour come from the general console
            ' settings, not from any TextStyle.
            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor), System.Windows.Media.Color)
            myEditor.BackColor = System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B)
            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor), System.Windows.Media.Color)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B)
            c = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor), System.Windows.Media.Color)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Ctrl+L clears the editor, F5 echoes the selection and sends it on, and F1 inserts the
    ''' parameter text of the command ending at the caret. Keys are tested by KeyCode with WinForms
    ''' types because the editor raises WinForms key events.
    ''' </summary>
    Private Sub myeditor_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles myEditor.KeyDown
        Try
            ' Modifiers must equal Control exactly, so Ctrl+Shift+L does not clear.
            If e.KeyCode = System.Windows.Forms.Keys.L And e.Modifiers = System.Windows.Forms.Keys.Control Then
                myEditor.Text = ""
            End If

            If e.KeyCode = System.Windows.Forms.Keys.F5 Then

                ' The selected text is appended as a new line at the end of the editor, then
                ' passed to Functions.StreamInput followed by an extra line break. With nothing
                ' selected, only line breaks are sent.
                Dim sel As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(sel & vbCrLf, True)

                Functions.StreamInput(sel & vbCrLf)
                Functions.StreamInput(vbCrLf)

            ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then

                Dim Words As String = ""
                Dim LineStart As Integer = myEditor.Selection.Start.iLine
                Dim ColStart As Integer = myEditor.Selection.Start.iChar
                Dim LineEnd As Integer = LineStart
                Dim ColEnd As Integer = ColStart
                Dim TMP As String = myEditor.GetLineText(LineStart).ToString
                Dim TMPC As String
                Dim TMPI As Integer = 0
                Dim inWord As Boolean = False
                ' Walks left from the caret one character at a time until it meets a delimiter
                ' from the list below. TMPI ends as the 1-based column of the word's first
                ' character, or 0 when the caret is at column 0 or just after a delimiter.
                ' Characters such as ".", "$" and "<" are not delimiters, so "df$x" counts as one
                ' word.
                For i As Integer = ColStart To 1 Step -1
                    TMPC = TMP.Substring(i - 1, 1)
                    inWord = False
                    Select Case TMPC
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
                            inWord = True
                    End Select
                    If inWord = True Then TMPI = i Else Exit For
                Next

                ' With the line "x = mean" and the caret after "n" (ColStart 8), TMPI ends at 5
                ' and Substring(4, 4) gives "mean". With the caret at "me|an", only "me" is taken.
                If TMPI > 0 Then Words = TMP.Substring(TMPI - 1, ColStart - TMPI + 1)
                ' Only exact command matches are collected, and the first one's Parameters text,
                ' such as "(x, ...)", is inserted at the caret; no match inserts nothing.
                Dim res As New List(Of R_Functions)
                For i As Integer = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(i).Command = Words Then
                        Dim ab As New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, Nothing)
                        res.Add(ab)
                    End If
                Next
                If res.Count > 0 Then
                    Me.myEditor.InsertText(res(0).Parameters)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Restyles only the range the edit changed. Folding markers are rebuilt so a "{" and its
    ''' matching "}" can be folded, every style in the range is cleared, and the patterns below are
    ''' reapplied in order.
    ''' </summary>
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged
        Try
            If IsSyntaxHighlithing = True Then
                e.ChangedRange.ClearFoldingMarkers()
                e.ChangedRange.SetFoldingMarkers("{", "}")
                e.ChangedRange.ClearStyle()

                ' Longer placeholders come first in the alternation, so "_Col_A_" is matched whole
                ' rather than as "_Col_" followed by "A_".
                e.ChangedRange.SetStyle(OutPutStyle, "(_Col_A_|_Col_B_|_Col_)", RegexOptions.Singleline)
                'String highlighting
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)
                'Function highlighting
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
                ' Numbers with an optional sign, decimal part and exponent, such as "-3.5e2", "42"
                ' or ".5".
                e.ChangedRange.SetStyle(FunctionStyle, "[-+]?(?:\b[0-9]+(?:\.[0-9]*)?|\.[0-9]+\b)(?:[eE][-+]?[0-9]+\b)?", RegexOptions.Singleline)
                ' Matches a name plus its opening parenthesis, with up to two dotted prefixes.
                ' "as.Date(" matches the middle alternative because \w excludes ".", and "mean("
                ' matches the last one.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)
                ' Same shape for a name directly followed by "=", such as "format=" in the year
                ' template. "_Col_ ==" is not matched because of the space, but "x==1" styles
                ' "x=".
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs after typing pauses and rescans only the changed range for http, https or ftp URLs,
    ''' underlining them with blueStyle. Only that style is cleared, so the other highlighting
    ''' stays.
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
    ''' Builds a tooltip for the word under the mouse. It finds the word's bounds around e.Place
    ''' using the same delimiter set as F1. If an R_Func command equals that word, it replaces the
    ''' title and sets text showing the package, the description and the command with its
    ''' parameters.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded(sender As Object, e As ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If IsTooltip = True Then
                e.ToolTipTitle = e.HoveredWord

                Dim LineStart As Integer = e.Place.iLine
                Dim ColStart As Integer = e.Place.iChar

                Dim TMP As String = myEditor.GetLine(LineStart).Text.ToString
                Dim TMPC As String
                ' Starts one past the hovered column, so when the character left of the hovered
                ' one is a delimiter, the backward scan ends at once and the word still starts at
                ' the hovered character.
                Dim TMPI As Integer = ColStart + 1
                Dim TMPE As Integer = -1
                Dim inWord As Boolean = False
                Dim Words As String
                'get start
                For i As Integer = ColStart To 1 Step -1
                    TMPC = TMP.Substring(i - 1, 1)
                    inWord = False
                    Select Case TMPC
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
                            inWord = True
                    End Select
                    If inWord = True Then TMPI = i Else Exit For
                Next
                'get end
                inWord = False
                ' Scans right starting at the hovered character itself; TMPE ends as the 0-based
                ' index of the word's last character.
                For i As Integer = ColStart To TMP.Length - 1
                    TMPC = TMP.Substring(i, 1)
                    inWord = False
                    Select Case TMPC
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
                            inWord = True
                    End Select
                    If inWord = True Then TMPE = i Else Exit For
                Next

                ' Both scans must find a word character. Hovering a delimiter leaves TMPE at -1,
                ' and only the hovered word becomes the title.
                If TMPE > -1 And TMPI > -1 Then

                    ' With the line "y = mean(x)" hovered at index 5 (the "e"), TMPI is 5 and TMPE
                    ' is 7, so Substring(4, 4) gives "mean". Hovering the "m" at index 4 leaves
                    ' TMPI at its start value 5 with the same result.
                    Words = TMP.Substring(TMPI - 1, TMPE - TMPI + 2)
                    ' The loop does not stop at a match, so when several entries share the
                    ' command, the last one fills the tooltip.
                    For j As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(j).Command = Words Then

                            e.ToolTipTitle = Words
                            ' Column entries show package "DataSet", description "DataSet Column
                            ' Name" and just the column name, since their parameters are empty.
                            e.ToolTipText = "Package: " & My.Application.R_Func(j).Library & vbCrLf & "Description: " & My.Application.R_Func(j).Description & vbCrLf & vbCrLf & My.Application.R_Func(j).Command & My.Application.R_Func(j).Parameters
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
    ''' On Enter, inserts text for the selected tree item at the editor caret. Known template tags
    ''' expand to R filter expressions using the _Col_ placeholder, and any other non-empty tag is
    ''' inserted as it stands. Focus then returns to the editor.
    ''' </summary>
    Private Sub TreeView_KeyUp(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Enter Then
                ' If the selection is not a TreeViewItem, or there is none, this cast or the Tag
                ' check below throws, and the Catch ends the handler without inserting anything.
                Dim a As TreeViewItem = CType(CType(sender, TreeView).SelectedItem, TreeViewItem)
                If a.Tag <> "" Then
                    If a.Tag = "String_StartsWith" Then
                        ' The string templates leave "value" as literal text to edit. grepl takes
                        ' the pattern first and the column second, while startsWith and endsWith
                        ' take the column first.
                        myEditor.InsertText("startsWith(_Col_, c(""value""))")
                    ElseIf a.Tag = "String_EndsWith" Then
                        myEditor.InsertText("endsWith(_Col_, c(""value""))")
                    ElseIf a.Tag = "String_Contains" Then
                        myEditor.InsertText("grepl(""value""" & "," & "_Col_" & ")")
                    ElseIf a.Tag = "String_Equal" Then
                        myEditor.InsertText("_Col_ ==" & " c(""value"")")
                        'Numerical
                    ElseIf a.Tag = "Date_Range" Then
                        ' Date templates parse with the day-month-year format '%d-%m-%Y', so dates
                        ' are written like '31-12-2010'. The Years, Months and Weeks forms compare
                        ' formatted text, so "%m" gives "01" for January.
                        myEditor.InsertText("_Col_ > (as.Date('01-01-2010','%d-%m-%Y')) & _Col_ < (as.Date('31-12-2010','%d-%m-%Y'))")
                    ElseIf a.Tag = "Date_DateFrom" Then
                        myEditor.InsertText("_Col_ >= (as.Date('01-01-2010','%d-%m-%Y'))")
                    ElseIf a.Tag = "Date_Years" Then
                        myEditor.InsertText("strftime(as.Date(_Col_,'%d-%m-%Y'),format=""%Y"") %in% c(""2012"", ""2013"")")
                    ElseIf a.Tag = "Date_Months" Then
                        myEditor.InsertText("strftime(as.Date(_Col_,'%d-%m-%Y'),format=""%m"") %in% c(""01"",""02"")")
                    ElseIf a.Tag = "Date_Weeks" Then
                        myEditor.InsertText("strftime(as.Date(_Col_,'%d-%m-%Y'),format=""%W"") %in% c(""01"",""02"")")
                    ElseIf a.Tag = "Date_DayofWeek" Then
                        myEditor.InsertText("weekdays(as.Date(_Col_,'%d-%m-%Y')) %in% c(""Monday"")")
                    ElseIf a.Tag = "hta" Then
                        ' Keeps rows where the column is above its own mean.
                        myEditor.InsertText("_Col_ > mean(_Col_)")
                    ElseIf a.Tag = "sel_out" Then
                        ' boxplot.stats(...)$out holds the values that R's boxplot rule treats as
                        ' outliers. This template selects rows whose value is one of them, and
                        ' rem_out below negates it with "!" to drop them.
                        myEditor.InsertText("(_Col_ %in% c(boxplot.stats(_Col_)$out))")
                    ElseIf a.Tag = "rem_out" Then
                        myEditor.InsertText("!(_Col_ %in% c(boxplot.stats(_Col_)$out))")
                    Else
                        ' Any other tag, including the column names added in Loaded, is inserted
                        ' verbatim.
                        myEditor.InsertText(CStr(a.Tag))
                    End If

                    ' Returns keyboard focus to the editor so the inserted text can be edited
                    ' straight away.
                    Me.myEditor.Focus()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Pairs a display name with a WPF colour and exposes that colour as a brush through
    ''' myBackground.
    ''' </summary>
    Public Class R_Color
        Private m_Name As String
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
        Private m_Color As System.Windows.Media.Color
        Public Property Color() As System.Windows.Media.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As System.Windows.Media.Color)
                m_Color = value
            End Set
        End Property
        Public Sub New(Name As String, Color As System.Windows.Media.Color)
            m_Name = Name
            m_Color = Color
        End Sub
        ''' <summary>
        ''' Builds a new SolidColorBrush from the current colour on every read, so a changed Color
        ''' shows up the next time the property is read.
        ''' </summary>
        Public ReadOnly Property myBackground As System.Windows.Media.SolidColorBrush
            Get
                Return New System.Windows.Media.SolidColorBrush(m_Color)
            End Get
        End Property
    End Class
End Class
