' Property panel that edits one data_summarize step: it shows the step's output column name,
' aggregate function, source column and a free-form summary expression, and writes each change
' back to CurrentObject. On its first Loaded event it fills the controls from CurrentObject and
' lists the columns of the nearest earlier enabled step that has output columns. It then calls
' Load_Editor to set up the FastColoredTextBox with autocomplete and with colours read from the
' application settings. The firstLoad flag is shared by all change handlers, so that filling the
' controls during loading writes nothing back. The editor's key, text-change and tooltip handlers
' share one R function table in My.Application.R_Func, which is filled once per run from a
' tab-separated file beside the executable.
Imports System.Text.RegularExpressions
Imports FastColoredTextBoxNS
Imports System
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Data

Public Class prop_data_summarize

    ''' <summary>
    ''' The step this panel edits. It must be assigned before the Loaded event, because loading
    ''' reads its fields and its parent's object list.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_summarize
    ''' <summary>
    ''' True until the first Loaded pass finishes. The change handlers check it so that control
    ''' values set during loading are not written back to CurrentObject. Loaded checks it so that a
    ''' later Loaded event, which WPF raises whenever the control re-enters the visual tree, does
    ''' not add the menu items a second time.
    ''' </summary>
    Private firstLoad As Boolean = True
    'Tooltip for functions
    Public IsTooltip As Boolean = True
    'Synatx highlighting for textbox
    Public IsSyntaxHighlithing As Boolean = True
    Public tx_pkgss As String
    Public tx_obj As String
    Public tx_hlp As String
    'Color definitions for Syntax
    Private blueStyle As TextStyle = New TextStyle(Brushes.Blue, Brushes.Transparent, System.Drawing.FontStyle.Underline) 'Color for Web Links/URLs
    Private CommentStyle As TextStyle = New TextStyle(Brushes.Green, Brushes.Transparent, System.Drawing.FontStyle.Regular) 'Color for Coments
    Private OutPutStyle As TextStyle = New TextStyle(Brushes.Red, Brushes.Transparent, System.Drawing.FontStyle.Regular) 'Color for Output
    Private StringStyle As TextStyle = New TextStyle(Brushes.Brown, Brushes.Transparent, System.Drawing.FontStyle.Regular) 'Color for Strings & Chars
    Private FunctionStyle As TextStyle = New TextStyle(New SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), Brushes.Transparent, System.Drawing.FontStyle.Bold) 'Color for Known Functions
    Private FunctionStyle2 As TextStyle = New TextStyle(Brushes.Blue, Brushes.Transparent, System.Drawing.FontStyle.Bold) 'Color for Mathematical Sympols/Parenthesis/Brackets 
    Private ArgumentStyle As TextStyle = New TextStyle(New SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), Brushes.Transparent, System.Drawing.FontStyle.Regular) 'Color for Argument
    Private UnknownFunctionStyle As TextStyle = New TextStyle(New SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), Brushes.Transparent, System.Drawing.FontStyle.Regular) 'Color for Unknown Function

    ''' <summary>
    ''' The order of steps matters here. The R function table must exist before Load_Editor builds
    ''' autocomplete items from it. firstLoad is cleared last, so the change handlers ignore every
    ''' control assignment made above.
    ''' </summary>
    Private Sub prop_data_summarize_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            'Load snippets if necesary
            If Functions.FirstConsoleStart = True Then
                ' The function table is read once per application run. Functions.FirstConsoleStart
                ' is cleared afterwards even when the file is missing, so a later panel does not
                ' try again.
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                    Using myStreamReader As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                    Dim Cline As String
                    'Skip first line, i.e. headers
                    Cline = myStreamReader.ReadLine
                    Do
                        Cline = myStreamReader.ReadLine
                        If Cline Is Nothing Then Exit Do
                        'Parse line
                        Dim Vals() As String
                        ' Each line is split on tabs and needs at least five fields. The F1
                        ' handler calls the constructor as (library, command, parameters, …), so
                        ' field 1 is the library, field 0 the command and field 2 the parameter
                        ' text; field 4 is a text and field 3 a flag.
                        Vals = Cline.Split(vbTab)
                        ' Short lines are skipped, so the index reads below cannot go out of
                        ' range.
                        If Vals.Length < 5 Then Continue Do
                        'Loop through vales
                        If Vals(2) = "NA" Then Vals(2) = "()"
                        ' Each "NA" is replaced by a default: missing parameters become "()", a
                        ' missing text becomes empty and a missing flag becomes FALSE. Example:
                        ' the fields "sd", "stats", "NA", "NA", "NA" give parameters "()", flag
                        ' False and an empty text.
                        If Vals(4) = "NA" Then Vals(4) = ""
                        If Vals(3) = "NA" Then Vals(3) = "FALSE"
                        ' Boolean.TryParse accepts "True" and "False" in any letter case, so
                        ' "TRUE" passes. Any other value skips the line, so CBool below cannot
                        ' throw.
                        If Not Boolean.TryParse(Vals(3), Nothing) Then Continue Do

                        Dim addFun As R_Functions
                        addFun = New R_Functions(Vals(1), Vals(0), Vals(2), Vals(4), CBool(Vals(3)))
                        ' Entries are appended to the shared list, so duplicate commands from the
                        ' file are kept. The F1 handler then uses the first match and the tooltip
                        ' handler the last.
                        My.Application.R_Func.Add(addFun)
                    Loop
                    End Using

                End If
                Functions.FirstConsoleStart = False
            End If

            ' Setting Text raises TextChanged, which highlights the text. Because firstLoad is
            ' still True, the text is not written back.
            myEditor.Text = CurrentObject.CustomSum

            txt_name.Text = CurrentObject.ColumnName

            ' The aggregate choices are a fixed list. It is sorted with the default string
            ' comparer before it is shown.
            Dim fun_names As New List(Of String)
            fun_names.Add("mean")
            fun_names.Add("median")
            fun_names.Add("sd")
            fun_names.Add("IQR")
            fun_names.Add("mad")
            fun_names.Add("min")
            fun_names.Add("max")
            fun_names.Add("first")
            fun_names.Add("last")
            fun_names.Add("n_distinct")

            fun_names.Sort()

            cb_function.ItemsSource = fun_names

            ' In VB a Nothing value compares equal to "", so an unset function is also skipped. A
            ' stored name that is not in the list leaves the box with no selection.
            If (CurrentObject.AggregateFunction <> "") Then
                cb_function.SelectedItem = CurrentObject.AggregateFunction
            End If

            Dim var_names As New List(Of String)

            'Find the last enabled dataset who is not empty and generate variable list
            Dim currentIndex As Integer = 0
            Dim lastIndex As Integer = 0

            'Find the object index
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' The step at position 0 has no predecessor, and a step missing from the list gets
            ' index -1; neither gets a variable list or menu. Otherwise the search walks backwards
            ' and takes the nearest earlier step that is enabled and has output columns. If none
            ' qualifies, lastIndex keeps 0 and the first step's columns are listed. Example: at
            ' index 3 with step 2 disabled, step 1 is used if it has columns.
            If currentIndex > 0 Then
                'Loops up to find an enabled and non-empty datset
                For i As Integer = currentIndex - 1 To 0 Step -1
                    ' VB's And evaluates both operands, so Info.Final_Columns is read even for
                    ' disabled steps.
                    If (CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0) Then
                        lastIndex = i
                        Exit For
                    End If
                Next

                For i As Integer = 0 To (CurrentObject.parent.Objects(lastIndex).Info.Final_Columns.count) - 1
                    var_names.Add(CurrentObject.parent.Objects(lastIndex).Info.Final_Columns(i))
                Next


                cb_variable.ItemsSource = var_names

                ' The saved source column is selected again only if that column still exists
                ' upstream. Otherwise the box stays empty while CurrentObject.Column keeps its old
                ' value.
                If (CurrentObject.Column <> "") Then
                    If var_names.Contains(CurrentObject.Column) = True Then
                        cb_variable.SelectedItem = CurrentObject.Column
                    End If
                End If

                'Add submenu items
                For i As Integer = 0 To var_names.Count - 1
                    ' Each column also becomes a menu item. Its Tag holds the name that
                    ' SetVarialbe inserts into the editor.
                    Dim NewM As System.Windows.Controls.MenuItem = New System.Windows.Controls.MenuItem

                    NewM.Header = var_names(i).ToString
                    NewM.Tag = var_names(i).ToString
                    AddHandler NewM.Click, AddressOf SetVarialbe

                    mnu_vars.Items.Add(NewM)

                Next

            End If

            Call Load_Editor()

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' SelectedItem is an Object and is converted to String when it is assigned to Column.
    ''' </summary>
    Private Sub cb_variable_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = True Then
            Exit Sub
        End If
        CurrentObject.Column = cb_variable.SelectedItem
    End Sub

    Private Sub cb_function_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = True Then
            Exit Sub
        End If

        ' With no selection this is Nothing. Loaded's <> "" test treats that like an empty string
        ' on the next load.
        Dim newname As String = cb_function.SelectedItem

        CurrentObject.AggregateFunction = newname
    End Sub

    ''' <summary>
    ''' After loading, the output column name is stored on every keystroke.
    ''' </summary>
    Private Sub txt_name_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = True Then Exit Sub

        CurrentObject.ColumnName = txt_name.Text
    End Sub

    ''' <summary>
    ''' Inserts the clicked column name at the caret. sender is late-bound, so its Tag is read at
    ''' run time.
    ''' </summary>
    Private Sub SetVarialbe(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        myEditor.InsertText(sender.Tag)

    End Sub


#Region "Editor"
    ''' <summary>
    ''' Pairs a name with a WPF colour. myBackground builds a new SolidColorBrush on every read, so
    ''' a changed Color shows the next time it is read.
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

        Public Property Color As Windows.Media.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Windows.Media.Color)
                m_Color = value
            End Set
        End Property

        Public Sub New(ByVal Name As String, ByVal Color As Windows.Media.Color)
            m_Name = Name
            m_Color = Color
        End Sub

        Public ReadOnly Property myBackground As System.Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(m_Color)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Sets up the editor in this order: autocomplete items, then the colour and font of each
    ''' highlighting style, then the editor's own colours. Each colour setting is a string parsed by
    ''' the WPF ColorConverter (for example "#FF2B91AF") and copied channel by channel into a
    ''' System.Drawing colour. Any exception ends the method silently, so styles after a bad setting
    ''' keep their earlier values.
    ''' </summary>
    Public Sub Load_Editor()
        Try
            Dim myColor As Windows.Media.Color

            myEditor.ShowFoldingLines = True

            'Setup Autocomplete Menu entries
            Dim List_of_R_Functions As New List(Of R_Functions)

            List_of_R_Functions.AddRange(My.Application.R_Func)

            ' Autocomplete items are built once for the whole application and reused by every
            ' later editor. Each item's tooltip title names the package, and its text gives the
            ' description, then the command joined to its parameter text.
            If My.Application.R_Autocomplete.Count = 0 Then
                If List_of_R_Functions.Count > 0 Then
                    For i As Integer = 0 To List_of_R_Functions.Count - 1
                        My.Application.R_Autocomplete.Add(New FastColoredTextBoxNS.AutocompleteItem(List_of_R_Functions(i).Command, 0, List_of_R_Functions(i).Command, "Package: " & List_of_R_Functions(i).Library & vbCrLf, List_of_R_Functions(i).Description & vbCrLf & List_of_R_Functions(i).Command & List_of_R_Functions(i).Parameters))
                    Next

                End If
            End If

            Dim popupMenu As AutocompleteMenu = New AutocompleteMenu(myEditor)
            popupMenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' With MinFragmentLength 1 the menu can open after a single typed character.
            ' AppearInterval and ToolTipDuration are in milliseconds.
            popupMenu.MinFragmentLength = 1
            popupMenu.AppearInterval = 5
            popupMenu.AutoSize = True
            popupMenu.HoveredColor = System.Drawing.Color.Yellow
            popupMenu.ToolTipDuration = 50000

            'Load custom R functions for highligh
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
            ArgumentStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
            ArgumentStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            ' Font styles are matched against the ToString text of a stored ComboBoxItem. A value
            ' that matches none of the five cases leaves the style's font as it was.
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

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
            FunctionStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
            FunctionStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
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

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
            UnknownFunctionStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
            UnknownFunctionStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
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

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
            FunctionStyle2.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
            FunctionStyle2.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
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

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
            StringStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
            StringStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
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

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)
            CommentStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
            CommentStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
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

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)
            OutPutStyle.ForeBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
            OutPutStyle.BackgroundBrush = New SolidBrush(System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B))
            Select Case My.Application.Faster_Settings.Console_Syntax_Output_FontStyle.ToString
                Case "System.Windows.Controls.ComboBoxItem: Bold" : OutPutStyle.FontStyle = System.Drawing.FontStyle.Bold
                Case "System.Windows.Controls.ComboBoxItem: Italic" : OutPutStyle.FontStyle = System.Drawing.FontStyle.Italic
                Case "System.Windows.Controls.ComboBoxItem: Regular" : OutPutStyle.FontStyle = System.Drawing.FontStyle.Regular
                Case "System.Windows.Controls.ComboBoxItem: Strikeout" : OutPutStyle.FontStyle = System.Drawing.FontStyle.Strikeout
                Case "System.Windows.Controls.ComboBoxItem: Underline" : OutPutStyle.FontStyle = System.Drawing.FontStyle.Underline
            End Select

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            ' These two settings colour the editor as a whole, not a style.
            myEditor.BackColor = System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B)
            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            myEditor.ForeColor = System.Drawing.Color.FromArgb(myColor.A, myColor.R, myColor.G, myColor.B)

            myColor = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)

        Catch ex As Exception
            'Just swallow
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+L clears the editor only when Control is the sole modifier. Clearing raises
    ''' TextChanged, which also empties CustomSum. Exceptions are swallowed, so a key press never
    ''' stops the editor.
    ''' </summary>
    Private Sub myeditor_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles myEditor.KeyDown
        Try
            If e.KeyCode = Keys.L And e.Modifiers = Keys.Control Then
                myEditor.Text = ""
            End If

            ' F5 appends the selected text and a line break at the end of the editor. It then
            ' sends the same text to Functions.StreamInput, followed by one more line break. With
            ' nothing selected, only the line breaks are sent.
            If e.KeyCode = Keys.F5 Then
                Dim selCode As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(selCode & vbCrLf, True)
                Functions.StreamInput(selCode & vbCrLf)
                Functions.StreamInput(vbCrLf)

            End If

            'F1 for Command Help
            If e.KeyCode = Keys.F1 Then

                ' F1 takes the word that ends at the caret and inserts the parameter text of the
                ' first R function whose command is exactly that word.
                Dim fun_name As String = ""

                Dim i_line As Integer
                Dim i_char As Integer

                i_line = myEditor.Selection.Start.iLine
                i_char = myEditor.Selection.Start.iChar

                Dim temp_str As String = myEditor.GetLineText(i_line).ToString
                Dim current As String
                Dim last_found = 0

                Dim isWordChar As Boolean = False

                ' i is 1-based, so the character at index i-1 is the one examined. Example: in "x
                ' <- mean" with the caret after "mean" (iChar 9), the scan stops at the space at
                ' index 4 with last_found at 6, so fun_name is Substring(5, 4) = "mean". Only the
                ' part left of the caret counts: a caret after "me" gives "me".
                For i As Integer = i_char To 1 Step -1
                    current = temp_str.Substring(i - 1, 1)
                    isWordChar = False
                    Select Case current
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
                        Case "#" '### Known issue with highligh and comments
                        Case "|"
                        Case "\"
                        Case "~"
                        Case "^"
                        Case Else : isWordChar = True
                    End Select

                    If isWordChar = False Then
                        Exit For
                    End If

                    last_found = i

                Next

                ' last_found stays 0 when the caret is at the line start or right after a
                ' separator, and fun_name then stays empty.
                If last_found > 0 Then
                    fun_name = temp_str.Substring(last_found - 1, i_char - last_found + 1)
                End If

                Dim CLibs As New List(Of R_Functions)

                For i As Integer = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(i).Command = fun_name Then
                        CLibs.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, False))
                    End If
                Next
                If CLibs.Count > 0 Then
                    ' The text goes in at the caret, so "mean" is followed directly by whatever
                    ' parameter text is stored for it.
                    myEditor.InsertText(CLibs(0).Parameters)
                End If

            End If
        Catch ex As Exception
            'Just swallow
        End Try
    End Sub

    ''' <summary>
    ''' After loading, the text is saved to CustomSum. Then only the changed range is
    ''' re-highlighted: folding markers on braces, then the comment, output, string, symbol, call
    ''' and argument patterns. Example: in "mean(x, na.rm=TRUE)" the call pattern marks "mean(" and
    ''' the argument pattern marks "na.rm=". "na.rm = TRUE" gets no argument style, because the
    ''' pattern needs the name directly before "=".
    ''' </summary>
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged
        If firstLoad = False Then
            CurrentObject.CustomSum = myEditor.Text
        End If

        Try
            If IsSyntaxHighlithing Then
                e.ChangedRange.ClearFoldingMarkers()
                e.ChangedRange.SetFoldingMarkers("{", "}")
                e.ChangedRange.ClearStyle()
                ' A comment covers only the rest of its own line.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline) 'Comments with #
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", RegexOptions.Singleline) 'Output Styles
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline) 'Strings between ""
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline) 'Formatting symbols styles
                ' Matches a name with up to two dotted prefixes directly before "(", so both
                ' "stats.sd(" and "first(" match. In "dplyr::first(" only "first(" matches, since
                ' ":" is not a word character.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", RegexOptions.Singleline) 'Unknown functions
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", RegexOptions.Singleline) 'Argument

            End If

        Catch ex As Exception
            'Just Swallow
        End Try
    End Sub

    ''' <summary>
    ''' Runs once typing pauses and marks http, https and ftp links in the changed range. It clears
    ''' only the link style first, so the other styles stay.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChangedDelayed
        Try
            If IsSyntaxHighlithing Then
                e.ChangedRange.ClearStyle(blueStyle)
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?") 'URLs, web links
            End If
        Catch ex As Exception
            'Just Swallow
        End Try
    End Sub

    ''' <summary>
    ''' Scans left and right from the hovered position, using the same separator set as the F1
    ''' handler. If the word found equals a command in the function table, the tooltip shows its
    ''' package, description and signature; with several matches the last one wins. Otherwise the
    ''' title is just the hovered word.
    ''' </summary>
    Private Sub myeditor_ToolTipNeeded(sender As Object, e As ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If IsTooltip Then

                e.ToolTipTitle = e.HoveredWord
                Dim i_Line As Integer
                Dim i_char As Integer

                i_Line = e.Place.iLine
                i_char = e.Place.iChar

                Dim temp_str As String = myEditor.GetLine(i_Line).Text.ToString
                Dim current As String
                Dim last_found = -1

                Dim isWordChar As Boolean = False

                For i As Integer = i_char To 1 Step -1
                    current = temp_str.Substring(i - 1, 1)
                    isWordChar = False
                    Select Case current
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
                        Case "#" '### Known issue with highligh and comments
                        Case "|"
                        Case "\"
                        Case "~"
                        Case "^"
                        Case Else : isWordChar = True
                    End Select

                    If isWordChar = False Then
                        Exit For
                    End If

                    last_found = i

                Next

                ' If the character at the hovered position is a separator, next_found stays -1.
                ' Hovering at position 0 leaves last_found at -1. Either case skips the lookup.
                Dim next_found = -1

                isWordChar = False

                For i As Integer = i_char To temp_str.Length - 1
                    current = temp_str.Substring(i, 1)
                    isWordChar = False
                    Select Case current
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
                        Case "#" '### Known issue with highligh and comments
                        Case "|"
                        Case "\"
                        Case "~"
                        Case "^"
                        Case Else : isWordChar = True
                    End Select

                    If isWordChar = False Then
                        Exit For
                    End If

                    next_found = i

                Next

                If next_found > -1 And last_found > -1 Then
                    ' last_found is the 1-based position of the word's first character and
                    ' next_found the 0-based index of its last, which is why the length is
                    ' next_found - last_found + 2. Example: in "x mean(y)" hovered at iChar 4,
                    ' last_found is 3 and next_found is 5, giving Substring(2, 4) = "mean".
                    Dim fun_name As String = temp_str.Substring(last_found - 1, next_found - last_found + 2)
                    For i As Integer = 0 To My.Application.R_Func.Count - 1
                        If My.Application.R_Func(i).Command = fun_name Then
                            e.ToolTipTitle = fun_name
                            e.ToolTipText = "Package: " & My.Application.R_Func(i).Library & vbCrLf & "Description: " & My.Application.R_Func(i).Description & vbCrLf & vbCrLf & My.Application.R_Func(i).Command & My.Application.R_Func(i).Parameters
                        End If
                    Next
                Else
                    e.ToolTipTitle = e.HoveredWord
                    e.ToolTipTitle = e.HoveredWord
                End If
            End If
        Catch ex As Exception
            'Just Swallow
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a template expression at the caret, chosen by the clicked item's Tag. Each template
    ''' assigns a summary of Col_A to new_col, so both names are edited by hand afterwards.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        Dim myCode As String
        Select Case sender.Tag
            Case Is = "first" : myCode = "new_col=dplyr::first(Col_A, order_by = NULL)"
            Case Is = "IQR" : myCode = "new_col=IQR(Col_A, na.rm = FALSE)"
            Case Is = "last" : myCode = "new_col=dplyr::last(Col_A, order_by = NULL)"
            Case Is = "max" : myCode = "new_col=max(Col_A, na.rm = FALSE)"
            Case Is = "mean" : myCode = "new_col=mean(Col_A, na.rm = FALSE)"
            Case Is = "median" : myCode = "new_col=median(Col_A, na.rm = FALSE)"
            Case Is = "min" : myCode = "new_col=min(Col_A, na.rm = FALSE)"
            Case Is = "n" : myCode = "new_col=n()"
            Case Is = "n-th" : myCode = "new_col=dplyr::nth(Col_A, n=5, order_by = NULL)"
            Case Is = "n distinct" : myCode = "new_col=dplyr::n_distinct(Col_A, na.rm = FALSE)"
            Case Is = "sd" : myCode = "new_col=sd(Col_A, na.rm = FALSE)"
            Case Is = "var" : myCode = "new_col=var(Col_A, na.rm = FALSE)"

        End Select

        myEditor.InsertText(myCode)

    End Sub
#End Region
End Class
