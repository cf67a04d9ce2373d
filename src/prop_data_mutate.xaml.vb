' Hosts a script editor for the object in CurrentObject, with R function autocompletion, syntax
' coloring, tooltips, key commands and snippet menus. On its first Loaded event it reads a
' tab-separated function list into the shared My.Application.R_Func, at most while the shared
' FirstConsoleStart flag is still True. It then puts the script into the editor and fills the
' variables menu with the column names of an earlier object in the parent's list. Load_Editor
' builds the shared autocomplete items from R_Func and applies the colors and font styles from
' settings. After that, every edit is copied back to CurrentObject.script and the changed range is
' restyled, while the F1 key and tooltips look up the word at the caret or mouse in R_Func.
Imports Xceed.Wpf.AvalonDock.Controls
Imports Xceed.Wpf.AvalonDock.Layout
Imports System.Collections.Concurrent
Imports System.Windows.Threading
Imports unvell.ReoGrid
Imports System.IO
Imports FastColoredTextBoxNS


Public Class prop_data_mutate
    Inherits UserControl

    ''' <summary>
    ''' Late-bound. The code reads script and parent.Objects from it and writes script back, so it
    ''' must be set before the control's Loaded event fires.
    ''' </summary>
    Public CurrentObject As Object
    ''' <summary>
    ''' Stays True until the first Loaded has run. While it is True, TextChanged does not copy the
    ''' editor text back into CurrentObject.script, so setting the text during load is not written
    ''' back.
    ''' </summary>
    Dim firstLoad As Boolean = True
    ''' <summary>
    ''' Checked on every ToolTipNeeded event. When False, the editor shows no custom tooltip.
    ''' </summary>
    Public IsTooltip As Boolean = True
    ''' <summary>
    ''' Gates both the immediate restyling in TextChanged and the URL underlining in
    ''' TextChangedDelayed.
    ''' </summary>
    Public IsSyntaxHighlithing As Boolean = True

    Public tx_pkgss As String        'Package Name
    Public tx_obj As String            'Object Name
    Public tx_hlp As String         'Object Description

    ''' <summary>
    ''' Used only to underline URLs in TextChangedDelayed. Load_Editor does not touch it, so it
    ''' keeps these initial values.
    ''' </summary>
    Private blueStyle As New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' These are only the starting values. Load_Editor overwrites the fore brush, background brush
    ''' and font style of this and the following styles from settings.
    ''' </summary>
    Private CommentStyle As New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private OutPutStyle As New TextStyle(System.Drawing.Brushes.Red, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private StringStyle As New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private FunctionStyle As New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 43, 145, 175)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private FunctionStyle2 As New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Private ArgumentStyle As New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 92, 92, 92)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Private UnknownFunctionStyle As New TextStyle(New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80, 156, 167)), System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)

    ''' <summary>
    ''' Pairs a display name with a WPF color.
    ''' </summary>
    Public Class R_Color
        Private m_Name As String
        Private m_Color As Color
        Public Property [Name]() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
        Public Property [Color]() As Color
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
        ''' <summary>
        ''' Builds a new brush on every read, so two reads return two separate brush objects.
        ''' </summary>
        Public ReadOnly Property myBackground() As System.Windows.Media.SolidColorBrush
            Get
                Return New SolidColorBrush(Color)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A WPF element can raise Loaded more than once. The firstLoad check lets the body run only on
    ''' the first time.
    ''' </summary>
    Private Sub prop_data_mutate_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then

            'Load Functions Memory
            If FirstConsoleStart = True Then
                ' The file is looked up next to the application executable. If it is missing,
                ' R_Func stays as it was, and the flag below is still cleared, so the file is not
                ' tried again.
                If File.Exists(My.Application.Info.DirectoryPath & "\fun_All.txt") Then
                    Using sr As New StreamReader(My.Application.Info.DirectoryPath & "\fun_All.txt")
                    ' Skips the first line as a header.
                    sr.ReadLine()
                    Dim line As String

                    Do While True
                        line = sr.ReadLine

                        ' ReadLine returns Nothing at the end of the stream, which ends the loop.
                        If line Is Nothing Then Exit Do


                        Dim splt() As String
                        ' Each line is tab-separated. Field 1 goes to the first constructor
                        ' argument (Library, as the F1 handler shows), field 0 to the second
                        ' (Command), field 2 to Parameters, field 3 is a flag, and field 4 is a
                        ' text. A line with fewer than five fields is skipped.
                        splt = line.Split(vbTab)
                        If splt.Length < 5 Then Continue Do
                        ' "NA" placeholders are replaced before the object is built. For example,
                        ' the line mean, base, NA, NA, NA gives Library base, Command mean,
                        ' Parameters "()", an empty description and a False flag.
                        If splt(2) = "NA" Then splt(2) = "()"
                        If splt(4) = "NA" Then splt(4) = ""
                        If splt(3) = "NA" Then splt(3) = "FALSE"
                        ' TryParse ignores case, so TRUE, True and true all pass, as does the
                        ' FALSE substituted just above.
                        If Not Boolean.TryParse(splt(3), Nothing) Then Continue Do

                        ' CType accepts only a Boolean-convertible string such as TRUE or FALSE;
                        ' a line with any other value in field 3 is skipped above.
                        Dim fc As New R_Functions(splt(1), splt(0), splt(2), splt(4), CType(splt(3), Boolean))

                        ' Appends without checking for duplicates. Only the FirstConsoleStart flag
                        ' stops the list from being loaded twice.
                        My.Application.R_Func.Add(fc)
                    Loop
                    End Using

                End If
                ' Cleared after the attempt whether or not the file existed, so later instances
                ' skip the file read.
                FirstConsoleStart = False
            End If

            ' Setting Text raises TextChanged, which colors the loaded script. firstLoad is still
            ' True at this point, so the text is not written back.
            myEditor.Text = CurrentObject.script
            Dim var_list As New List(Of String)
            Dim obj_indx As Integer = 0
            Dim src_indx As Integer
            ' IndexOf returns 0 for the first object and -1 if the object is absent. In both cases
            ' the block below is skipped and the variables menu stays empty.
            obj_indx = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If obj_indx > 0 Then
                ' Walks backwards to the nearest earlier object that is enabled and has at least
                ' one final column. If none matches, src_indx keeps its default of 0.
                For i = obj_indx - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        src_indx = i
                        Exit For
                    End If
                Next
                ' Late-bound: count and indexing are resolved at run time on whatever
                ' Final_Columns holds.
                For j As Integer = 0 To CurrentObject.parent.Objects(src_indx).Info.Final_Columns.count - 1
                    var_list.Add(CurrentObject.parent.Objects(src_indx).Info.Final_Columns(j))
                Next


                ' Each column name becomes a menu item whose Tag holds the same name. SetVarialbe
                ' inserts that Tag at the caret.
                For i = 0 To var_list.Count - 1
                    Dim newvar As New MenuItem
                    newvar.Header = var_list(i).ToString
                    newvar.Tag = var_list(i).ToString
                    AddHandler newvar.Click, AddressOf SetVarialbe
                    mnu_vars.Items.Add(newvar)
                Next


            End If


            ' Runs after the variables menu is built and only once, because the surrounding block
            ' is guarded by firstLoad.
            Load_Editor()
            ' Same variable as firstLoad, since Visual Basic ignores case. From here on, every
            ' edit is copied into CurrentObject.script.
            firstload = False

        End If
    End Sub
    Private Sub SetVarialbe(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The late-bound sender is the clicked MenuItem, and its Tag is the column name set in the
        ' Loaded handler.
        myEditor.InsertText(sender.Tag)
    End Sub
    ''' <summary>
    ''' Builds the shared autocomplete items once for the application, attaches an autocomplete menu
    ''' to the editor, and copies colors and font styles from settings into the style fields. An
    ''' exception in any step is caught at the end, so the steps after it are skipped and those
    ''' styles keep their earlier values.
    ''' </summary>
    Sub Load_Editor()
        Try
            myEditor.ShowFoldingLines = True

            ' Works on a copy so that the loop below reads a stable snapshot of the shared list.
            Dim tmpR_Func As New List(Of Norvetix.R_Functions)
            tmpR_Func.AddRange(My.Application.R_Func)

            ' Filled only when the shared list is still empty and functions exist. If R_Func was
            ' empty at the first call, autocompletion stays empty. Example: Command mean, Library
            ' base gives the menu text mean, the tooltip title "Package: base" and the tooltip
            ' text made of the description, a newline and mean() .
            If My.Application.R_Autocomplete.Count = 0 AndAlso tmpR_Func.Count > 0 Then
                For i As Integer = 0 To tmpR_Func.Count - 1
                    My.Application.R_Autocomplete.Add(New AutocompleteItem(tmpR_Func(i).Command, 0, tmpR_Func(i).Command, "Package: " & tmpR_Func(i).Library + vbNewLine, tmpR_Func(i).Description & vbNewLine & tmpR_Func(i).Command & tmpR_Func(i).Parameters))
                Next
            End If

            Dim autocompleteMenu As New AutocompleteMenu(myEditor)

            autocompleteMenu.Items.SetAutocompleteItems(My.Application.R_Autocomplete)
            ' The menu opens after one typed character and 5 milliseconds. Its tooltips stay for
            ' 50000 milliseconds.
            autocompleteMenu.MinFragmentLength = 1
            autocompleteMenu.AppearInterval = 5
            autocompleteMenu.AutoSize = True
            autocompleteMenu.HoveredColor = System.Drawing.Color.Yellow
            autocompleteMenu.ToolTipDuration = 50000

            Dim convertFromString As Object

            ' ConvertFromString returns a boxed WPF Color. If it returns Nothing, the If falls
            ' back to a default Color with all channels zero. A string that cannot be parsed
            ' throws and ends Load_Editor in the Catch.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_ForeColor)
            Dim color_arguments_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            ' FastColoredTextBox draws with GDI+, so the WPF color is copied channel by channel
            ' into a System.Drawing brush.
            ArgumentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_arguments_fore.A, color_arguments_fore.R, color_arguments_fore.G, color_arguments_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Arguments_BackColor)
            Dim color_arguments_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            ArgumentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_arguments_back.A, color_arguments_back.R, color_arguments_back.G, color_arguments_back.B))

            ' The setting is compared by its ToString text, which for a ComboBoxItem has the form
            ' "System.Windows.Controls.ComboBoxItem: Bold". Any other text matches no case and
            ' leaves the font style unchanged. The same pattern repeats for each style below.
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

            ' The KnownFunctions settings drive FunctionStyle.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_ForeColor)
            Dim color_KnownFunctions_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            FunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_KnownFunctions_fore.A, color_KnownFunctions_fore.R, color_KnownFunctions_fore.G, color_KnownFunctions_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_KnownFunctions_BackColor)
            Dim color_KnownFunctions_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            FunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_KnownFunctions_back.A, color_KnownFunctions_back.R, color_KnownFunctions_back.G, color_KnownFunctions_back.B))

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

            ' The UnKnownFunctions settings drive UnknownFunctionStyle. TextChanged uses that
            ' style to paint names followed by an opening parenthesis.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_ForeColor)
            Dim color_UnKnownFunctions_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            UnknownFunctionStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_UnKnownFunctions_fore.A, color_UnKnownFunctions_fore.R, color_UnKnownFunctions_fore.G, color_UnKnownFunctions_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_UnKnownFunctions_BackColor)
            Dim color_UnKnownFunctions_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            UnknownFunctionStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_UnKnownFunctions_back.A, color_UnKnownFunctions_back.R, color_UnKnownFunctions_back.G, color_UnKnownFunctions_back.B))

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

            ' The Basic settings drive FunctionStyle2. TextChanged uses that style to paint single
            ' operator and bracket characters.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_ForeColor)
            Dim color_Basic_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            FunctionStyle2.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_Basic_fore.A, color_Basic_fore.R, color_Basic_fore.G, color_Basic_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Basic_BackColor)
            Dim color_Basic_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            FunctionStyle2.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_Basic_back.A, color_Basic_back.R, color_Basic_back.G, color_Basic_back.B))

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

            ' The Strings settings drive StringStyle, which paints double-quoted text.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_ForeColor)
            Dim color_Strings_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            StringStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_Strings_fore.A, color_Strings_fore.R, color_Strings_fore.G, color_Strings_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Strings_BackColor)
            Dim color_Strings_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            StringStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_Strings_back.A, color_Strings_back.R, color_Strings_back.G, color_Strings_back.B))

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

            ' The Comments settings drive CommentStyle, which paints everything from # to the end
            ' of the line.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_ForeColor)
            Dim color_comments_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            CommentStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_comments_fore.A, color_comments_fore.R, color_comments_fore.G, color_comments_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Comments_BackColor)
            Dim color_comments_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            CommentStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_comments_back.A, color_comments_back.R, color_comments_back.G, color_comments_back.B))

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

            ' The Output settings drive OutPutStyle, which paints text that begins with >.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_ForeColor)
            Dim color_output_fore As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            OutPutStyle.ForeBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_output_fore.A, color_output_fore.R, color_output_fore.G, color_output_fore.B))

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_Output_BackColor)
            Dim color_output_back As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            OutPutStyle.BackgroundBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(color_output_back.A, color_output_back.R, color_output_back.G, color_output_back.B))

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

            ' These colors apply to the whole editor surface and to any text that no style covers.
            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            Dim back_color As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            myEditor.BackColor = System.Drawing.Color.FromArgb(back_color.A, back_color.R, back_color.G, back_color.B)

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_ForeColor)
            Dim fore_color As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)

            myEditor.ForeColor = System.Drawing.Color.FromArgb(fore_color.A, fore_color.R, fore_color.G, fore_color.B)

            convertFromString = System.Windows.Media.ColorConverter.ConvertFromString(My.Application.Faster_Settings.Console_Syntax_BackColor)
            Dim Remove_color As System.Windows.Media.Color = If(convertFromString, New System.Windows.Media.Color)


        Catch ex As Exception
        End Try
    End Sub
    Private Sub myeditor_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles myEditor.KeyDown
        ' Any exception from these key commands is caught and ignored, so a failing key press
        ' leaves the editor as it was.
        Try
            ' Requires exactly the Control modifier, so Ctrl+Shift+L does not match. Clearing the
            ' text also clears CurrentObject.script through TextChanged.
            If e.KeyCode = Windows.Forms.Keys.L And e.Modifiers = Windows.Forms.Keys.Control Then
                myEditor.Text = ""
            End If

            ' Copies the selection to the end of the document and passes it, with a newline, to
            ' StreamInput, then sends one extra newline. GoEnd must come first so that InsertText
            ' appends at the end rather than replacing the selection. With no selection, only the
            ' newlines are sent.
            If e.KeyCode = Windows.Forms.Keys.F5 Then
                Dim selCode As String = myEditor.SelectedText
                myEditor.GoEnd()
                myEditor.InsertText(selCode & vbNewLine, True)
                StreamInput(selCode & vbNewLine)
                StreamInput(vbNewLine)
            ElseIf e.KeyCode = Windows.Forms.Keys.F1 Then
                Dim strcommand As String = ""
                Dim cl_line As Integer = myEditor.Selection.Start.iLine
                Dim cl_char As Integer = myEditor.Selection.Start.iChar
                Dim currentline As String = myEditor.GetLineText(cl_line).ToString
                Dim ch As String
                Dim str_start As Integer = 0
                Dim cont As Boolean = False
                ' Scans leftwards from the caret. Position i looks at the character just left of
                ' it. Any character listed in the cases, not only ^, leaves cont False and stops
                ' the scan. Example: in x=mean with the caret at 6, the scan passes n, a, e and m
                ' and stops at =, so str_start is 3.
                For i As Integer = cl_char To 1 Step -1
                    ch = currentline.Substring(i - 1, 1)
                    cont = False
                    Select Case ch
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
                            Exit For
                        Case Else
                            cont = True
                    End Select
                    If cont = False Then Exit For
                    str_start = i
                Next

                ' Continuing the example, Substring(2, 6-3+1) gives mean. str_start stays 0 when
                ' the caret is at the start of the line or just after a delimiter, and the command
                ' is then empty.
                If str_start > 0 Then
                    strcommand = currentline.Substring(str_start - 1, cl_char - str_start + 1)
                End If

                'Find incomplete R_Function
                Dim find_functions As New List(Of R_Functions)
                ' Collects copies of every entry whose Command equals the word. Only the first
                ' match's Parameters are inserted at the caret, for example mean followed by its
                ' stored parameter list.
                For i = 0 To My.Application.R_Func.Count - 1
                    If My.Application.R_Func(i).Command = strcommand Then find_functions.Add(New R_Functions(My.Application.R_Func(i).Library, My.Application.R_Func(i).Command, My.Application.R_Func(i).Parameters, Nothing, False))
                Next
                If find_functions.Count > 0 Then
                    myEditor.InsertText(find_functions(0).Parameters)
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChanged
        ' Keeps the object's script in step with every edit once loading has finished.
        If firstLoad = False Then CurrentObject.script = myEditor.Text

        Try
            If (IsSyntaxHighlithing) Then
                ' Only the changed range is cleared and restyled, so unchanged text keeps its
                ' existing styles and folding markers.
                e.ChangedRange.ClearFoldingMarkers()
                ' Curly braces mark foldable blocks.
                e.ChangedRange.SetFoldingMarkers("{", "}")

                e.ChangedRange.ClearStyle()
                ' Multiline lets $ match at each line end. In x=1 # note, only the part # note is
                ' painted as a comment.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", System.Text.RegularExpressions.RegexOptions.Multiline)
                ' The ^ anchor with a > marks text that starts with > as output.
                e.ChangedRange.SetStyle(OutPutStyle, "^\>.+", System.Text.RegularExpressions.RegexOptions.Singleline)
                ' The lazy match keeps "a" and "b" on one line as two separate strings rather than
                ' one span.
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", System.Text.RegularExpressions.RegexOptions.Singleline)
                ' Each alternative is a one-character class, so every operator or bracket
                ' character is matched on its own.
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", System.Text.RegularExpressions.RegexOptions.Singleline)
                ' Matches a name directly followed by ( with up to two dot-separated prefixes,
                ' such as stats.sd( or mean(. In dplyr::first( the :: is not a word character, so
                ' only first( is matched.
                e.ChangedRange.SetStyle(UnknownFunctionStyle, "(\w+)\.(\w+)\.(\w+)\(|(\w+)\.(\w+)\(|(\w+)\(", System.Text.RegularExpressions.RegexOptions.Singleline)
                ' Same shape, but ending in =. In the text na.rm=TRUE the part na.rm= is painted,
                ' but in na.rm = TRUE the space prevents a match.
                e.ChangedRange.SetStyle(ArgumentStyle, "(\w+)\.(\w+)\.(\w+)=|(\w+)\.(\w+)=|(\w+)=", System.Text.RegularExpressions.RegexOptions.Singleline)

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs after typing pauses, so the costlier URL pattern is not evaluated on every keystroke.
    ''' </summary>
    Private Sub myeditor_TextChangedDelayed(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myEditor.TextChangedDelayed
        Try
            If (IsSyntaxHighlithing) Then
                ' Only the URL style is removed, so the styles set in TextChanged stay.
                e.ChangedRange.ClearStyle(blueStyle)
                ' Underlines http, https and ftp addresses in the changed range.
                e.ChangedRange.SetStyle(blueStyle, "(http|ftp|https):\/\/[\w\-_]+(\.[\w\-_]+)+([\w\-\.,@?^=%&amp;:/~\+#]*[\w\-\@?^=%&amp;/~\+#])?")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub myeditor_ToolTipNeeded(sender As Object, e As ToolTipNeededEventArgs) Handles myEditor.ToolTipNeeded
        Try
            If (IsTooltip) Then
                ' The default title is the word FastColoredTextBox reports under the mouse. It is
                ' replaced below if the full word is found in R_Func.
                e.ToolTipTitle = e.HoveredWord


                Dim cl_line As Integer = e.Place.iLine
                Dim cl_char As Integer = e.Place.iChar
                Dim currentline As String = myEditor.GetLine(cl_line).Text.ToString
                Dim ch As String
                ' Defaults to one past the hovered character, so the word starts at the hovered
                ' character when the character to its left is a delimiter.
                Dim str_start As Integer = cl_char + 1
                Dim str_end As Integer = -1
                Dim cont As Boolean = False

                ' Same leftward scan and delimiter set as the F1 handler.
                For i As Integer = cl_char To 1 Step -1
                    ch = currentline.Substring(i - 1, 1)
                    cont = False
                    Select Case ch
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
                            Exit For
                        Case Else
                            cont = True
                    End Select
                    If cont = False Then Exit For
                    str_start = i

                Next

                cont = False

                ' Scans rightwards from the hovered character. str_end ends at the index of the
                ' last character that is not a delimiter.
                For i As Integer = cl_char To currentline.Length - 1
                    ch = currentline.Substring(i, 1)
                    cont = False
                    Select Case ch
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
                            Exit For
                        Case Else
                            cont = True
                    End Select
                    If cont = False Then Exit For
                    str_end = i

                Next

                ' Both ends must be found. A caret on a delimiter or at the end of the line leaves
                ' str_end at -1, and only the hovered word is shown.
                If str_end > -1 And str_start > -1 Then
                    ' Example: in y=mean(x) hovered at index 4, the left scan gives str_start 3
                    ' and the right scan stops at ( with str_end 5, so Substring(2, 4) gives mean.
                    Dim word As String = currentline.Substring(str_start - 1, str_end - str_start + 2)

                    ' The loop does not exit on a match, so when several entries share the
                    ' command, the last one supplies the tooltip.
                    For i As Integer = 0 To My.Application.R_Func.Count - 1

                        If My.Application.R_Func(i).Command = word Then
                            e.ToolTipTitle = word
                            ' The tooltip shows the package, the description and the full call
                            ' signature formed from Command and Parameters.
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
    ''' Inserts an R expression template at the caret, chosen by the Tag of the clicked menu item.
    ''' Col_A and new_col are placeholders for the user to replace. The insert raises TextChanged,
    ''' which colors the template and copies it into the script.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim str As String
        Dim vbtag As Object = sender.Tag

        ' The Tag is an Object compared late-bound with strings, so it must hold exactly one of
        ' these texts, such as "n distinct" or "n-th".
        If vbtag = "first" Then
            str = "new_col=dplyr::first(Col_A, order_by = NULL)"
        ElseIf vbtag = "IQR" Then
            str = "new_col=IQR(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "last" Then
            str = "new_col=dplyr::last(Col_A, order_by = NULL)"
        ElseIf vbtag = "max" Then
            str = "new_col=max(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "mean" Then
            str = "new_col=mean(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "median" Then
            str = "new_col=median(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "min" Then
            str = "new_col=min(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "n" Then
            str = "new_col=n()"
        ElseIf vbtag = "n-th" Then
            str = "new_col=dplyr::nth(Col_A, n=5, order_by = NULL)"
        ElseIf vbtag = "n distinct" Then
            str = "new_col=dplyr::n_distinct(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "sd" Then
            str = "new_col=sd(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "var" Then
            str = "new_col=var(Col_A, na.rm = FALSE)"
        ElseIf vbtag = "case_when" Then
            ' A multi-line template. Inside the literal, doubled quotes produce the R string
            ' quotes.
            str = "new_col=dplyr::case_when(" & vbNewLine & _
                  "    col_A > 200 | col_B > 200 ~ ""large""," & vbNewLine & _
                  "    col_C == ""x"" ~ ""small""," & vbNewLine & _
                  ")"

        ElseIf vbtag = "cumall" Then
            str = "new_col=dplyr::cumall(Col_A)"
        ElseIf vbtag = "cumany" Then
            str = "new_col=dplyr::cumany(Col_A)"
        ElseIf vbtag = "cume_dist" Then
            str = "new_col=dplyr::cume_dist(Col_A)"
        ElseIf vbtag = "cummax" Then
            str = "new_col=cummax(Col_A)"
        ElseIf vbtag = "cummean" Then
            str = "new_col=dplyr::cummean(Col_A)"
        ElseIf vbtag = "cummin" Then
            str = "new_col=cummin(Col_A)"
        ElseIf vbtag = "cumsum" Then
            str = "new_col=cumsum(Col_A)"
        ElseIf vbtag = "dense_rank" Then
            str = "new_col=dplyr::dense_rank(Col_A)"
        ElseIf vbtag = "if_else" Then
            str = "new_col=dplyr::if_else(Col_A < 0, " & vbNewLine & _
                  """negative"", " & vbNewLine & _
                  """positive"", " & vbNewLine & _
                  """missing"")"
        ElseIf vbtag = "lag" Then
            str = "new_col=dplyr::lag(Col_A,5)"
        ElseIf vbtag = "lead" Then
            str = "new_col=dplyr::lead(Col_A,5)"
        ElseIf vbtag = "log" Then
            str = "new_col=log(Col_A, base = exp(1))"
        ElseIf vbtag = "min_rank" Then
            str = "new_col=dplyr::min_rank(Col_A)"
        ElseIf vbtag = "na_if" Then
            str = "new_col=dplyr::na_if(Col_A, 0)"
        ElseIf vbtag = "ntile" Then
            str = "new_col=dplyr::ntile(Col_A, 5)"
        ElseIf vbtag = "percent_rank" Then
            str = "new_col=dplyr::percent_rank(Col_A)"
        ElseIf vbtag = "recode" Then
            str = "new_col=dplyr::recode(x, a=""Apple"")"
        ElseIf vbtag = "row_number" Then
            str = "new_col=dplyr::row_number(Col_A)"
        End If
        ' Inserted at the caret, replacing any selected text.
        myEditor.InsertText(str)

    End Sub
End Class
