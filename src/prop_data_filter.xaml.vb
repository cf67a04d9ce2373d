' Provides an editor for the condition text of a data_filter object, with R-style autocomplete,
' tooltips, syntax colouring and insertable templates. On its first Loaded event it fills
' My.Application.R_Func once per run from a tab-separated file. It then shows CurrentObject.conds
' in the editor, builds a variables menu from an earlier object's columns, and calls Load_Editor.
' Load_Editor builds the shared autocomplete list from R_Func and copies the colour and font
' settings into the TextStyle fields that the TextChanged handlers apply. After load, each text
' change is written back to CurrentObject.conds. The F1, tooltip and menu handlers read R_Func or
' insert text at the caret.
Imports FastColoredTextBoxNS
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.IO

Imports System.Windows
Imports System.Windows.Media
Imports System.Xml.Schema

Public Class prop_data_filter

    ''' <summary>
    ''' Stays True until the first Loaded has put conds into the editor. TextChanged writes nothing
    ''' back while it is True, so that first assignment of the text does not store anything.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' Read only by ToolTipNeeded. When False, the editor gets no tooltip title or text from this
    ''' code.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Gates both TextChanged and TextChangedDelayed. When False, no folding markers, regex styles
    ''' or link styles are set on new text.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True

    ''' <summary>
    ''' Pairs a display name with a WPF colour. myBackground builds a new brush on every read, so a
    ''' changed Color shows up on the next read.
    ''' </summary>
    Public Class R_Color
        Private m_Name As String
        Private m_Color As System.Windows.Media.Color

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Color)
                m_Color = value
            End Set
        End Property

        Public Sub New(ByVal Name As String, ByVal Color As Color)
            m_Name = Name
            m_Color = Color
        End Sub

        Public ReadOnly Property myBackground() As SolidColorBrush
            Get
                Return New SolidColorBrush(m_Color)
            End Get

        End Property
    End Class

    Public tx_pkgss, tx_obj, tx_hlp As String

    ''' <summary>
    ''' Must be set before the control loads. Loaded reads conds and parent.Objects from it, and
    ''' TextChanged writes conds back to it. If it is Nothing, the catch in Loaded swallows the
    ''' error before FirstLoad is cleared, and the editor stays empty.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_filter


    Private Sub prop_data_filter_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles MyBase.Loaded
        ' Any exception below ends the rest of the load silently. FirstLoad is cleared as soon as
        ' the editor shows conds, so from then on edits are stored and a later Loaded does not
        ' fill the menu again.
        Try
            If FirstLoad = True Then

                ' FirstConsoleStart keeps R_Func from being filled twice in one run. It is cleared
                ' even when the file does not exist, so a missing file is not looked for again.
                If FirstConsoleStart = True Then
                    ' Without this file R_Func stays empty, so autocomplete, F1 and tooltips find
                    ' no functions.
                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                        Using fun_IDs As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                        ' The first line is read and discarded as a header row.
                        fun_IDs.ReadLine()
                        Dim str As String
                        Do
                            str = fun_IDs.ReadLine()
                            ' ReadLine returns Nothing at end of file, which ends the loop.
                            If str Is Nothing Then Exit Do


                            ' Fields are tab-separated: 0 command, 1 package, 2 parameters, 3 a
                            ' TRUE/FALSE flag, 4 description. The constructor takes the package
                            ' first. A line with fewer than five fields is skipped.
                            Dim myargument() As String = str.Split(vbTab)
                            If myargument.Length < 5 Then Continue Do

                            ' "NA" marks a missing value. It is replaced so the parameters always
                            ' have brackets, the description is empty and CBool gets text it can
                            ' convert. A line whose flag is still not TRUE or FALSE is skipped.
                            If myargument(2) = "NA" Then myargument(2) = "()"
                            If myargument(4) = "NA" Then myargument(4) = ""
                            If myargument(3) = "NA" Then myargument(3) = "FALSE"
                            If Not Boolean.TryParse(myargument(3), Nothing) Then Continue Do

                            Dim FunctionObject As New R_Functions(myargument(1), myargument(0), myargument(2), myargument(4), CBool(myargument(3)))
                            ' Lines are appended as they come, so a command listed twice gives two
                            ' entries. F1 uses the first matching entry and the tooltip shows the
                            ' last one.
                            My.Application.R_Func.Add(FunctionObject)

                        Loop
                        End Using

                    End If
                    FirstConsoleStart = False
                End If

                myEditor.Text = CurrentObject.conds
                FirstLoad = False


                Dim index As Integer = 0
                ' IndexOf gives -1 when this object is not in its parent's list. Then, as for
                ' index 0, the check below is False and no column menu is built.
                index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

                ' Stays 0 if no earlier object qualifies, so the menu is then filled from the
                ' first object's Final_Columns whatever its state.
                Dim where_pos As Integer
                If index > 0 Then
                    ' Walks back to the nearest earlier object that is enabled and has at least
                    ' one final column. Example: at index 3 with object 2 disabled and object 1
                    ' enabled with columns, where_pos becomes 1.
                    For k = index - 1 To 0 Step -1
                        If CurrentObject.parent.Objects(k).IsEnabled And CurrentObject.parent.Objects(k).Info.Final_Columns.Count > 0 Then

                            where_pos = k
                            Exit For
                        End If
                    Next

                    For k = 0 To CurrentObject.parent.Objects(where_pos).Info.Final_Columns.count - 1
                        ' Each column becomes one menu item whose Tag carries the column name,
                        ' which SetVarialbe inserts when the item is clicked.
                        Dim mi As New System.Windows.Controls.MenuItem
                        mi.Header = CurrentObject.parent.Objects(where_pos).Info.Final_Columns(k).ToString
                        mi.Tag = CurrentObject.parent.Objects(where_pos).Info.Final_Columns(k).ToString
                        AddHandler mi.Click, AddressOf SetVarialbe
                        mnu_vars.Items.Add(mi)
                    Next

                End If


                ' Runs after the text is set and FirstLoad is cleared, so it only sets up
                ' autocomplete and styles. Highlighting of the loaded text comes from the
                ' TextChanged event raised by setting Text.
                Load_Editor()

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' sender is typed Object, so Tag is read late-bound. The column name is inserted at the caret.
    ''' </summary>
    Private Sub SetVarialbe(ByVal sender As Object, ByVal e As RoutedEventArgs)

        myEditor.InsertText(sender.Tag)
    End Sub

    ''' <summary>
    ''' Public, so it can be called again to re-read the settings. Each colour goes from a settings
    ''' string through the WPF ColorConverter and is copied channel by channel into a System.Drawing
    ''' colour, because the editor's styles use GDI+ brushes. A setting that fails to convert throws
    ''' into the empty catch. The styles after it in this sequence then keep their current values.
    ''' </summary>
    Public Sub Load_Editor()

        Try


            myEditor.ShowFoldingLines = True


            ' Works on a copy of the shared list rather than on R_Func itself.
            Dim myfunc_temp As New List(Of R_Functions)
            myfunc_temp.AddRange(My.Application.R_Func)

            ' The shared autocomplete list is built only while it is empty. Every editor opened
            ' later reuses it, and entries added to R_Func afterwards do not appear in it.
            If My.Application.R_Autocomplete.Count = 0 AndAlso myfunc_temp.Count > 0 Then

                For k As Integer = 0 To myfunc_temp.Count - 1
                    ' Each item inserts and shows the command name. Its tooltip title is "Package:
                    ' " plus the library, and its tooltip text is the description followed by the
                    ' command and its parameter list.
                    My.Application.R_Autocomplete.Add(
                        New AutocompleteItem(myfunc_temp(k).Command, 0, myfunc_temp(k).Command, "Package: " & myfunc_temp(k).Library & vbCrLf, myfunc_temp(k).Description & vbCrLf & myfunc_temp(k).Command & myfunc_temp(k).Parameters))

                Next
            End If

            Dim _autocompleteMenu = New AutocompleteMenu(myEditor)
            _autocompleteMenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' With a value of 1, the list can open after a single typed character.
            _autocompleteMenu.MinFragmentLength = 1

            _autocompleteMenu.AppearInterval = 5
            _autocompleteMenu.AutoSize = True
            _autocompleteMenu.HoveredColor = System.Drawing.Color.Yellow
            _autocompleteMenu.ToolTipDuration = 50000

            ' This local shadows the nested R_Color class inside this method. It only carries the
            ' converted WPF colour between settings.
            Dim R_Color As System.Windows.Media.Color

            'formation arguments
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor), Color)
            ArgumentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor), Color)
            ArgumentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


            ' The setting is compared by its ToString text, which for a WPF ComboBoxItem reads
            ' like "System.Windows.Controls.ComboBoxItem: Bold". Any other text leaves the style's
            ' font as it was, for example Regular for ArgumentStyle.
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

            ' The known-function settings go into FunctionStyle in the same way.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor), Color)

            FunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))

            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor), Color)

            FunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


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


            ' UnknownFunctionStyle is the style TextChanged puts on names followed by an opening
            ' bracket.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor), Color)

            UnknownFunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))

            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor), Color)

            UnknownFunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))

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


            ' The "Basic" settings feed FunctionStyle2, which TextChanged puts on operators,
            ' brackets and other single symbols.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor), Color)

            FunctionStyle2.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor), Color)

            FunctionStyle2.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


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


            ' StringStyle colours double-quoted text in TextChanged.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor), Color)

            StringStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor), Color)

            StringStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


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


            ' CommentStyle colours text from # to the end of the line.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor), Color)

            CommentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor), Color)

            CommentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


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


            ' OutPutStyle colours a line that starts with >.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor), Color)

            OutPutStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor), Color)

            OutPutStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B))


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


            ' Editor background and default text colour are set on the control itself rather than
            ' through a TextStyle.
            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor), Color)

            myEditor.BackColor = System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B)


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor), Color)

            myEditor.ForeColor = System.Drawing.Color.FromArgb(R_Color.A, R_Color.R, R_Color.G, R_Color.B)


            R_Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor), Color)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Ctrl+L empties the editor. After load, TextChanged then also empties CurrentObject.conds.
    ''' The modifier test is an exact match, so Ctrl+Shift+L does nothing.
    ''' </summary>
    Private Sub myeditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles myEditor.KeyDown

        Try

            If e.KeyCode = System.Windows.Forms.Keys.L And e.Modifiers = System.Windows.Forms.Keys.Control Then
                myEditor.Text = ""
            End If


            ' F5 copies the selection, moves to the end and appends it there with a line break. It
            ' then passes the selection and a separate blank line to StreamInput. With nothing
            ' selected, only line breaks are added and sent.
            If e.KeyCode = System.Windows.Forms.Keys.F5 Then

                Dim selCode As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(selCode & vbCrLf, True)

                StreamInput(selCode & vbCrLf)
                StreamInput(vbCrLf)

            ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then
                Dim myword As String = ""
                ' iLine and iChar are 0-based. iChar counts the characters before the caret, so
                ' index iChar - 1 is the character just left of it.
                Dim cur_pos As Integer = myEditor.Selection.Start.iLine
                Dim cur_character As Integer = myEditor.Selection.Start.iChar
                Dim ss As String = myEditor.GetLineText(cur_pos).ToString

                Dim startword As Integer = 0
                Dim stword As String
                Dim stop_find As Boolean = False
                ' Walks left from the caret while the character is not one of the delimiters listed
                ' below and stops at the first one that is. startword ends as the 1-based column of
                ' the word's first character, or 0 when the caret follows a delimiter.
                For k = cur_character To 1 Step -1

                    ' "." , "$", "<" and ">" are not in the delimiter list, so dotted names such
                    ' as as.Date are read as one word.
                    stword = ss.Substring(k - 1, 1)
                    stop_find = True

                    Select Case stword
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
                            stop_find = False
                    End Select

                    If stop_find = True Then Exit For

                    startword = k

                Next

                ' Example: in "x > mean" with the caret at 8, startword is 5, so
                ' Substring(4, 8 - 5 + 1) gives "mean".
                If startword > 0 Then myword = ss.Substring(startword - 1, cur_character - startword + 1)

                ' Copies only library, command and parameters of each entry whose command equals
                ' the word. An empty word matches nothing.
                Dim myfunc_temp As New List(Of R_Functions)

                For k As Integer = 0 To My.Application.R_Func.Count - 1

                    If My.Application.R_Func(k).Command = myword Then
                        myfunc_temp.Add(New R_Functions(My.Application.R_Func(k).Library, My.Application.R_Func(k).Command, My.Application.R_Func(k).Parameters, Nothing, Nothing))
                    End If
                Next

                If myfunc_temp.Count > 0 Then

                    ' Inserts the first match's parameter list at the caret. Example: after typing
                    ' "mean" and pressing F1, the text from the file's parameter column follows
                    ' the name. Nothing is inserted when no command matches.
                    myEditor.InsertText(myfunc_temp(0).Parameters)


                End If

            End If

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' The text is stored before the Try, so conds is updated even if styling throws.
    ''' </summary>
    Private Sub myeditor_TextChanged(ByVal sender As Object, ByVal e As FastColoredTextBoxNS.TextChangedEventArgs) _
        Handles myEditor.TextChanged


        If FirstLoad = False Then CurrentObject.conds = myEditor.Text

        Try

            If IsSyntaxHighlithing = True Then

                ' Only the changed range is cleared and restyled. Markers and styles from the old
                ' text there are removed, and the rest of the document keeps its styling.
                e.ChangedRange.ClearFoldingMarkers()
                'defind new folding markers
                e.ChangedRange.SetFoldingMarkers("{", "}")

                e.ChangedRange.ClearStyle()

                ' Multiline lets $ match at each line end, so every # comment runs to the end of
                ' its own line.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", RegexOptions.Singleline)
                ' The lazy .*? takes the shortest span between two quotes. In "a" + "b" that gives
                ' two strings, not one. Single-quoted text is not matched here.
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)

                ' Marks single symbol characters, such as brackets, comparison signs, arithmetic
                ' signs, commas and quote marks, with the operator style.
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)

                ' Matches a name with up to two dots followed directly by "(", including the
                ' bracket. Example: in "as.Date(x)", "as.Date(" matches the second alternative. In
                ' "a.b.c.d(", only "b.c.d(" matches.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline)  'e.g function
                ' Same shape as the function pattern but ending in "=". Example: "na.rm=" is
                ' coloured as an argument, and so is "x=" in "x==1", but not in "x == 1".
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline)

            End If

        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Used only by TextChangedDelayed to mark links.
    ''' </summary>
    Private blueStyle As New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)

    ''' <summary>
    ''' These values apply until Load_Editor replaces brushes and fonts from the settings.
    ''' </summary>
    Private CommentStyle As New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private OutPutStyle As New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private StringStyle As New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)

    Private FunctionStyle As New TextStyle(New System.Drawing.SolidBrush(
        System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent,
                                           System.Drawing.FontStyle.Bold)
    Private FunctionStyle2 As New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent,
                                            System.Drawing.FontStyle.Bold)

    Private ArgumentStyle As New TextStyle(New System.Drawing.SolidBrush(
        System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private UnknownFunctionStyle As New TextStyle(New System.Drawing.SolidBrush(
        System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)


    ''' <summary>
    ''' Only link styling happens here. Clearing blueStyle alone leaves the styles set by
    ''' TextChanged in place.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(ByVal sender As Object, ByVal e As FastColoredTextBoxNS.TextChangedEventArgs) _
        Handles myEditor.TextChangedDelayed

        Try
            If (IsSyntaxHighlithing = True) Then

                e.ChangedRange.ClearStyle(blueStyle)
                e.ChangedRange.SetStyle(blueStyle,
                                        "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")


            End If

        Catch

        End Try


    End Sub

    Private Sub myeditor_ToolTipNeeded(ByVal sender As Object, ByVal e As FastColoredTextBoxNS.ToolTipNeededEventArgs) _
        Handles myEditor.ToolTipNeeded
        Try

            If IsTooltip = True Then

                ' The editor's hovered word is the default title. It is replaced below only when a
                ' known command is found.
                e.ToolTipTitle = e.HoveredWord


                Dim cur_pos As Integer = e.Place.iLine
                Dim cur_character As Integer = e.Place.iChar

                Dim ss As String = myEditor.GetLine(cur_pos).Text.ToString

                ' Starts at the 1-based column of the hovered character, so it stays there when
                ' the character to its left is a delimiter.
                Dim startword As Integer = cur_character + 1
                Dim endword As Integer = -1
                Dim stword As String
                Dim stop_find As Boolean = False
                ' This is the same left scan as for F1, but startword stays at the hovered character
                ' when the one before it is a delimiter.
                For k = cur_character To 1 Step -1

                    stword = ss.Substring(k - 1, 1)
                    stop_find = True

                    Select Case stword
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
                            stop_find = False
                    End Select

                    If stop_find = True Then Exit For

                    startword = k

                Next

                stop_find = False

                ' Continues right from the hovered index under the same rule. endword is the
                ' 0-based index of the word's last character, or -1 when a delimiter is hovered.
                For k = cur_character To ss.Length - 1
                    stword = ss.Substring(k, 1)
                    stop_find = True

                    Select Case stword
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
                            stop_find = False
                    End Select

                    If stop_find = True Then Exit For

                    endword = k
                Next

                Dim myword As String = ""
                ' A word is only taken when the hovered character itself is not a delimiter, since
                ' endword then stays -1.
                If endword > -1 And startword > -1 Then
                    ' The word spans startword - 1 through endword, hence the +2. Example: for
                    ' "x(mean)" hovered at 3, startword is 3 and endword 5, and Substring(2, 4)
                    ' gives "mean".
                    myword = ss.Substring(startword - 1, endword - startword + 2)
                    ' The loop does not stop at a match, so when a command is listed more than
                    ' once, the last entry's package and description are shown.
                    For k As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(k).Command = myword Then
                            e.ToolTipTitle = myword
                            e.ToolTipText = "Package: " & My.Application.R_Func(k).Library & vbCrLf &
                                            "Description: " & My.Application.R_Func(k).Description & vbCrLf &
                                            vbCrLf & My.Application.R_Func(k).Command &
                                            My.Application.R_Func(k).Parameters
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
    ''' The Tag picks a template that uses _Col_ as a placeholder for the column the user fills in.
    ''' A Tag with no template is inserted as it is, and an empty Tag does nothing.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        If sender.Tag <> "" Then

            If sender.Tag = "String_StartsWith" Then
                myEditor.InsertText(
                    "startsWith(_Col_, c(""value""))")
            ElseIf sender.Tag = "String_EndsWith" Then
                myEditor.InsertText(
                    "endsWith(_Col_, c(""value""))")
            ElseIf sender.Tag = "String_Contains" Then
                myEditor.InsertText(
                    "grepl(""value"",_Col_)")
            ElseIf sender.Tag = "String_Equal" Then
                myEditor.InsertText(
                    "_Col_ == c(""value"")")

            ElseIf sender.Tag = "Date_Range" Then
                ' The dates are parsed with the day-month-year format given. Strict > and < leave
                ' out both end days, while Date_DateFrom below uses >= and keeps its start day.
                myEditor.InsertText(
                    "_Col_ > (as.Date('01-01-2010','%d-%m-%Y')) & _Col_ < (as.Date('31-12-2010','%d-%m-%Y'))")

            ElseIf sender.Tag = "Date_DateFrom" Then
                myEditor.InsertText(
                    "_Col_ >= (as.Date('01-01-2010','%d-%m-%Y'))")
            ElseIf sender.Tag = "Date_Years" Then
                ' strftime turns each date into the text named by the format: %Y is the four-digit
                ' year, %m the two-digit month and %W the week number. That text is then tested
                ' with %in% against the quoted values.
                myEditor.InsertText(
                    "strftime(as.Date(_Col_,'%d-%m-%Y'),format=""%Y"") %in% c(""2012"", ""2013"")")
            ElseIf sender.Tag = "Date_Months" Then
                myEditor.InsertText(
                    "strftime(as.Date(_Col_,'%d-%m-%Y'),format=""%m"") %in% c(""01"",""02"")")
            ElseIf sender.Tag = "Date_Weeks" Then
                myEditor.InsertText(
                    "strftime(as.Date(_Col_,'%d-%m-%Y'),format=""%W"") %in% c(""01"",""02"")")
            ElseIf sender.Tag = "Date_DayofWeek" Then
                ' weekdays gives the day name of each parsed date, which is tested against the
                ' listed names.
                myEditor.InsertText(
                    "weekdays(as.Date(_Col_,'%d-%m-%Y')) %in% c(""Monday"")")

            ElseIf sender.Tag = "hta" Then


                ' Keeps rows whose value is above the column mean.
                myEditor.InsertText(
                    "_Col_ > mean(_Col_)")

            ElseIf sender.Tag = "sel_out" Then

                ' boxplot.stats(...)$out holds the values it counts as outliers. This template
                ' keeps only those, and rem_out's leading ! keeps all others.
                myEditor.InsertText(
                    "(_Col_ %in% c(boxplot.stats(_Col_)$out))")
            ElseIf sender.Tag = "rem_out" Then

                myEditor.InsertText(
                    "!(_Col_ %in% c(boxplot.stats(_Col_)$out))")
            Else

                myEditor.InsertText(sender.Tag)
            End If


            ' Returns keyboard focus to the editor after the menu click, so typing can go on at
            ' the inserted text.
            myEditor.Focus()
        End If

    End Sub


End Class
