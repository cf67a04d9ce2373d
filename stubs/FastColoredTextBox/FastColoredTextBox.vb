' Stand-in for the FastColoredTextBox editor library (namespace FastColoredTextBoxNS), which no registry serves.
' It holds only the types and members that Norvetix calls. The editor is a UserControl around a RichTextBox that
' holds and edits the text; a style colours the characters its regular expression matches; undo/redo keep the text's
' history; bookmarks, go-to-line, printing, hover tooltips and the autocomplete menu work plainly. A RichTextBox
' cannot hide lines, so the folding markers and CollapseBlock do nothing.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace FastColoredTextBoxNS

    Public Structure Place
        Public iChar As Integer
        Public iLine As Integer
        Public Sub New(iChar As Integer, iLine As Integer)
            Me.iChar = iChar
            Me.iLine = iLine
        End Sub
    End Structure

    Public Class RangeBounds
        Public iStartLine As Integer
    End Class

    Public MustInherit Class Style
    End Class

    Public Class TextStyle
        Inherits Style
        Public Property ForeBrush As Brush
        Public Property BackgroundBrush As Brush
        Public Property FontStyle As FontStyle
        Public Sub New(foreBrush As Brush, backgroundBrush As Brush, fontStyle As FontStyle)
            Me.ForeBrush = foreBrush
            Me.BackgroundBrush = backgroundBrush
            Me.FontStyle = fontStyle
        End Sub
    End Class

    ''' <summary>A stretch of an editor's text, from Start to End (line and character places).</summary>
    Public Class Range
        Private ReadOnly tb As FastColoredTextBox

        Friend Sub New(tb As FastColoredTextBox, start As Place, [end] As Place)
            Me.tb = tb
            Me.Start = start
            Me.End = [end]
        End Sub

        Public ReadOnly Property Start As Place
        Public ReadOnly Property [End] As Place

        ' Start and end as offsets in the editor's text, in order.
        Private ReadOnly Property FromPos As Integer
            Get
                Return Math.Min(tb.PosOf(Start), tb.PosOf([End]))
            End Get
        End Property
        Private ReadOnly Property ToPos As Integer
            Get
                Return Math.Max(tb.PosOf(Start), tb.PosOf([End]))
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return tb.Raw.Substring(FromPos, ToPos - FromPos).Replace(vbLf, vbCrLf)
            End Get
        End Property

        Public ReadOnly Property Bounds As RangeBounds
            Get
                Return New RangeBounds With {.iStartLine = tb.PlaceOf(FromPos).iLine}
            End Get
        End Property

        ''' <summary>Gives the style to every match of the pattern inside this range (lines are separated by vbLf).</summary>
        Public Sub SetStyle(style As Style, regexPattern As String)
            SetStyle(style, regexPattern, RegexOptions.None)
        End Sub

        Public Sub SetStyle(style As Style, regexPattern As String, options As RegexOptions)
            Dim a = FromPos
            For Each m As Match In Regex.Matches(tb.Raw.Substring(a, ToPos - a), regexPattern, options)
                tb.SetMarks(a + m.Index, a + m.Index + m.Length, style)
            Next
        End Sub

        ''' <summary>Takes the given styles (every style when none is given) off this range.</summary>
        Public Sub ClearStyle(ParamArray styles As Style())
            tb.ClearMarks(FromPos, ToPos, styles)
        End Sub

        ''' <summary>Does nothing: a RichTextBox cannot fold lines.</summary>
        Public Sub ClearFoldingMarkers()
        End Sub

        ''' <summary>Does nothing: a RichTextBox cannot fold lines.</summary>
        Public Sub SetFoldingMarkers(startFoldingPattern As String, finishFoldingPattern As String)
        End Sub
    End Class

    Public Class TextChangedEventArgs
        Inherits EventArgs
        ''' <summary>The whole lines that changed.</summary>
        Public Property ChangedRange As Range
    End Class

    Public Class ToolTipNeededEventArgs
        Inherits EventArgs
        Public Property Place As Place
        Public Property HoveredWord As String
        Public Property ToolTipTitle As String
        Public Property ToolTipText As String
    End Class

    ''' <summary>
    ''' Here bookmarks are only a set of line indexes: nothing is drawn in the margin, and the
    ''' indexes do not shift when lines are inserted or removed above them. The library's bookmarks
    ''' are painted beside their lines and move with them.
    ''' </summary>
    Public Class BaseBookmarks
        Friend ReadOnly Lines As New SortedSet(Of Integer)
        Public Sub Add(lineIndex As Integer)
            Lines.Add(lineIndex)
        End Sub
        Public Sub Remove(lineIndex As Integer)
            Lines.Remove(lineIndex)
        End Sub
    End Class

    Public Class PrintDialogSettings
        Public Property Title As String
        Public Property Header As String
        Public Property Footer As String
        Public Property IncludeLineNumbers As Boolean
        Public Property ShowPageSetupDialog As Boolean
        Public Property ShowPrintDialog As Boolean
        Public Property ShowPrintPreviewDialog As Boolean
    End Class

    Public Class FastColoredTextBox
        Inherits UserControl

        Public Shadows Event TextChanged As EventHandler(Of TextChangedEventArgs)
        ''' <summary>Raised once typing pauses (100 ms), for all the lines changed since the last time.</summary>
        Public Event TextChangedDelayed As EventHandler(Of TextChangedEventArgs)
        ''' <summary>Raised when the mouse rests on a word; a ToolTipText set by the handler is shown.</summary>
        Public Event ToolTipNeeded As EventHandler(Of ToolTipNeededEventArgs)

        Private Const LF As Char = ChrW(10)
        Private Declare Auto Function SendMessage Lib "user32.dll" (hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr

        Friend ReadOnly Box As New RichTextBox With {.Dock = DockStyle.Fill, .WordWrap = False, .AcceptsTab = True, .DetectUrls = False,
            .HideSelection = False, .BorderStyle = BorderStyle.None, .Font = New Font("Courier New", 9.75F)}
        ''' <summary>The text as the box holds it: lines end in vbLf.</summary>
        Friend Raw As String = ""
        Private ReadOnly Marks As New List(Of Style)   ' the style of each character of Raw (Nothing = none)
        Private ReadOnly Fonts As New Dictionary(Of FontStyle, Font)
        Private ReadOnly UndoList As New List(Of String), RedoList As New List(Of String)
        Private ReadOnly DelayTimer As New Timer With {.Interval = 100}
        Private ReadOnly HoverTimer As New Timer With {.Interval = 500}
        Private ReadOnly Tip As New ToolTip
        Private delayedFrom As Integer = Integer.MaxValue, delayedTo As Integer = -1
        Private wholeText, restoring As Boolean
        Private lastMouse As Point

        Public Sub New()
            Controls.Add(Box)
            ActiveControl = Box
            AddHandler Box.TextChanged, AddressOf Box_TextChanged
            AddHandler Box.KeyDown, AddressOf Box_KeyDown
            AddHandler Box.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler Box.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler Box.MouseMove, AddressOf Box_MouseMove
            AddHandler Box.MouseLeave, Sub() HoverTimer.Stop()
            AddHandler DelayTimer.Tick, AddressOf DelayTimer_Tick
            AddHandler HoverTimer.Tick, AddressOf HoverTimer_Tick
        End Sub

        ''' <summary>The whole text; lines end in vbCrLf.</summary>
        Public Overrides Property Text As String
            Get
                Return Raw.Replace(vbLf, vbCrLf)
            End Get
            Set(value As String)
                wholeText = True
                Box.Text = value
                wholeText = False
            End Set
        End Property

        ''' <summary>The selected text's range; with nothing selected Start and End are both the caret.</summary>
        Public ReadOnly Property Selection As Range
            Get
                ' The range is built afresh from the box's selection on each read and cannot be
                ' assigned. In the library, Selection can also be set to move the selection.
                Return New Range(Me, PlaceOf(Box.SelectionStart), PlaceOf(Box.SelectionStart + Box.SelectionLength))
            End Get
        End Property

        Public ReadOnly Property Range As Range
            Get
                Return New Range(Me, New Place(0, 0), PlaceOf(Raw.Length))
            End Get
        End Property

        Public ReadOnly Property SelectedText As String
            Get
                Return Box.SelectedText.Replace(vbLf, vbCrLf)
            End Get
        End Property

        ''' <summary>Moves the caret to an offset in Text (each line break counts two characters).</summary>
        Public WriteOnly Property SelectionStart As Integer
            Set(value As Integer)
                ' In this stub the property can only be set. The library's SelectionStart can also
                ' be read.
                Dim i = 0, breaks = 0
                Do While i < Raw.Length AndAlso i + breaks < value
                    If Raw(i) = LF Then breaks += 1
                    i += 1
                Loop
                Box.Select(i, 0)
            End Set
        End Property

        ''' <summary>
        ''' Stored here but never read. The library draws vertical lines beside folding blocks when
        ''' this is True.
        ''' </summary>
        Public Property ShowFoldingLines As Boolean
        ''' <summary>
        ''' Stored here but never read. The library marks changed lines in this colour.
        ''' </summary>
        Public Property ChangedLineColor As Color
        Public ReadOnly Property Bookmarks As New BaseBookmarks

        ''' <summary>Inserts text at the caret, in place of the selection.</summary>
        Public Sub InsertText(text As String)
            InsertText(text, True)
        End Sub

        Public Sub InsertText(text As String, jumpToCaret As Boolean)
            Box.SelectedText = text
            If jumpToCaret Then Box.ScrollToCaret()
        End Sub

        Public Sub GoEnd()
            Box.Select(Raw.Length, 0)
            Box.ScrollToCaret()
        End Sub

        Public Function GetLine(iLine As Integer) As Range
            Return LinesRange(iLine, iLine)
        End Function

        Public Function GetLineText(iLine As Integer) As String
            Return Raw.Split(LF)(iLine)
        End Function

        ''' <summary>Moves the caret to the first bookmark after the line (or else the first one).</summary>
        Public Sub GotoNextBookmark(iLine As Integer)
            If Bookmarks.Lines.Count = 0 Then Return
            Dim after = Bookmarks.Lines.Where(Function(l) l > iLine)
            GoToLine(If(after.Any(), after.First(), Bookmarks.Lines.Min))
        End Sub

        ''' <summary>Moves the caret to the last bookmark before the line (or else the last one).</summary>
        Public Sub GotoPrevBookmark(iLine As Integer)
            If Bookmarks.Lines.Count = 0 Then Return
            Dim before = Bookmarks.Lines.Where(Function(l) l < iLine)
            GoToLine(If(before.Any(), before.Last(), Bookmarks.Lines.Max))
        End Sub

        ''' <summary>Does nothing: a RichTextBox cannot hide lines.</summary>
        Public Sub CollapseBlock(fromLine As Integer, toLine As Integer)
        End Sub

        ''' <summary>Prints the text (with the header, footer and page number, and line numbers if asked) after the dialogs asked for.
        ''' With a preview, printing is left to the preview's print button.</summary>
        Public Sub Print(settings As PrintDialogSettings)
            Dim lines = Raw.Split(LF)
            Dim index = 0, page = 0
            Using doc As New PrintDocument With {.DocumentName = settings.Title}
                AddHandler doc.BeginPrint, Sub()
                                               index = 0
                                               page = 0
                                           End Sub
                AddHandler doc.PrintPage, Sub(s, e)
                                              Dim g = e.Graphics, area = e.MarginBounds, h = Box.Font.GetHeight(e.Graphics)
                                              page += 1
                                              g.DrawString(settings.Header, Box.Font, Brushes.Black, area.Left, area.Top - 2 * h)
                                              Dim y As Single = area.Top
                                              Do While index < lines.Length AndAlso y + h <= area.Bottom
                                                  Dim number = If(settings.IncludeLineNumbers, (index + 1).ToString().PadLeft(5) & "  ", "")
                                                  g.DrawString(number & lines(index).Replace(vbTab, "    "), Box.Font, Brushes.Black, area.Left, y)
                                                  y += h
                                                  index += 1
                                              Loop
                                              g.DrawString((settings.Footer & "    " & page).Trim(), Box.Font, Brushes.Black, area.Left, area.Bottom + h)
                                              e.HasMorePages = index < lines.Length
                                          End Sub
                If settings.ShowPageSetupDialog Then
                    Using d As New PageSetupDialog With {.Document = doc}
                        If d.ShowDialog() <> DialogResult.OK Then Return
                    End Using
                End If
                If settings.ShowPrintPreviewDialog Then
                    Using d As New PrintPreviewDialog With {.Document = doc}
                        d.ShowDialog()
                    End Using
                    Return
                End If
                If settings.ShowPrintDialog Then
                    Using d As New PrintDialog With {.Document = doc, .UseEXDialog = True}
                        If d.ShowDialog() <> DialogResult.OK Then Return
                    End Using
                End If
                doc.Print()
            End Using
        End Sub

        Public Sub Undo()
            Restore(UndoList, RedoList)
        End Sub

        Public Sub Redo()
            Restore(RedoList, UndoList)
        End Sub

        ''' <summary>Asks for a line number and moves the caret there.</summary>
        Public Sub ShowGoToDialog()
            Dim count = Raw.Split(LF).Length
            Using f As New Form With {.Text = "Go To Line", .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                      .ClientSize = New Size(260, 95), .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim label As New Label With {.Text = "Line number (1 - " & count & "):", .Location = New Point(10, 10), .AutoSize = True}
                Dim number As New NumericUpDown With {.Minimum = 1, .Maximum = count, .Value = Selection.Start.iLine + 1, .Location = New Point(10, 32), .Width = 240}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(94, 62)}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(175, 62)}
                f.Controls.AddRange(New Control() {label, number, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog() = DialogResult.OK Then GoToLine(CInt(number.Value) - 1)
            End Using
        End Sub

        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e)
            Box.ForeColor = ForeColor
            ShowStyles(0, Raw.Length)
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            If BackColor.A < 255 Then Return   ' a RichTextBox takes no transparent colour (the WPF host may pass one on)
            Box.BackColor = BackColor
            ShowStyles(0, Raw.Length)
        End Sub

        ' ---- places, lines and styles ----

        Friend Function PlaceOf(pos As Integer) As Place
            Dim line = 0, lineStart = 0
            For i = 0 To pos - 1
                If Raw(i) = LF Then
                    line += 1
                    lineStart = i + 1
                End If
            Next
            Return New Place(pos - lineStart, line)
        End Function

        Friend Function PosOf(p As Place) As Integer
            Dim pos = 0
            For i = 1 To p.iLine
                Dim nl = Raw.IndexOf(LF, pos)
                If nl < 0 Then Return Raw.Length
                pos = nl + 1
            Next
            Dim lineEnd = Raw.IndexOf(LF, pos)
            If lineEnd < 0 Then lineEnd = Raw.Length
            Return Math.Min(pos + Math.Max(p.iChar, 0), lineEnd)
        End Function

        Private Function LinesRange(fromLine As Integer, toLine As Integer) As Range
            Return New Range(Me, New Place(0, fromLine), New Place(GetLineText(toLine).Length, toLine))
        End Function

        Private Sub GoToLine(iLine As Integer)
            Box.Select(PosOf(New Place(0, iLine)), 0)
            Box.ScrollToCaret()
            Box.Focus()
        End Sub

        Friend Sub SetMarks(from As Integer, [to] As Integer, style As Style)
            For i = from To [to] - 1
                Marks(i) = style
            Next
            ShowStyles(from, [to])
        End Sub

        Friend Sub ClearMarks(from As Integer, [to] As Integer, styles As Style())
            For i = from To [to] - 1
                If styles.Length = 0 OrElse Array.IndexOf(styles, Marks(i)) >= 0 Then Marks(i) = Nothing
            Next
            ShowStyles(from, [to])
        End Sub

        ''' <summary>Shows the characters from..to-1 in their styles' colours and font styles (unstyled ones plain).</summary>
        Private Sub ShowStyles(from As Integer, [to] As Integer)
            If [to] <= from Then Return
            Dim selStart = Box.SelectionStart, selLength = Box.SelectionLength
            SendMessage(Box.Handle, &HB, IntPtr.Zero, IntPtr.Zero)   ' WM_SETREDRAW off while the selection moves
            Dim i = from
            Do While i < [to]
                Dim j = i + 1
                Do While j < [to] AndAlso Marks(j) Is Marks(i)
                    j += 1
                Loop
                Dim style = TryCast(Marks(i), TextStyle)
                Box.Select(i, j - i)
                Box.SelectionColor = If(BrushColor(style?.ForeBrush), Box.ForeColor)
                Box.SelectionBackColor = If(BrushColor(style?.BackgroundBrush), Box.BackColor)
                Dim fs = If(style Is Nothing, FontStyle.Regular, style.FontStyle)
                If Not Fonts.ContainsKey(fs) Then Fonts(fs) = New Font(Box.Font, fs)
                Box.SelectionFont = Fonts(fs)
                i = j
            Loop
            Box.Select(selStart, selLength)
            SendMessage(Box.Handle, &HB, New IntPtr(1), IntPtr.Zero)
            Box.Invalidate()
        End Sub

        ' The colour of a solid brush that is not fully transparent, else Nothing.
        Private Shared Function BrushColor(b As Brush) As Color?
            Dim solid = TryCast(b, SolidBrush)
            If solid Is Nothing OrElse solid.Color.A = 0 Then Return Nothing
            Return solid.Color
        End Function

        ' ---- events of the inner box ----

        Private Sub Box_TextChanged(sender As Object, e As EventArgs)
            Dim t = Box.Text
            If t = Raw AndAlso Not wholeText Then Return
            ' The change lies between the common beginning (p characters) and the common end (s characters) of old and new text.
            Dim n = Math.Min(t.Length, Raw.Length), p = 0, s = 0
            Do While p < n AndAlso t(p) = Raw(p)
                p += 1
            Loop
            Do While s < n - p AndAlso t(t.Length - 1 - s) = Raw(Raw.Length - 1 - s)
                s += 1
            Loop
            Dim caret = t.Length - s
            If wholeText Then p = 0 : s = 0   ' the box has dropped all colouring
            If Not restoring Then
                UndoList.Add(Raw)
                If UndoList.Count > 100 Then UndoList.RemoveAt(0)
                RedoList.Clear()
            End If
            Marks.RemoveRange(p, Raw.Length - p - s)
            Marks.InsertRange(p, New Style(t.Length - p - s - 1) {})
            Raw = t
            ShowStyles(p, t.Length - s)
            If restoring Then Box.Select(caret, 0)
            Dim a = PlaceOf(p).iLine, b = PlaceOf(t.Length - s).iLine
            delayedFrom = Math.Min(delayedFrom, a)
            delayedTo = Math.Max(delayedTo, b)
            RaiseEvent TextChanged(Me, New TextChangedEventArgs With {.ChangedRange = LinesRange(a, b)})
            DelayTimer.Stop()
            DelayTimer.Start()
        End Sub

        Private Sub DelayTimer_Tick(sender As Object, e As EventArgs)
            DelayTimer.Stop()
            Dim last = Raw.Split(LF).Length - 1
            Dim r = LinesRange(Math.Min(delayedFrom, last), Math.Min(delayedTo, last))
            delayedFrom = Integer.MaxValue
            delayedTo = -1
            RaiseEvent TextChangedDelayed(Me, New TextChangedEventArgs With {.ChangedRange = r})
        End Sub

        ' Sets the text to the last entry of one history list, which loses it; the present text goes on the other.
        Private Sub Restore(history As List(Of String), other As List(Of String))
            If history.Count = 0 Then Return
            other.Add(Raw)
            restoring = True
            Text = history(history.Count - 1)
            history.RemoveAt(history.Count - 1)
            restoring = False
        End Sub

        Private Sub Box_KeyDown(sender As Object, e As KeyEventArgs)
            OnKeyDown(e)
            If e.Handled OrElse Not e.Control Then Return
            ' The box's own undo would also undo colouring, so Ctrl+Z and Ctrl+Y use the text history.
            If e.KeyCode = Keys.Z Then Undo() : e.SuppressKeyPress = True
            If e.KeyCode = Keys.Y Then Redo() : e.SuppressKeyPress = True
        End Sub

        Private Sub Box_MouseMove(sender As Object, e As MouseEventArgs)
            If e.Location = lastMouse Then Return
            lastMouse = e.Location
            Tip.Hide(Box)
            HoverTimer.Stop()
            HoverTimer.Start()
        End Sub

        Private Sub HoverTimer_Tick(sender As Object, e As EventArgs)
            HoverTimer.Stop()
            If Raw.Length = 0 Then Return
            Dim i = Box.GetCharIndexFromPosition(lastMouse), a = i, b = i
            Do While a > 0 AndAlso (Char.IsLetterOrDigit(Raw(a - 1)) OrElse Raw(a - 1) = "_"c)
                a -= 1
            Loop
            Do While b < Raw.Length AndAlso (Char.IsLetterOrDigit(Raw(b)) OrElse Raw(b) = "_"c)
                b += 1
            Loop
            If a = b Then Return
            Dim args As New ToolTipNeededEventArgs With {.Place = PlaceOf(i), .HoveredWord = Raw.Substring(a, b - a)}
            RaiseEvent ToolTipNeeded(Me, args)
            If String.IsNullOrEmpty(args.ToolTipText) Then Return
            Tip.ToolTipTitle = args.ToolTipTitle
            Tip.Show(args.ToolTipText, Box, lastMouse.X, lastMouse.Y + Box.Font.Height, 10000)
        End Sub
    End Class

    Public Class AutocompleteItem
        Public Property Text As String
        Public Property MenuText As String
        Public Property ToolTipTitle As String
        Public Property ToolTipText As String
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        ''' <summary>
        ''' imageIndex is ignored here. In the library it picks the item's icon from the menu's
        ''' image list.
        ''' </summary>
        Public Sub New(text As String, imageIndex As Integer, menuText As String, toolTipTitle As String, toolTipText As String)
            Me.Text = text
            Me.MenuText = menuText
            Me.ToolTipTitle = toolTipTitle
            Me.ToolTipText = toolTipText
        End Sub
    End Class

    Public Class AutocompleteItems
        Friend Source As IEnumerable(Of AutocompleteItem) = New AutocompleteItem() {}
        ''' <summary>The items to offer; the list is kept, so items added to it later are offered too.</summary>
        Public Sub SetAutocompleteItems(items As IEnumerable(Of AutocompleteItem))
            Source = items
        End Sub
    End Class

    ''' <summary>Offers the items that begin with the word being typed (letters, digits, "_" and "."), once it is
    ''' MinFragmentLength long. Up/Down choose, Enter or Tab (or a click) insert, Escape closes.</summary>
    Public Class AutocompleteMenu
        Inherits ToolStripDropDown

        Public Property AppearInterval As Integer = 500
        ''' <summary>
        ''' Never read here. The library uses this colour for the item under the mouse.
        ''' </summary>
        Public Property HoveredColor As Color
        Public Property MinFragmentLength As Integer = 2
        ''' <summary>
        ''' Never read here, so entry tooltips follow the ToolStrip's own timing. The library shows
        ''' an item's tooltip for this many milliseconds.
        ''' </summary>
        Public Property ToolTipDuration As Integer = 3000
        Public Shadows ReadOnly Property Items As New AutocompleteItems

        ''' <summary>
        ''' At most 20 matches are offered here. The library's menu lists every match in a scrolling
        ''' list.
        ''' </summary>
        Private Const MaxShown As Integer = 20
        Private ReadOnly tb As FastColoredTextBox
        Private ReadOnly AppearTimer As New Timer
        Private fragmentStart As Integer
        Private showing As Boolean

        Public Sub New(tb As FastColoredTextBox)
            Me.tb = tb
            AutoClose = False
            ShowItemToolTips = True
            AddHandler tb.Box.KeyPress, Sub()
                                            AppearTimer.Interval = Math.Max(1, AppearInterval)
                                            AppearTimer.Stop()
                                            AppearTimer.Start()
                                        End Sub
            AddHandler tb.Box.KeyDown, AddressOf Box_KeyDown
            AddHandler tb.Box.MouseDown, Sub() Close()
            AddHandler tb.Box.LostFocus, Sub() If Not showing Then Close()
            AddHandler AppearTimer.Tick, AddressOf AppearTimer_Tick
        End Sub

        Private Sub AppearTimer_Tick(sender As Object, e As EventArgs)
            AppearTimer.Stop()
            Dim caret = tb.Box.SelectionStart, t = tb.Raw, a = caret
            Do While a > 0 AndAlso (Char.IsLetterOrDigit(t(a - 1)) OrElse t(a - 1) = "_"c OrElse t(a - 1) = "."c)
                a -= 1
            Loop
            Dim fragment = t.Substring(a, caret - a)
            MyBase.Items.Clear()
            If fragment.Length >= Math.Max(1, MinFragmentLength) Then
                For Each item In Items.Source
                    If item.Text.StartsWith(fragment, StringComparison.OrdinalIgnoreCase) AndAlso item.Text <> fragment Then
                        Dim entry As New ToolStripMenuItem(If(item.MenuText, item.Text)) With {.Tag = item, .ToolTipText = item.ToolTipTitle & item.ToolTipText}
                        AddHandler entry.Click, Sub(s, ev) Insert(DirectCast(DirectCast(s, ToolStripItem).Tag, AutocompleteItem))
                        MyBase.Items.Add(entry)
                        If MyBase.Items.Count = MaxShown Then Exit For
                    End If
                Next
            End If
            If MyBase.Items.Count = 0 Then
                Close()
                Return
            End If
            fragmentStart = a
            Dim p = tb.Box.GetPositionFromCharIndex(caret)
            showing = True
            Show(tb.Box, New Point(p.X, p.Y + tb.Box.Font.Height + 2))
            MyBase.Items(0).Select()
            tb.Box.Focus()
            showing = False
        End Sub

        Private Sub Box_KeyDown(sender As Object, e As KeyEventArgs)
            If Not Visible Then Return
            Dim all = MyBase.Items.Cast(Of ToolStripItem).ToList()
            Dim current = Math.Max(0, all.FindIndex(Function(x) x.Selected))
            Select Case e.KeyCode
                Case Keys.Down : all(Math.Min(current + 1, all.Count - 1)).Select()
                Case Keys.Up : all(Math.Max(current - 1, 0)).Select()
                Case Keys.Enter, Keys.Tab : Insert(DirectCast(all(current).Tag, AutocompleteItem))
                Case Keys.Escape : Close()
                Case Else : Return
            End Select
            e.SuppressKeyPress = True
        End Sub

        ' Puts the item's text in place of the typed fragment.
        Private Sub Insert(item As AutocompleteItem)
            Close()
            Dim caret = tb.Box.SelectionStart
            tb.Box.Select(Math.Min(fragmentStart, caret), Math.Max(0, caret - fragmentStart))
            tb.InsertText(item.Text)
        End Sub
    End Class
End Namespace
