' Edits one factor_collapse step held in CurrentObject: a text box sets its new column name, a
' combo box picks a source column offered by the nearest earlier enabled step that has final
' columns, and a FastColoredTextBox holds its code. On first load the control copies the object's
' values into these controls. It fills the application-wide function list My.Application.R_Func
' from fun_All.txt if that list has not been read yet, then sets up autocomplete and syntax colors
' from the application settings. The firstLoad flag orders this: change handlers write back into
' CurrentObject only after loading has finished, so the initial assignments are not echoed. F1 and
' hover tooltips look up the word at the cursor in R_Func, and F5 re-appends the selection and
' passes it to StreamInput.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports FastColoredTextBoxNS
Imports Keys = System.Windows.Forms.Keys
Imports SolidBrush = System.Drawing.SolidBrush
Public Class prop_factor_collapse
    Inherits UserControl
    ''' <summary>
    ''' Checked by the hover handler on each ToolTipNeeded event; when False, no tooltip title or
    ''' text is set.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Gates the styling in both text-change handlers; when False, edits still reach
    ''' CurrentObject.code but no styles, folding markers or link styling are applied.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss As String
    Public tx_obj As String
    Public tx_hlp As String
    ''' <summary>
    ''' The step being edited; it must be set before the control loads, because the Loaded handler
    ''' reads its fields and its parent's Objects list without a null check.
    ''' </summary>
    Public CurrentObject As DataProcClass.factor_collapse
    ''' <summary>
    ''' True until the first Loaded pass finishes; the three change handlers consult it so that
    ''' filling the controls from CurrentObject does not write the same values back, and a later
    ''' Loaded event does nothing.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Link style used only by the delayed text-change handler; Load_Editor does not overwrite it
    ''' from the settings.
    ''' </summary>
    Private blueStyle As New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' The styles from here on start with these built-in colors; Load_Editor replaces their brushes
    ''' and font styles from the settings, and any style it does not reach keeps the values given
    ''' here.
    ''' </summary>
    Private CommentStyle As New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private OutPutStyle As New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private StringStyle As New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private FunctionStyle As New TextStyle(New SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private FunctionStyle2 As New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private ArgumentStyle As New TextStyle(New SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private UnknownFunctionStyle As New TextStyle(New SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)

    ''' <summary>
    ''' Pairs a display name with a WPF color; myBackground builds a new SolidColorBrush from Color
    ''' on every read instead of caching one.
    ''' </summary>
    Public Class R_Color
        Property Name As String
        Property Color As Color

        Public Sub New(Name As String, color As Color)
            Me.Name = Name
            Me.Color = color
        End Sub
        Public ReadOnly Property myBackground As SolidColorBrush
            Get
                Return New SolidColorBrush(Me.Color)
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Runs once: fills the controls, offers the source columns, reads the function table if needed
    ''' and configures the editor, and only then clears firstLoad.
    ''' </summary>
    Private Sub prop_factor_collapse_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' These assignments raise TextChanged on both controls, but firstLoad is still True,
            ' so the handlers do not copy the values back.
            txt_col_name.Text = CurrentObject.colNAme
            myEditor.Text = CurrentObject.code

            Dim LastNameCol As New List(Of String)

            Dim index_run As Integer = 0
            Dim index_active_set As Integer = 0
            ' Position of this step in the parent's list; -1 if it is absent and 0 if it is first,
            ' and in both cases the combo box gets no items and col is not checked.
            index_run = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If index_run > 0 Then
                ' Walk back toward the start for the nearest enabled step that produced columns.
                ' Example: with this step at index 3, step 2 disabled and step 1 enabled with four
                ' final columns, index_active_set becomes 1. If nothing qualifies it stays 0, so
                ' step 0's columns are offered whatever its state.
                For i As Integer = index_run - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        index_active_set = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To CurrentObject.parent.Objects(index_active_set).Info.Final_Columns.count - 1
                    LastNameCol.Add(CurrentObject.parent.Objects(index_active_set).Info.Final_Columns(i))
                Next
                cb_variable.ItemsSource = LastNameCol

                ' A saved column that the chosen earlier step no longer produces is cleared
                ' instead of kept, so the stored col stays among the names the combo box offers.
                If CurrentObject.col <> "" Then
                    If LastNameCol.Contains(CurrentObject.col) Then
                        cb_variable.SelectedItem = CurrentObject.col
                    Else
                        CurrentObject.col = ""


                    End If

                End If
            End If

            If firstLoad Then
                ' The function table is read once per run: FirstConsoleStart is cleared after the
                ' attempt, even when the file is missing, and later loads reuse
                ' My.Application.R_Func.
                If FirstConsoleStart = True Then

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                        Using reader As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                        ' The first line of fun_All.txt is a header and is discarded.
                        reader.ReadLine()
                        Do
                            Dim lineText As String = reader.ReadLine()
                            If lineText Is Nothing Then
                                Exit Do
                            End If
                            ' Each row is tab-separated, and rows with fewer than five fields are
                            ' skipped. The literal NA becomes a default: "()" in the third field,
                            ' an empty string in the fifth and FALSE in the fourth.
                            Dim word() As String = lineText.Split(vbTab)
                            If word.Length < 5 Then Continue Do
                            If word(2) = "NA" Then
                                word(2) = "()"
                            End If
                            If word(4) = "NA" Then
                                word(4) = ""
                            End If
                            If word(3) = "NA" Then
                                word(3) = "FALSE"

                            End If
                            ' The fourth field must then parse as a Boolean (True or False in any
                            ' letter case), or the row is dropped, which keeps CBool below from
                            ' throwing.
                            If Not Boolean.TryParse(word(3), Nothing) Then Continue Do
                            ' Fields are reordered for the constructor: second, first, third,
                            ' fifth, then the fourth as a Boolean. A row "mean, base, (x, ...),
                            ' NA, Arithmetic Mean" separated by tabs gives the arguments base,
                            ' mean, (x, ...), Arithmetic Mean and False.
                            Dim v As New R_Functions(word(1), word(0), word(2), word(4), CBool(word(3)))
                            My.Application.R_Func.Add(v)

                        Loop
                        End Using
                    End If
                    FirstConsoleStart = False
                End If
                ' Load_Editor runs after the function list is filled, because it builds the
                ' autocomplete items from that list.
                Load_Editor()
                firstLoad = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen source column; during first load the programmatic SelectedItem assignment
    ''' is ignored here.
    ''' </summary>
    Private Sub cb_variable_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)

        If firstLoad = False Then

            CurrentObject.col = cb_variable.SelectedItem

        End If
    End Sub

    ''' <summary>
    ''' Copies the new column name into CurrentObject on every keystroke once loading is over.
    ''' </summary>
    Private Sub txt_col_name_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then

            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub
    ''' <summary>
    ''' Sets up autocomplete and the highlighting styles for myEditor. Color settings are strings
    ''' turned into WPF colors by ColorConverter and then rebuilt as System.Drawing colors, because
    ''' the editor's TextStyle takes GDI+ brushes. Every error is swallowed, so a bad color string
    ''' stops configuration at that point and the remaining styles keep their previous values.
    ''' </summary>
    Public Sub Load_Editor()
        Try
            myEditor.ShowFoldingLines = True
            'Autocomplete Functions
            Dim myFuntion_autocompletate As New List(Of R_Functions)
            myFuntion_autocompletate.AddRange(My.Application.R_Func)
            ' The autocomplete list is shared through My.Application and built only while it is
            ' empty, so entries are not added again when another editor loads.
            If My.Application.R_Autocomplete.Count = 0 Then

                If myFuntion_autocompletate.Count > 0 Then
                    For i As Integer = 0 To myFuntion_autocompletate.Count - 1
                        ' Each item inserts and shows the bare command; its tooltip title names
                        ' the package, and its text is the description followed by the command and
                        ' its parameters, such as mean(x, ...).
                        My.Application.R_Autocomplete.Add(New AutocompleteItem(myFuntion_autocompletate(i).Command, 0, myFuntion_autocompletate(i).Command, "Package: " & myFuntion_autocompletate(i).Library & vbNewLine, myFuntion_autocompletate(i).Description & vbNewLine & myFuntion_autocompletate(i).Command & myFuntion_autocompletate(i).Parameters))
                    Next


                End If
            End If

            Dim popupMenu As AutocompleteMenu
            ' A new menu is attached to the editor on each call.
            popupMenu = New AutocompleteMenu(myEditor)
            popupMenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' Suggestions open after one typed character and a 5 millisecond pause, and their
            ' tooltips stay for 50 seconds.
            popupMenu.MinFragmentLength = 1
            popupMenu.AppearInterval = 5
            popupMenu.AutoSize = True
            popupMenu.HoveredColor = System.Drawing.Color.Yellow

            popupMenu.ToolTipDuration = 50000
            'Syntax highlithing managing
            Dim myRgbConfig As Color
            ' ConvertFromString accepts forms such as #FF2B91AF or a color name; that example
            ' gives A=255, R=43, G=145, B=175, and these four channels are copied into a
            ' System.Drawing color.
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)

            ArgumentStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)

            ArgumentStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))

            ' The font-style setting holds a ComboBoxItem whose ToString is the type name followed
            ' by the chosen caption, so the cases match that full text; any other value leaves the
            ' style's font unchanged.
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

            ' Known functions, unknown functions, basic symbols, strings, comments and output each
            ' go through the same three steps: fore color, back color, font style.
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)

            FunctionStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)

            FunctionStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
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

            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)

            UnknownFunctionStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)

            UnknownFunctionStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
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
            '========================
            'Function2
            '========================
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)

            FunctionStyle2.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)

            FunctionStyle2.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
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
            '========================
            'Strings
            '========================
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)

            StringStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)

            StringStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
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
            '========================
            'Comments
            '========================
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)

            CommentStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)

            CommentStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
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
            '========================
            'Output
            '========================
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)

            OutPutStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)

            OutPutStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B))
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
            ' The editor's own background and text colors come last, so they are applied only when
            ' every style above converted without error.
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            myEditor.BackColor = System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B)
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(myRgbConfig.A, myRgbConfig.R, myRgbConfig.G, myRgbConfig.B)
            myRgbConfig = ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles three keys; any exception they raise is swallowed.
    ''' </summary>
    Private Sub myeditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles myEditor.KeyDown
        Try
            ' Ctrl+L clears the editor. Modifiers must equal Control exactly, so Ctrl+Shift+L does
            ' nothing. The cleared text reaches CurrentObject.code through TextChanged.
            If e.KeyCode = Keys.L And e.Modifiers = Keys.Control Then

                myEditor.Text = ""
            End If


            ' F5 echoes the selection as a new line at the end of the text and sends it to
            ' StreamInput, followed by a separate empty line.
            If e.KeyCode = Keys.F5 Then
                Dim selText As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(selText & vbNewLine, True)
                StreamInput(selText & vbNewLine)
                StreamInput(vbNewLine)


            ElseIf e.KeyCode = Keys.F1 Then
                Dim selcmd As String = ""
                ' F1 takes the word that ends at the caret and inserts the parameter list of the
                ' first function with that exact command.
                Dim currRowPos As Integer = myEditor.Selection.Start.iLine
                Dim currColPos As Integer = myEditor.Selection.Start.iChar
                Dim mylinetext As String = myEditor.GetLineText(currRowPos).ToString
                Dim last_Stop As Integer = 0
                Dim tx As String
                Dim isWordChar As Boolean = False
                ' Scan left from the caret until a delimiter; last_Stop ends as the 1-based start
                ' of the word. Example: in "x <- mean(" with the caret at column 9, the scan stops
                ' on the space at index 4, last_Stop is 6, and selcmd becomes Substring(5, 4) =
                ' "mean". Characters such as "<", "." and "$" count as word characters.
                For index As Integer = currColPos To 1 Step -1

                    tx = mylinetext.Substring(index - 1, 1)
                    isWordChar = False
                    Select Case tx
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            isWordChar = True
                    End Select
                    If isWordChar = False Then
                        Exit For
                    End If
                    last_Stop = index

                Next
                ' A caret at column 0 or just after a delimiter leaves last_Stop at 0 and selcmd
                ' empty.
                If last_Stop > 0 Then
                    selcmd = mylinetext.Substring(last_Stop - 1, currColPos - last_Stop + 1)

                End If

                Dim myResult As New List(Of R_Functions)

                For i As Integer = 0 To My.Application.R_Func.Count - 1

                    If My.Application.R_Func(i).Command = selcmd Then
                        ' Only library, command and parameters are carried into the result.
                        myResult.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, False))

                    End If

                Next

                If myResult.Count > 0 Then
                    ' The parameters go in at the caret, so typing "mean" and pressing F1 gives
                    ' "mean(x, ...)" for the sample row shown in the loader.
                    myEditor.InsertText(myResult(0).Parameters)

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves the text into CurrentObject.code after first load, then restyles only the changed
    ''' range.
    ''' </summary>
    Private Sub myeditor_TextChanged(ByVal sender As Object, ByVal e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged
        If firstLoad = False Then
            CurrentObject.code = myEditor.Text

        End If

        Try
            If IsSyntaxHighlithing = True Then
                ' Old folding markers and styles are removed first so the range is recolored from
                ' scratch; braces open and close folding blocks.
                e.ChangedRange.ClearFoldingMarkers()
                e.ChangedRange.SetFoldingMarkers("{", "}")
                e.ChangedRange.ClearStyle()
                '=========================
                'Syntax highlighting
                '=========================
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)
                ' The comment pattern above uses Multiline so $ ends each line and "#" colors to
                ' the line end. Here a line starting with ">" counts as output, and a string is
                ' the shortest text between two double quotes.
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", RegexOptions.Singleline)
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)

                ' Brackets, operators and punctuation get the basic style.
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
                ' A word directly followed by "(", with up to two dotted prefixes such as
                ' stats.median(, gets the unknown-function style. A word followed by "=" gets the
                ' argument style, so in mean(x, na.rm=TRUE) both "mean(" and "na.rm=" are colored.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs after typing pauses and re-marks http, https and ftp links in the changed range with
    ''' blueStyle, clearing only that style so the others stay.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(ByVal sender As Object, ByVal e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChangedDelayed
        Try
            If IsSyntaxHighlithing = True Then
                e.ChangedRange.ClearStyle(blueStyle)
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a hover tooltip. The word under the mouse is widened to its full extent with the same
    ''' delimiter set as F1, and a function with that command supplies the package, description and
    ''' signature.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded(ByVal sender As Object, ByVal e As ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If IsTooltip = True Then
                e.ToolTipTitle = e.HoveredWord
                Dim select_start_line As Integer = CInt(e.Place.iLine)
                Dim select_start_col As Integer = CInt(e.Place.iChar)
                Dim mylinetext As String = myEditor.GetLine(select_start_line).Text.ToString
                ' last_Stop1 is a 1-based start and last_Stop2 a 0-based end, which is why the
                ' Substring below subtracts 1 from the start and adds 2 to the length.
                Dim last_Stop1 As Integer = select_start_col + 1
                Dim last_Stop2 As Integer = -1

                Dim tx As String
                Dim isWordChar As Boolean = False

                ' Example: in "y = mean(x)", hovering column 5 moves last_Stop1 back to 5 and
                ' last_Stop2 forward to 7, so selcmd is Substring(4, 4) = "mean".
                For index As Integer = select_start_col To 1 Step -1
                    tx = mylinetext.Substring(index - 1, 1)
                    isWordChar = False
                    Select Case tx
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            isWordChar = True
                    End Select
                    If isWordChar = False Then
                        Exit For
                    End If
                    last_Stop1 = index

                Next
                isWordChar = False

                For index As Integer = select_start_col To mylinetext.Length - 1

                    tx = mylinetext.Substring(index, 1)
                    isWordChar = False
                    Select Case tx
                        Case " ", "=", "(", ")", ",", "+", "-", "/", "*", "[", "]", "{", "}", "#", "|", "\", "~", "^"
                        Case Else
                            isWordChar = True
                    End Select
                    If isWordChar = False Then
                        Exit For
                    End If
                    last_Stop2 = index

                Next

                ' The forward scan must find a character. Hovering a delimiter or the end of the
                ' line leaves last_Stop2 at -1, and only the hovered word is shown as the title.
                If last_Stop2 > -1 And last_Stop1 > -1 Then
                    ' When several entries share the command, the loop does not stop, so the last
                    ' match supplies the tooltip.
                    Dim selcmd As String = mylinetext.Substring(last_Stop1 - 1, last_Stop2 - last_Stop1 + 2)

                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = selcmd Then
                            e.ToolTipTitle = selcmd
                            e.ToolTipText = "Package: " & My.Application.R_Func(i).Library & vbNewLine & "Description: " & My.Application.R_Func(i).Description & vbNewLine & vbNewLine & My.Application.R_Func(i).Command & My.Application.R_Func(i).Parameters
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
    ''' Replaces the editor text with a sample in which each line names a new level and lists the
    ''' existing strings it gathers, as one quoted string or a c() vector, with a comma ending every
    ''' line but the last. The assignment raises TextChanged, which stores the sample as the step's
    ''' code.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        myEditor.Text = "missing = c(""No answer"", ""Don't know"")," & vbCrLf &
            "other = ""Other party""," & vbCrLf &
            "rep = c(""Strong republican"", ""Not str republican"")," & vbCrLf &
            "ind = c(""Ind,near rep"", ""Independent"", ""Ind,near dem"")," & vbCrLf &
            "dem = c(""Not str democrat"", ""Strong democrat"")"
    End Sub
End Class
