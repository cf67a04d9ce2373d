' Provides an editor window where the user builds a plotmath expression, either by typing or by
' picking ready-made snippets from categorized lists. Double-clicking a list row, or pressing
' Enter on it, passes the category name and a 1-based row number to GetScript, which inserts the
' matching snippet at the caret. The first TextChanged event of the FastColoredTextBox sets up the
' autocomplete menu, and every later edit re-applies regex-based highlighting to the changed
' range. Applying wraps the editor text in paste(...), stores it in ReturnCode and sets IsApply.
' Any other way of closing leaves both public fields at their defaults.
Imports System
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Text.RegularExpressions
Imports FastColoredTextBoxNS

''' <summary>
''' The caller can read the result from two public fields, IsApply and ReturnCode, and they still
''' hold their values after the window has closed. Most handlers wrap their bodies in Try blocks
''' with empty Catch clauses, so an exception there is discarded and the window stays usable.
''' </summary>
Public Class win_PlotMath
    ''' <summary>
    ''' Stays Nothing until the first TextChanged event. VB's = operator treats Nothing as equal to
    ''' "", so that first event takes the setup branch. It then holds "plotmath", which sends every
    ''' later edit to highlighting instead.
    ''' </summary>
    Private fnc As String
    ''' <summary>
    ''' Only the Button2 handler sets this to True, just before it closes the window. Escape,
    ''' Button1 and any other way of closing leave it False, which lets the caller tell apply apart
    ''' from cancel.
    ''' </summary>
    Public IsApply As Boolean = False
    ''' <summary>
    ''' Stays empty unless the user applies. After applying it holds the editor text wrapped in
    ''' paste(...), for example "paste(x^2)".
    ''' </summary>
    Public ReturnCode As String = ""
    'syntax highlighting
    Private blueStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Underline)
    ''' <summary>
    ''' The styles are created once per window and reused on every TextChanged event, so each
    ''' highlighting pass does not allocate new styles. Green regular text marks # comments.
    ''' </summary>
    Private CommentStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Green, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' Dark blue italic text marks numeric literals matched by the number pattern in
    ''' myeditor_TextChanged.
    ''' </summary>
    Private NumberStyle As TextStyle = New TextStyle(System.Drawing.Brushes.DarkBlue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Italic)
    ''' <summary>
    ''' Brown text marks quoted strings, such as the "(" and "]" delimiters in the group snippets.
    ''' </summary>
    Private StringStyle As TextStyle = New TextStyle(System.Drawing.Brushes.Brown, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' Bold blue text marks the single bracket and operator characters matched by the long
    ''' character-class pattern.
    ''' </summary>
    Private FunctionStyle2 As TextStyle = New TextStyle(System.Drawing.Brushes.Blue, System.Drawing.Brushes.Transparent, System.Drawing.FontStyle.Bold)
    ''' <summary>
    ''' WPF can raise Loaded more than once, for example when the window is re-added to a visual
    ''' tree. This flag limits the height adjustment to the first Loaded event.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' Caps the initial height after layout has run, so it uses ActualHeight, the size measured
    ''' from the content. For example, content measured at 640 gives a 500-high window, while
    ''' content measured at 420 keeps its natural size.
    ''' </summary>
    Private Sub win_PlotMath_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            If FirstLoad = True Then
                'ina kozmeticka uprava
                If Me.ActualHeight > 500 Then
                    ' While SizeToContent is active, the window sizes itself from its content.
                    ' Switching to Manual first lets the fixed 500 height take effect, and the
                    ' user can still resize the window afterwards.
                    Me.SizeToContent = Windows.SizeToContent.Manual
                    Me.Height = 500
                End If
                ' This is cleared only after the check has run. Later Loaded events skip the check
                ' even if the content has grown since then.
                FirstLoad = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Escape closes the window without touching IsApply or ReturnCode, so it behaves like Button1,
    ''' the cancel path.
    ''' </summary>
    Private Sub my_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.KeyUp
        If e.Key = Key.Escape Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' FastColoredTextBox raises this event with e.ChangedRange covering only the edited text.
    ''' Highlighting is therefore re-evaluated for that range and not for the whole document.
    ''' </summary>
    Private Sub myeditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles myeditor.TextChanged
        Try
            ' The first event sets up the autocomplete menu and marks setup as done, but it
            ' applies no highlighting. Only text changed after that event gets styled.
            If fnc = "" Then
                NacitajVeci()
                fnc = "plotmath"
            Else
                ' Existing styles on the changed range are reset before the four patterns are
                ' applied again. Without this step, a character could keep a style from an earlier
                ' match after being edited.
                e.ChangedRange.ClearStyle(New FastColoredTextBoxNS.Style() {})
                ' Multiline makes $ match at each line end, so a # styles everything from the # to
                ' the end of that line only, not to the end of the range.
                e.ChangedRange.SetStyle(CommentStyle, "#.*$", RegexOptions.Multiline)
                ' The lazy .*? stops at the next double quote. In group("(",list(a, b),"]"), this
                ' makes "(" and "]" two separate matches instead of one span reaching from the
                ' first quote to the last.
                e.ChangedRange.SetStyle(StringStyle, """(.*?)""", RegexOptions.Singleline)
                ' The pattern is a list of alternatives, each a one-character class naming a
                ' bracket or operator sign. In x %/% y, each %, / and % is styled one character at
                ' a time.
                e.ChangedRange.SetStyle(FunctionStyle2, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
                ' The first alternative takes an optional sign, digits, an optional point and
                ' fraction, and an optional exponent whose sign is required, as in -12.5E+3. The
                ' second alternative allows a number that starts with a point, such as .75.
                e.ChangedRange.SetStyle(NumberStyle, "([-+]?\d+\.?\d*([Ee][-+]\d*)?$)|(^[-+]?\d?(,?\d*)*\.\d+([Ee][-+]\d*)?$)", RegexOptions.Singleline)
            End If
        Catch ex As Exception

        End Try
    End Sub
    '===========================TABS na vzorce============================================================================================================================
    Public Sub GetScript(ByVal ForGroup As String, ByVal Num As Integer)
        ' Inserts one snippet chosen by category name and 1-based row number. An unknown category
        ' or a number with no Case inserts nothing, and the editor still receives focus
        ' afterwards.
        Try
            ' Each category is tested in its own If block instead of an ElseIf chain. Because the
            ' category names differ, at most one block runs per call.
            If ForGroup = "Arithmetic" Then
                ' Case numbers follow the row order of the matching list. Row index 0 arrives as
                ' Num 1, so double-clicking the first Arithmetic row inserts "x + y".
                Select Case Num
                    Case 1
                        myeditor.InsertText("x + y")
                    Case 2
                        myeditor.InsertText("x - y")
                    Case 3
                        myeditor.InsertText("x * y")
                    Case 4
                        myeditor.InsertText("x/y")
                    Case 5
                        ' These percent-delimited operator tokens also appear in the autocomplete
                        ' list built by NacitajVeci, so typing % offers them too.
                        myeditor.InsertText("x %+-% y")
                    Case 6
                        myeditor.InsertText("x %/% y")
                    Case 7
                        myeditor.InsertText("x %*% y")
                    Case 8
                        myeditor.InsertText("x %.% y")
                    Case 9
                        myeditor.InsertText("-x")
                    Case 10
                        myeditor.InsertText("+x")
                End Select
            End If
            ' Brackets give subscripts and ^ gives superscripts, so x[i] shows i below x and x^2
            ' shows 2 above it.
            If ForGroup = "subSuperscripts" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("x[i]")
                    Case 2
                        myeditor.InsertText("x^2")
                End Select
            End If
            If ForGroup = "Juxtaposition" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("x * y")
                    Case 2
                        myeditor.InsertText("paste(x, y, z)")
                End Select
            End If
            If ForGroup = "Lists" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("list(x, y, z)")
                End Select
            End If
            ' sqrt(x,y) passes a second argument beside x, unlike the one-argument form in case 1.
            If ForGroup = "Radicals" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("sqrt(x)")
                    Case 2
                        myeditor.InsertText("sqrt(x,y)")
                End Select
            End If
            If ForGroup = "Relations" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("x == y")
                    Case 2
                        myeditor.InsertText("x != y")
                    Case 3
                        myeditor.InsertText("x < y")
                    Case 4
                        myeditor.InsertText("x <= y")
                    Case 5
                        myeditor.InsertText("x > y")
                    Case 6
                        myeditor.InsertText("x >= y")
                    Case 7
                        myeditor.InsertText("x %~~% y")
                    Case 8
                        myeditor.InsertText("x %=~% y")
                    Case 9
                        myeditor.InsertText("x %==% y")
                    Case 10
                        myeditor.InsertText("x %prop% y")
                End Select
            End If
            ' Each entry wraps x in a single typeface function, and the user replaces x with their
            ' own text.
            If ForGroup = "Typeface" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("plain(x)")
                    Case 2
                        myeditor.InsertText("italic(x)")
                    Case 3
                        myeditor.InsertText("bold(x)")
                    Case 4
                        myeditor.InsertText("bolditalic(x)")
                    Case 5
                        myeditor.InsertText("underline(x)")
                End Select
            End If
            If ForGroup = "SetRelations" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("x %subset% y")
                    Case 2
                        myeditor.InsertText("x %subsetq% y")
                    Case 3
                        myeditor.InsertText("x %supset% y")
                    Case 4
                        myeditor.InsertText("x %supsetq% y")
                    Case 5
                        myeditor.InsertText("x %notsubset% y")
                    Case 6
                        myeditor.InsertText("x %in% y")
                    Case 7
                        myeditor.InsertText("x %notin% y")
                End Select
            End If
            ' The first three accents wrap a single x, and the wide forms wrap xy, which fits
            ' their use over several characters.
            If ForGroup = "Accents" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("hat(x)")
                    Case 2
                        myeditor.InsertText("tilde(x)")
                    Case 3
                        myeditor.InsertText("ring(x)")
                    Case 4
                        myeditor.InsertText("bar(xy)")
                    Case 5
                        myeditor.InsertText("widehat(xy)")
                    Case 6
                        myeditor.InsertText("widetilde(xy)")
                End Select
            End If
            If ForGroup = "Arrows" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("x %<->% y")
                    Case 2
                        myeditor.InsertText("x %->% y")
                    Case 3
                        myeditor.InsertText("x %<-% y")
                    Case 4
                        myeditor.InsertText("x %up% y")
                    Case 5
                        myeditor.InsertText("x %down% y")
                    Case 6
                        myeditor.InsertText("x %<=>% y")
                    Case 7
                        myeditor.InsertText("x %=>% y")
                    Case 8
                        myeditor.InsertText("x %<=% y")
                    Case 9
                        myeditor.InsertText("x %dblup% y")
                    Case 10
                        myeditor.InsertText("x %dbldown% y")
                End Select
            End If
            ' Cases 6 to 8 multiply a number by a unit name. For example, 32 * degree combines the
            ' number 32 with the degree name.
            If ForGroup = "SymbolicNames" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("Alpha - Omega")
                    Case 2
                        myeditor.InsertText("alpha - omega")
                    Case 3
                        myeditor.InsertText("phi1 + sigma1")
                    Case 4
                        myeditor.InsertText("Upsilon1")
                    Case 5
                        myeditor.InsertText("infinity")
                    Case 6
                        myeditor.InsertText("32 * degree")
                    Case 7
                        myeditor.InsertText("60 * minute")
                    Case 8
                        myeditor.InsertText("30 * second")
                End Select
            End If
            If ForGroup = "Grouping" Then
                Select Case Num
                    Case 1
                        myeditor.InsertText("(x + y)*z")
                    Case 2
                        myeditor.InsertText("x^y + z")
                    Case 3
                        myeditor.InsertText("x^(y + z)")
                    Case 4
                        myeditor.InsertText("x^{y + z}")
                    Case 5
                        ' VB doubles quotes inside a string literal, so the editor receives
                        ' group("(",list(a, b),"]"). The string highlighting then styles "(" and
                        ' "]" separately.
                        myeditor.InsertText("group(""("",list(a, b),""]"")")
                    Case 6
                        myeditor.InsertText("bgroup(""("",atop(x, y),""]"")")
                    Case 7
                        myeditor.InsertText("group(lceil, x, rceil)")
                    Case 8
                        myeditor.InsertText("group(lfloor, x, rfloor)")
                    Case 9
                        myeditor.InsertText("group(""|"", x, ""|"")")
                End Select
            End If
            If ForGroup = "Ellipsis" Then
                Select Case Num
                    Case 1
                        ' The ... form and the cdots/ldots forms in the later cases are kept as
                        ' separate rows, so either spelling can be inserted.
                        myeditor.InsertText("list(x[1], ..., x[n])")
                    Case 2
                        myeditor.InsertText("x[1] + ... + x[n]")
                    Case 3
                        myeditor.InsertText("list(x[1], cdots, x[n])")
                    Case 4
                        myeditor.InsertText("x[1] + ldots + x[n]")
                End Select
            End If
            If ForGroup = "BigOperators" Then
                Select Case Num
                    Case 1
                        ' Each big-operator snippet puts the body first and then the limits or
                        ' condition, as in sum(x[i],i = 1, n).
                        myeditor.InsertText("sum(x[i],i = 1, n)")
                    Case 2
                        myeditor.InsertText("prod(plain(P)(X == x), x)")
                    Case 3
                        myeditor.InsertText("integral(f(x) * dx, a, b)")
                    Case 4
                        myeditor.InsertText("union(A[i], i == 1, n)")
                    Case 5
                        myeditor.InsertText("intersect(A[i], i == 1, n)")
                    Case 6
                        myeditor.InsertText("lim(f(x), x %->% 0)")
                    Case 7
                        myeditor.InsertText("min(g(x), x >= 0)")
                    Case 8
                        myeditor.InsertText("inf(S)")
                    Case 9
                        myeditor.InsertText("sup(S)")
                End Select
            End If
            ' Focus goes back to the editor so the user can keep typing right after
            ' double-clicking a list row.
            myeditor.Focus()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' SelectedIndex is 0-based and GetScript's Num is 1-based, hence the + 1. With no row
    ''' selected, SelectedIndex is -1, Num becomes 0, no Case matches, and nothing is inserted.
    ''' </summary>
    Private Sub lst_Arithmetic_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Arithmetic.MouseDoubleClick
        GetScript("Arithmetic", lst_Arithmetic.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Enter on the focused list gives the same result as double-clicking the selected row. Other
    ''' keys are ignored, so the arrow keys still move the selection.
    ''' </summary>
    Private Sub lst_Arithmetic_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Arithmetic.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Arithmetic", lst_Arithmetic.SelectedIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' The category string passed here must match the name tested in GetScript exactly, including
    ''' its case ("subSuperscripts"). Otherwise no block matches and nothing is inserted.
    ''' </summary>
    Private Sub lst_subsuper_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_subsuper.MouseDoubleClick
        GetScript("subSuperscripts", lst_subsuper.SelectedIndex + 1)
    End Sub

    Private Sub lst_subsuper_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_subsuper.KeyDown
        If e.Key = Key.Enter Then
            GetScript("subSuperscripts", lst_subsuper.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Juxtaposition_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Juxtaposition.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Juxtaposition", lst_Juxtaposition.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Juxtaposition_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Juxtaposition.MouseDoubleClick
        GetScript("Juxtaposition", lst_Juxtaposition.SelectedIndex + 1)
    End Sub

    Private Sub lst_Lists_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Lists.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Lists", lst_Lists.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Lists_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Lists.MouseDoubleClick
        GetScript("Lists", lst_Lists.SelectedIndex + 1)
    End Sub

    Private Sub lst_Radicals_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Radicals.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Radicals", lst_Radicals.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Radicals_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Radicals.MouseDoubleClick
        GetScript("Radicals", lst_Radicals.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' The Relations list must keep its rows in the same order as Cases 1 to 10 in GetScript, or
    ''' the wrong operator is inserted.
    ''' </summary>
    Private Sub lst_Relations_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Relations.MouseDoubleClick
        GetScript("Relations", lst_Relations.SelectedIndex + 1)
    End Sub

    Private Sub lst_Relations_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Relations.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Relations", lst_Relations.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Typeface_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Typeface.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Typeface", lst_Typeface.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Typeface_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Typeface.MouseDoubleClick
        GetScript("Typeface", lst_Typeface.SelectedIndex + 1)
    End Sub

    Private Sub lst_Ellipsis_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Ellipsis.MouseDoubleClick
        GetScript("Ellipsis", lst_Ellipsis.SelectedIndex + 1)
    End Sub

    Private Sub lst_Ellipsis_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Ellipsis.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Ellipsis", lst_Ellipsis.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_SetRelations_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_SetRelations.KeyDown
        If e.Key = Key.Enter Then
            GetScript("SetRelations", lst_SetRelations.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_SetRelations_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_SetRelations.MouseDoubleClick
        GetScript("SetRelations", lst_SetRelations.SelectedIndex + 1)
    End Sub

    Private Sub lst_Accents_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Accents.MouseDoubleClick
        GetScript("Accents", lst_Accents.SelectedIndex + 1)
    End Sub

    Private Sub lst_Accents_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Accents.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Accents", lst_Accents.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Arrows_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Arrows.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Arrows", lst_Arrows.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_Arrows_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Arrows.MouseDoubleClick
        GetScript("Arrows", lst_Arrows.SelectedIndex + 1)
    End Sub

    Private Sub lst_SymbolicNames_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_SymbolicNames.MouseDoubleClick
        GetScript("SymbolicNames", lst_SymbolicNames.SelectedIndex + 1)
    End Sub

    Private Sub lst_SymbolicNames_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_SymbolicNames.KeyDown
        If e.Key = Key.Enter Then
            GetScript("SymbolicNames", lst_SymbolicNames.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_BigOperators_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_BigOperators.KeyDown
        If e.Key = Key.Enter Then
            GetScript("BigOperators", lst_BigOperators.SelectedIndex + 1)
        End If
    End Sub

    Private Sub lst_BigOperators_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_BigOperators.MouseDoubleClick
        GetScript("BigOperators", lst_BigOperators.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Grouping rows map to nine Cases. Adding a row to the list also needs a new Case in
    ''' GetScript, or that row inserts nothing.
    ''' </summary>
    Private Sub lst_Grouping_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles lst_Grouping.MouseDoubleClick
        GetScript("Grouping", lst_Grouping.SelectedIndex + 1)
    End Sub

    Private Sub lst_Grouping_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Grouping.KeyDown
        If e.Key = Key.Enter Then
            GetScript("Grouping", lst_Grouping.SelectedIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' This is the apply path. The result is stored before Close, so it is already set by the time
    ''' the caller gets control back.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        ' The editor text is wrapped without any check. For example, x^2 becomes "paste(x^2)", and
        ' an empty editor gives "paste()".
        ReturnCode = "paste(" & myeditor.Text & ")"
        IsApply = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' This is the cancel path. IsApply stays False and ReturnCode stays empty, the same as closing
    ''' with Escape.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the autocomplete menu and attaches it to myeditor. The fnc guard in
    ''' myeditor_TextChanged runs this only once, on the first text change. Each call creates a new
    ''' menu on the same editor.
    ''' </summary>
    Public Sub NacitajVeci()
        Try
            'knihovnicka : FastColoredTextBox
            Dim MenuVeci As AutocompleteMenu = New AutocompleteMenu(myeditor)
            ' Holds every suggestion in the order added. The menu filters this list by the
            ' fragment the user is typing.
            Dim Vedecka As New List(Of AutocompleteItem)
            ' Percent-delimited operators come first, so typing % brings up the arrow, relation
            ' and set operators from GetScript.
            Vedecka.Add(New AutocompleteItem("%*%"))
            Vedecka.Add(New AutocompleteItem("%.%"))
            Vedecka.Add(New AutocompleteItem("%/%"))
            Vedecka.Add(New AutocompleteItem("%~~%"))
            Vedecka.Add(New AutocompleteItem("%+-%"))
            Vedecka.Add(New AutocompleteItem("%<-%"))
            Vedecka.Add(New AutocompleteItem("%<=%"))
            Vedecka.Add(New AutocompleteItem("%<=>%"))
            Vedecka.Add(New AutocompleteItem("%<->%"))
            Vedecka.Add(New AutocompleteItem("%=~%"))
            Vedecka.Add(New AutocompleteItem("%==%"))
            Vedecka.Add(New AutocompleteItem("%=>%"))
            Vedecka.Add(New AutocompleteItem("%->%"))
            Vedecka.Add(New AutocompleteItem("%dbldown%"))
            Vedecka.Add(New AutocompleteItem("%dblup%"))
            Vedecka.Add(New AutocompleteItem("%down%"))
            Vedecka.Add(New AutocompleteItem("%in%"))
            Vedecka.Add(New AutocompleteItem("%notin%"))
            Vedecka.Add(New AutocompleteItem("%notsubset%"))
            Vedecka.Add(New AutocompleteItem("%prop%"))
            Vedecka.Add(New AutocompleteItem("%subset%"))
            Vedecka.Add(New AutocompleteItem("%subsetq%"))
            Vedecka.Add(New AutocompleteItem("%supset%"))
            Vedecka.Add(New AutocompleteItem("%supsetq%"))
            Vedecka.Add(New AutocompleteItem("%up%"))
            ' Function and symbol names follow, matching the words used in GetScript's snippets,
            ' such as atop, bgroup, lceil and widehat.
            Vedecka.Add(New AutocompleteItem("atop"))
            Vedecka.Add(New AutocompleteItem("bar"))
            Vedecka.Add(New AutocompleteItem("bgroup"))
            Vedecka.Add(New AutocompleteItem("bold"))
            Vedecka.Add(New AutocompleteItem("bolditalic"))
            Vedecka.Add(New AutocompleteItem("cdots"))
            Vedecka.Add(New AutocompleteItem("dbldown"))
            Vedecka.Add(New AutocompleteItem("dblup"))
            Vedecka.Add(New AutocompleteItem("degree"))
            Vedecka.Add(New AutocompleteItem("down"))
            Vedecka.Add(New AutocompleteItem("group"))
            Vedecka.Add(New AutocompleteItem("hat"))
            Vedecka.Add(New AutocompleteItem("in"))
            Vedecka.Add(New AutocompleteItem("inf"))
            Vedecka.Add(New AutocompleteItem("infinity"))
            Vedecka.Add(New AutocompleteItem("integral"))
            Vedecka.Add(New AutocompleteItem("intersect"))
            Vedecka.Add(New AutocompleteItem("italic"))
            Vedecka.Add(New AutocompleteItem("lceil"))
            Vedecka.Add(New AutocompleteItem("ldots"))
            Vedecka.Add(New AutocompleteItem("lfloor"))
            Vedecka.Add(New AutocompleteItem("lim"))
            Vedecka.Add(New AutocompleteItem("list"))
            Vedecka.Add(New AutocompleteItem("min"))
            Vedecka.Add(New AutocompleteItem("minute"))
            Vedecka.Add(New AutocompleteItem("notin"))
            Vedecka.Add(New AutocompleteItem("notsubset"))
            Vedecka.Add(New AutocompleteItem("paste"))
            Vedecka.Add(New AutocompleteItem("phi1"))
            Vedecka.Add(New AutocompleteItem("plain"))
            Vedecka.Add(New AutocompleteItem("plain"))
            Vedecka.Add(New AutocompleteItem("prod"))
            Vedecka.Add(New AutocompleteItem("prop"))
            Vedecka.Add(New AutocompleteItem("rceil"))
            Vedecka.Add(New AutocompleteItem("rfloor"))
            Vedecka.Add(New AutocompleteItem("ring"))
            Vedecka.Add(New AutocompleteItem("second"))
            Vedecka.Add(New AutocompleteItem("sigma1"))
            Vedecka.Add(New AutocompleteItem("sqrt"))
            Vedecka.Add(New AutocompleteItem("subset"))
            Vedecka.Add(New AutocompleteItem("subsetq"))
            Vedecka.Add(New AutocompleteItem("sum"))
            Vedecka.Add(New AutocompleteItem("sup"))
            Vedecka.Add(New AutocompleteItem("supset"))
            Vedecka.Add(New AutocompleteItem("supsetq"))
            Vedecka.Add(New AutocompleteItem("tilde"))
            Vedecka.Add(New AutocompleteItem("underline"))
            Vedecka.Add(New AutocompleteItem("union"))
            Vedecka.Add(New AutocompleteItem("up"))
            Vedecka.Add(New AutocompleteItem("Upsilon1"))
            Vedecka.Add(New AutocompleteItem("widehat"))
            Vedecka.Add(New AutocompleteItem("widetilde"))
            ' Lowercase Greek letter names, including the var variants, are listed for typing
            ' symbolic names directly.
            Vedecka.Add(New AutocompleteItem("alpha"))
            Vedecka.Add(New AutocompleteItem("beta"))
            Vedecka.Add(New AutocompleteItem("gamma"))
            Vedecka.Add(New AutocompleteItem("delta"))
            Vedecka.Add(New AutocompleteItem("epsilon"))
            Vedecka.Add(New AutocompleteItem("varepsilon"))
            Vedecka.Add(New AutocompleteItem("zeta"))
            Vedecka.Add(New AutocompleteItem("eta"))
            Vedecka.Add(New AutocompleteItem("theta"))
            Vedecka.Add(New AutocompleteItem("vartheta"))
            Vedecka.Add(New AutocompleteItem("iota"))
            Vedecka.Add(New AutocompleteItem("kappa"))
            Vedecka.Add(New AutocompleteItem("lambda"))
            Vedecka.Add(New AutocompleteItem("mu"))
            Vedecka.Add(New AutocompleteItem("nu"))
            Vedecka.Add(New AutocompleteItem("xi"))
            Vedecka.Add(New AutocompleteItem("pi"))
            Vedecka.Add(New AutocompleteItem("varpi"))
            Vedecka.Add(New AutocompleteItem("rho"))
            Vedecka.Add(New AutocompleteItem("varrho"))
            Vedecka.Add(New AutocompleteItem("sigma"))
            Vedecka.Add(New AutocompleteItem("varsigma"))
            Vedecka.Add(New AutocompleteItem("tau"))
            Vedecka.Add(New AutocompleteItem("upsilon"))
            Vedecka.Add(New AutocompleteItem("phi"))
            Vedecka.Add(New AutocompleteItem("varphi"))
            Vedecka.Add(New AutocompleteItem("chi"))
            Vedecka.Add(New AutocompleteItem("psi"))
            Vedecka.Add(New AutocompleteItem("omega"))
            ' Capitalized names follow, one for each lowercase entry above, so typing either case
            ' finds a suggestion.
            Vedecka.Add(New AutocompleteItem("Alpha"))
            Vedecka.Add(New AutocompleteItem("Beta"))
            Vedecka.Add(New AutocompleteItem("Gamma"))
            Vedecka.Add(New AutocompleteItem("Delta"))
            Vedecka.Add(New AutocompleteItem("Epsilon"))
            Vedecka.Add(New AutocompleteItem("Varepsilon"))
            Vedecka.Add(New AutocompleteItem("Zeta"))
            Vedecka.Add(New AutocompleteItem("Eta"))
            Vedecka.Add(New AutocompleteItem("Theta"))
            Vedecka.Add(New AutocompleteItem("Vartheta"))
            Vedecka.Add(New AutocompleteItem("Iota"))
            Vedecka.Add(New AutocompleteItem("Kappa"))
            Vedecka.Add(New AutocompleteItem("Lambda"))
            Vedecka.Add(New AutocompleteItem("Mu"))
            Vedecka.Add(New AutocompleteItem("Nu"))
            Vedecka.Add(New AutocompleteItem("Xi"))
            Vedecka.Add(New AutocompleteItem("Pi"))
            Vedecka.Add(New AutocompleteItem("Varpi"))
            Vedecka.Add(New AutocompleteItem("Rho"))
            Vedecka.Add(New AutocompleteItem("Varrho"))
            Vedecka.Add(New AutocompleteItem("Sigma"))
            Vedecka.Add(New AutocompleteItem("Varsigma"))
            Vedecka.Add(New AutocompleteItem("Tau"))
            Vedecka.Add(New AutocompleteItem("Upsilon"))
            Vedecka.Add(New AutocompleteItem("Phi"))
            Vedecka.Add(New AutocompleteItem("Varphi"))
            Vedecka.Add(New AutocompleteItem("Chi"))
            Vedecka.Add(New AutocompleteItem("Psi"))
            Vedecka.Add(New AutocompleteItem("Omega"))
            ' The item list is handed to the menu only after it is fully built, so the menu sees
            ' the whole set at once.
            MenuVeci.Items.SetAutocompleteItems(Vedecka)
            ' With a minimum fragment of one, the menu can appear after a single typed character.
            ' For example, typing s can offer sqrt, sum, sup and the other names that contain that
            ' fragment.
            MenuVeci.MinFragmentLength = 1
            ' AppearInterval sets how long the menu waits, in milliseconds, before showing its
            ' suggestions.
            MenuVeci.AppearInterval = 5
            ' AutoSize lets the menu fit its width to the longest visible suggestion, so long
            ' names such as %notsubset% are not cut off.
            MenuVeci.AutoSize = True
            MenuVeci.HoveredColor = System.Drawing.Color.Yellow
            ' ToolTipDuration sets how long, in milliseconds, an item's tooltip stays visible.
            MenuVeci.ToolTipDuration = 50000

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens a fixed address through the system shell, so the default handler for that kind of
    ''' address is used. This method has no Try block, so a failure to start the process reaches the
    ''' caller.
    ''' </summary>
    Private Sub Label_MouseUp(sender As Object, e As MouseButtonEventArgs)
        System.Diagnostics.Process.Start("http://plotmath.example/MathinR.pdf")
    End Sub
End Class
