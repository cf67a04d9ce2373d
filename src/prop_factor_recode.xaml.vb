' Drives the property panel for a DataProcClass.factor_recode object: a text box for the column
' name, a combo box for the source column, and a FastColoredTextBox for the object's code. On
' first load it fills these controls from CurrentObject and takes the column choices from the
' nearest earlier enabled object that has final columns. On the first run only, it also reads the
' function catalogue from fun_All.txt into My.Application.R_Func, then calls Load_Editor to build
' autocomplete items and apply the user's colour settings to the highlighting styles. After
' loading, control changes write straight back to CurrentObject, and editor events re-highlight
' text and look up words in the shared R_Func list for tooltips and F1. The firstLoad flag stops
' the initial filling of the controls from being written back.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Color = System.Drawing.Color
Imports SolidBrush = System.Drawing.SolidBrush
Imports Keys = System.Windows.Forms.Keys
Imports KeyEventArgs = System.Windows.Forms.KeyEventArgs
Partial Public Class prop_factor_recode
    ''' <summary>
    ''' Read only by myeditor_ToolTipNeeded; when False, that handler leaves the tooltip arguments
    ''' untouched.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Checked by both the immediate and the delayed text-changed handlers; when False, neither
    ''' clears nor applies styles, so text typed afterwards stays unstyled.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss As String
    Public tx_obj As String
    Public tx_hlp As String

    ''' <summary>
    ''' Must be assigned before the control loads: the Loaded handler reads its colNAme, code and
    ''' col and its position in parent.Objects, and the edit handlers write back into it.
    ''' </summary>
    Public CurrentObject As DataProcClass.factor_recode
    ''' <summary>
    ''' Stays True until the end of the first Loaded run, so change events raised while the controls
    ''' are being filled do not copy those values back into CurrentObject.
    ''' </summary>
    Dim firstLoad As Boolean = True
    ''' <summary>
    ''' Used only for links in the delayed handler; unlike the styles below, Load_Editor does not
    ''' restyle it from settings.
    ''' </summary>
    Dim blueStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' These brushes and font styles are only starting values; Load_Editor replaces the fore brush,
    ''' the background brush and, for a recognised setting, the font style of this style and the six
    ''' that follow.
    ''' </summary>
    Dim CommentStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim OutPutStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim StringStyle As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim FunctionStyle As New FastColoredTextBoxNS.TextStyle(New SolidBrush(Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim FunctionStyle2 As New FastColoredTextBoxNS.TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim ArgumentStyle As New FastColoredTextBoxNS.TextStyle(New SolidBrush(Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim UnknownFunctionStyle As New FastColoredTextBoxNS.TextStyle(New SolidBrush(Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
#Region "Load"
    ''' <summary>
    ''' Runs on every Loaded event, but all work sits inside the firstLoad check, so reattaching the
    ''' control neither reloads values nor re-reads the catalogue.
    ''' </summary>
    Private Sub prop_factor_recode_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' Setting these raises TextChanged on both controls; the handlers skip write-back
            ' because firstLoad is still True.
            txt_col_name.Text = CurrentObject.colNAme
            myEditor.Text = CurrentObject.code

            'Load Column Names
            Dim Final_Columns As New List(Of String)
            Dim index As Integer = 0
            ' IndexOf gives -1 when the object is missing from its parent's list and 0 when it is
            ' first; in both cases the combo box gets no items.
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)


            If index > 0 Then
                Dim ObjIndex As Integer
                ' Walks backward to the nearest enabled object with at least one final column.
                ' Example: with Objects = [A enabled with columns x and y, B disabled, this],
                ' index is 2, ID 1 is skipped, ID 0 matches, and the list becomes x, y. If no
                ' earlier object qualifies, ObjIndex keeps its default 0 and the first object's
                ' columns are used.
                For ID As Integer = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(ID).IsEnabled And CurrentObject.parent.Objects(ID).Info.Final_Columns.Count > 0 Then
                        ObjIndex = ID
                        Exit For
                    End If
                Next
                ' Copies the names into a new list, so the combo box source is separate from the
                ' earlier object's own column list.
                For ID As Integer = 0 To CurrentObject.parent.Objects(ObjIndex).Info.Final_Columns.count - 1
                    Final_Columns.Add(CurrentObject.parent.Objects(ObjIndex).Info.Final_Columns(ID))
                Next
                cb_variable.ItemsSource = Final_Columns

                ' A stored column that the earlier object no longer produces is cleared on
                ' CurrentObject itself rather than left as a stale selection.
                If CurrentObject.col <> "" Then
                    If Final_Columns.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""
                    End If
                End If
            End If

            If firstLoad Then
                ' While this flag is True the catalogue file is read and its rows are appended to
                ' the application-wide R_Func list. The flag is then set False even when the file
                ' is absent, so the file is looked for only once.
                If FirstConsoleStart = True Then
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                        Using sr As New StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                        ' Discards the first line, treated as a header row.
                        sr.ReadLine()
                        Do
                            Dim line As String = sr.ReadLine()
                            If line Is Nothing Then Exit Do
                            ' Tab-separated columns are command, package, parameters, flag and
                            ' description. A row with fewer than five fields is skipped.
                            Dim arr() As String = line.Split(vbTab)
                            If arr.Length < 5 Then Continue Do
                            ' NA placeholders become an empty parameter list, an empty description
                            ' and a FALSE flag, so those rows still load.
                            If arr(2) = "NA" Then arr(2) = "()"
                            If arr(4) = "NA" Then arr(4) = ""
                            If arr(3) = "NA" Then arr(3) = "FALSE"
                            ' Only flags that Boolean.TryParse accepts, such as TRUE or false, are
                            ' loaded; other rows are skipped before CBool runs.
                            If Not Boolean.TryParse(arr(3), Nothing) Then Continue Do
                            ' The argument order differs from the column order: package first,
                            ' then command, parameters, description and the parsed flag.
                            Dim rfun As New R_Functions(arr(1), arr(0), arr(2), arr(4), CBool(arr(3)))
                            My.Application.R_Func.Add(rfun)
                        Loop
                        End Using
                    End If
                    FirstConsoleStart = False
                End If
                ' Called after the catalogue may have been filled, because Load_Editor builds its
                ' autocomplete items from R_Func.
                Load_Editor()
                ' Cleared last, so every assignment above, including the editor text, happens
                ' without write-back.
                firstLoad = False
            End If
        End If
    End Sub
#End Region
#Region "Controls"
    ''' <summary>
    ''' Copies the selection into CurrentObject.col once loading has finished; SelectedItem is an
    ''' Object holding one of the column name strings.
    ''' </summary>
    Private Sub cb_variable_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = cb_variable.SelectedItem
        End If
    End Sub
    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' colNAme follows every keystroke; there is no separate commit step.
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds the autocomplete menu and copies the colour settings into the highlighting styles.
    ''' Any exception ends the method quietly, leaving every style not yet reached at its previous
    ''' values.
    ''' </summary>
    Public Sub Load_Editor()
        Try
            myEditor.ShowFoldingLines = True
            Dim colors As System.Windows.Media.Color

            'r functions
            Dim rfun As New List(Of R_Functions)
            rfun.AddRange(My.Application.R_Func)

            ' R_Autocomplete is shared across the application and is built only while empty, so
            ' the first panel to load fills it for all later ones. If R_Func is still empty at
            ' that point, the list stays empty and is tried again on the next call.
            If My.Application.R_Autocomplete.Count = 0 Then
                If rfun.Count > 0 Then
                    For id As Integer = 0 To rfun.Count - 1
                        ' Each item inserts the command name. Its tooltip title names the package,
                        ' and its text shows the description followed by command and parameters
                        ' joined directly: command f with parameters (a, b) gives f(a, b).
                        My.Application.R_Autocomplete.Add(New FastColoredTextBoxNS.AutocompleteItem(rfun(id).Command, 0, rfun(id).Command, "Package: " & rfun(id).Library & vbCrLf, rfun(id).Description & vbCrLf & rfun(id).Command & rfun(id).Parameters))
                    Next
                End If
            End If

            'AutoComplete
            Dim popupMenu As New FastColoredTextBoxNS.AutocompleteMenu(myEditor)
            ' A new menu is attached to the editor each time this method runs.
            popupMenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' The menu opens after one typed character, and AppearInterval sets its delay in
            ' milliseconds.
            popupMenu.MinFragmentLength = 1
            popupMenu.AppearInterval = 5
            popupMenu.AutoSize = True

            popupMenu.HoveredColor = System.Drawing.Color.Yellow

            ' Menu tooltips stay up for 50000 milliseconds, that is 50 seconds.
            popupMenu.ToolTipDuration = 50000

            ' Settings hold WPF colour strings. ColorConverter parses each into a Media.Color, and
            ' the four channels are copied into a System.Drawing colour because the editor's
            ' styles take WinForms brushes.
            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
            ArgumentStyle.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
            ArgumentStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            ' The font style setting is compared by the ToString text of a ComboBoxItem, so only
            ' these five exact strings change the style; any other value keeps the current font
            ' style. Each later style block repeats this mapping.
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

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
            FunctionStyle.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
            FunctionStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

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


            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
            UnknownFunctionStyle.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
            UnknownFunctionStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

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


            ' The Basic settings go to FunctionStyle2, which the text-changed handler applies to
            ' single operator and bracket characters.
            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
            FunctionStyle2.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
            FunctionStyle2.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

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

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
            StringStyle.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
            StringStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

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

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)
            CommentStyle.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
            CommentStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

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

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)
            OutPutStyle.ForeBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
            OutPutStyle.BackgroundBrush = New SolidBrush(Color.FromArgb(colors.A, colors.R, colors.G, colors.B))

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

            ' The editor's background and default text colour come from the general console
            ' settings, not from a per-style setting.
            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            myEditor.BackColor = Color.FromArgb(colors.A, colors.R, colors.G, colors.B)

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor.ForeColor = Color.FromArgb(colors.A, colors.R, colors.G, colors.B)

            colors = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Handles three keys: Ctrl+L clears the editor, F5 echoes the selection, and F1 inserts the
    ''' parameter list of the word before the caret.
    ''' </summary>
    Private Sub myeditor_KeyDown(sender As Object, e As KeyEventArgs) Handles myEditor.KeyDown
        Try



            ' Modifiers must equal Control exactly, so Ctrl+Shift+L does nothing. Clearing the
            ' text also empties CurrentObject.code through the TextChanged handler.
            If e.KeyCode = Keys.L And e.Modifiers = Keys.Control Then myEditor.Text = ""
            If e.KeyCode = Keys.F5 Then
                ' Captured before GoEnd moves the caret, which changes the selection.
                Dim selCode As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(selCode & vbCrLf, True)
                ' StreamInput receives the selection with a line break, then one more bare line
                ' break.
                StreamInput(selCode & vbCrLf)
                StreamInput(vbCrLf)
            ElseIf e.KeyCode = Keys.F1 Then
                Dim col As String = ""
                ' Selection.Start gives the caret's line and its 0-based character column.
                Dim line_no As Integer = myEditor.Selection.Start.iLine
                Dim line_char As Integer = myEditor.Selection.Start.iChar
                Dim line As String = myEditor.GetLineText(line_no).ToString
                Dim ch As String
                Dim StartID As Integer = 0

                Dim isWordChar = False
                ' Scans left from the caret until it meets a delimiter. StartID ends as the
                ' 1-based position of the word's first character, or 0 if the caret is at the line
                ' start or just after a delimiter. Example: in "x <- mean" with the caret at iChar
                ' 9, n, a, e and m are word characters and the space stops the scan, so StartID is
                ' 6 and col is Substring(5, 4) = "mean".
                For i As Integer = line_char To 1 Step -1
                    ch = line.Substring(i - 1, 1)
                    isWordChar = False

                    Select Case ch
                        ' Dots, underscores, quotes, letters and digits count as word characters,
                        ' so a qualified name like a.b stays one word; "-" is a delimiter but "<"
                        ' is not.
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            isWordChar = True
                    End Select
                    If isWordChar = False Then Exit For
                    StartID = i
                Next
                If StartID > 0 Then col = line.Substring(StartID - 1, line_char - StartID + 1)

                ' Matching entries are copied without their description. Only the first match's
                ' Parameters are inserted, at the caret right after the word.
                Dim R_Function_tmp As New List(Of R_Functions)
                For id As Integer = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(id).Command = col Then
                        R_Function_tmp.Add(New R_Functions(My.Application.R_Func(id).Library, My.Application.R_Func(id).Command, My.Application.R_Func(id).Parameters, Nothing, False))
                    End If
                Next
                If R_Function_tmp.Count > 0 Then myEditor.InsertText(R_Function_tmp(0).Parameters)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each edit is stored in CurrentObject.code once loading has finished, and then the changed
    ''' range is re-highlighted.
    ''' </summary>
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged

        If firstLoad = False Then
            CurrentObject.code = myEditor.Text
        End If


        Try
            'clear style of changed range
            If IsSyntaxHighlithing = True Then
                ' Folding markers and styles are rebuilt only for the changed range, not the whole
                ' text; braces open and close foldable blocks.
                e.ChangedRange.ClearFoldingMarkers()
                e.ChangedRange.SetFoldingMarkers("{", "}")
                e.ChangedRange.ClearStyle()
                ' Multiline lets $ match at each line end, so everything from # to the end of its
                ' line is styled as a comment.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)

                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", RegexOptions.Singleline)

                ' The lazy .*? stops at the next quote, so "a" + "b" gives two separate strings
                ' rather than one spanning the plus.
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)

                'function specific
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
                ' Marks a name followed directly by "(", with up to two dotted qualifiers, as in
                ' a.b.c( or paste(. A space before the parenthesis prevents a match.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)
                ' Uses the same shape for names followed directly by "=". In the MenuItem_Click
                ' template, "New_Cat_A =" has a space before "=", so the name is not matched; the
                ' "=" gets FunctionStyle2 and the quoted "Cat_A" gets StringStyle.
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)

            End If
        Catch

        End Try




    End Sub

    ''' <summary>
    ''' Runs once typing pauses, so the URL pattern is evaluated less often than the patterns in the
    ''' immediate handler.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChangedDelayed
        Try
            'clear style of changed range
            If IsSyntaxHighlithing = True Then
                ' Only the link style is removed first, so an edited link loses its underline
                ' without disturbing the syntax styles set by the immediate handler.
                e.ChangedRange.ClearStyle(blueStyle)
                'URL highlighting
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")

            End If
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' Builds the tooltip for the hovered word from R_Func, using the same delimiter set as F1 but
    ''' scanning in both directions.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded(sender As Object, e As FastColoredTextBoxNS.ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If IsTooltip = True Then


                ' Default title, kept when no catalogue entry matches.
                e.ToolTipTitle = e.HoveredWord

                Dim line_no As Integer = e.Place.iLine
                Dim line_char As Integer = e.Place.iChar


                Dim line As String = myEditor.GetLine(line_no).Text.ToString
                Dim ch As String
                ' Starts one past the hovered position, so if the character left of it is a
                ' delimiter, the word begins at the hovered character.
                Dim StartID As Integer = line_char + 1
                Dim EndID As Integer = -1
                Dim isWordChar = False


                For i As Integer = line_char To 1 Step -1
                    ch = line.Substring(i - 1, 1)
                    isWordChar = False

                    Select Case ch
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            isWordChar = True
                    End Select
                    If isWordChar = False Then Exit For
                    StartID = i
                Next


                isWordChar = False
                ' EndID becomes the 0-based index of the word's last character.
                For i As Integer = line_char To line.Length - 1
                    ch = line.Substring(i, 1)
                    isWordChar = False

                    Select Case ch
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            isWordChar = True
                    End Select
                    If isWordChar = False Then Exit For
                    EndID = i
                Next


                ' The right scan must have found a character. Hovering on a delimiter, or past the
                ' end of the line, keeps the editor's own hovered word as the title.
                If EndID > -1 And StartID > -1 Then


                    ' StartID is 1-based and EndID is 0-based, hence the +2. Example: in "y =
                    ' median(x)" hovering at iChar 6, the left scan gives StartID 5 and the right
                    ' scan stops at "(" with EndID 9, so Substring(4, 6) is "median".
                    Dim w As String = line.Substring(StartID - 1, EndID - StartID + 2)
                    ' Every entry is checked, so when a command appears more than once, the last
                    ' entry listed supplies the text.
                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = w Then
                            e.ToolTipTitle = w
                            e.ToolTipText = "Package: " & My.Application.R_Func(i).Library &
                            vbCrLf & "Description: " & My.Application.R_Func(i).Description &
                                vbCrLf & vbCrLf & My.Application.R_Func(i).Command & My.Application.R_Func(i).Parameters

                        End If
                    Next
                Else

                    e.ToolTipTitle = e.HoveredWord
                    e.ToolTipTitle = e.HoveredWord
                End If

            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the whole editor text with a three-line example of name = "value" pairs separated
    ''' by commas. Once loading has finished, the TextChanged handler stores it in
    ''' CurrentObject.code.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        myEditor.Text = "New_Cat_A =""Cat_A""," & vbCrLf &
                        "New_Cat_B =""Cat_B""," & vbCrLf &
                        "New_Cat_C =""Cat_C"""
    End Sub

    ''' <summary>
    ''' Pairs a display name with a WPF colour.
    ''' </summary>
    Public Class R_Color
        Private m_Name As String
        Private m_Color As System.Windows.Media.Color

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
        Public Property Color As System.Windows.Media.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As System.Windows.Media.Color)
                m_Color = value
            End Set
        End Property
        Public Sub New(ByVal Name As String, ByVal Color As System.Windows.Media.Color)
            m_Name = Name
            m_Color = Color
        End Sub
        ''' <summary>
        ''' Returns a new SolidColorBrush on every read, built from the current Color value.
        ''' </summary>
        Public ReadOnly Property myBackground As SolidColorBrush
            Get
                Return New SolidColorBrush(m_Color)
            End Get
        End Property
    End Class


End Class
