' Stand-in for the unvell.ReoGrid spreadsheet control, which no registry serves.
' It holds only the types and members that Norvetix calls. Each worksheet is a DataTable of text cells
' shown in an editable DataGrid (one tab per worksheet); cell edits can be undone and redone; CSV is
' read and written here, Excel 2007 (.xlsx) files through the ClosedXML package.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Windows.Controls
Imports ClosedXML.Excel
Imports Microsoft.VisualBasic.FileIO

Namespace unvell.ReoGrid

    Public Structure CellPosition
        Public Property Row As Integer
        Public Property Col As Integer
    End Structure

    Public Class RangePosition
        Public Property StartPos As CellPosition
        Public Property Rows As Integer
        Public Property Cols As Integer
    End Class

    Public Class ColumnHeader
        Friend ReadOnly Column As New DataGridTextColumn

        Public WriteOnly Property Text As String
            Set(value As String)
                Column.Header = value
            End Set
        End Property

        Public WriteOnly Property Width As Integer
            Set(value As Integer)
                Column.Width = New DataGridLength(value)
            End Set
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Tab As New TabItem
        Private ReadOnly Owner As ReoGridControl
        Private ReadOnly Table As New DataTable
        Private ReadOnly Grid As New DataGrid With {.AutoGenerateColumns = False, .CanUserAddRows = False, .CanUserDeleteRows = False,
            .CanUserSortColumns = False, .CanUserReorderColumns = False, .SelectionUnit = DataGridSelectionUnit.Cell,
            .EnableColumnVirtualization = True, .RowHeaderWidth = 40}
        Private ReadOnly Headers As New List(Of ColumnHeader)
        Private m_Selection As New RangePosition With {.Rows = 1, .Cols = 1}
        Private loading As Boolean

        Friend Sub New(owner As ReoGridControl, name As String)
            Me.Owner = owner
            Tab.Header = name
            Tab.Tag = Me
            Tab.Content = Grid
            AddHandler Grid.LoadingRow, Sub(s, e) e.Row.Header = (e.Row.GetIndex() + 1).ToString(CultureInfo.CurrentCulture)
            AddHandler Grid.SelectedCellsChanged, AddressOf Grid_SelectedCellsChanged
            AddHandler Table.ColumnChanging, Sub(s, e) If Not loading Then owner.Record(e.Row, e.Column.Ordinal, e.Row(e.Column), e.ProposedValue)
            AddHandler Table.ColumnChanged, Sub() If Not loading Then owner.OnAction()
            loading = True
            SetCols(100)
            SetRows(200)
            loading = False
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return CStr(Tab.Header)
            End Get
        End Property

        Public Property ColumnCount As Integer
            Get
                Return Table.Columns.Count
            End Get
            Set(value As Integer)
                SetCols(value)
            End Set
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Columns As Integer
            Get
                Return Table.Columns.Count
            End Get
        End Property

        ''' <summary>The block of cells selected in the grid (the cell A1 before any selection).</summary>
        Public ReadOnly Property SelectionRange As RangePosition
            Get
                Return m_Selection
            End Get
        End Property

        Public ReadOnly Property ColumnHeaders(index As Integer) As ColumnHeader
            Get
                Return Headers(index)
            End Get
        End Property

        Public Sub SetRows(rows As Integer)
            Grid.ItemsSource = Nothing
            Do While Table.Rows.Count < rows
                Table.Rows.Add()
            Loop
            Do While Table.Rows.Count > rows
                Table.Rows.RemoveAt(Table.Rows.Count - 1)
            Loop
            Grid.ItemsSource = Table.DefaultView
            If Not loading Then Owner.OnAction()
        End Sub

        Public Sub SetCols(cols As Integer)
            Do While Table.Columns.Count < cols
                Dim i = Table.Columns.Count
                Table.Columns.Add("C" & i, GetType(String))
                Dim h As New ColumnHeader With {.Text = ColumnName(i)}
                h.Column.Binding = New Windows.Data.Binding("C" & i)
                Headers.Add(h)
                Grid.Columns.Add(h.Column)
            Loop
            Do While Table.Columns.Count > cols
                Table.Columns.RemoveAt(Table.Columns.Count - 1)
                Grid.Columns.Remove(Headers(Headers.Count - 1).Column)
                Headers.RemoveAt(Headers.Count - 1)
            Loop
            If Not loading Then Owner.OnAction()
        End Sub

        ''' <summary>The text in a cell, or Nothing for an empty cell or one outside the sheet.</summary>
        Public Function GetCellData(row As Integer, col As Integer) As Object
            If row < 0 OrElse row >= Table.Rows.Count OrElse col < 0 OrElse col >= Table.Columns.Count Then Return Nothing
            Dim v = Table.Rows(row)(col)
            If TypeOf v Is DBNull OrElse CStr(v) = "" Then Return Nothing
            Return v
        End Function

        ''' <summary>Reads a CSV file (delimiter ",", ";" or tab, whichever the first line has most of) into the sheet.</summary>
        Public Sub LoadCSV(path As String)
            Dim first = If(File.ReadLines(path).FirstOrDefault(), "")
            Dim delimiter = {",", ";", vbTab}.OrderByDescending(Function(d) first.Split(CChar(d)).Length).First()
            Dim rows As New List(Of String())
            Using parser As New TextFieldParser(path, Encoding.UTF8, True)
                parser.SetDelimiters(delimiter)
                parser.HasFieldsEnclosedInQuotes = True
                Do Until parser.EndOfData
                    rows.Add(parser.ReadFields())
                Loop
            End Using
            Fill(rows)
            Owner.OnAction()
        End Sub

        ''' <summary>Writes the used part of the sheet (up to the last non-empty row and column) as CSV.</summary>
        Public Sub ExportAsCSV(path As String)
            Dim lastRow = -1, lastCol = -1
            For r = 0 To Table.Rows.Count - 1
                For c = 0 To Table.Columns.Count - 1
                    If GetCellData(r, c) IsNot Nothing Then lastRow = r : lastCol = Math.Max(lastCol, c)
                Next
            Next
            Dim lines As New List(Of String)
            For r = 0 To lastRow
                Dim fields As New List(Of String)
                For c = 0 To lastCol
                    Dim s = CStr(GetCellData(r, c))
                    If s IsNot Nothing AndAlso s.IndexOfAny({","c, """"c, ChrW(13), ChrW(10)}) >= 0 Then s = """" & s.Replace("""", """""") & """"
                    fields.Add(s)
                Next
                lines.Add(String.Join(",", fields))
            Next
            File.WriteAllLines(path, lines, New UTF8Encoding(False))
        End Sub

        Public Sub AutoFitColumnWidth(col As Integer)
            Headers(col).Column.Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
        End Sub

        ''' <summary>Puts rows of cell texts into the sheet from A1, growing it where needed; other cells are emptied.</summary>
        Friend Sub Fill(rows As List(Of String()))
            loading = True
            SetCols(Math.Max(Table.Columns.Count, If(rows.Count = 0, 0, rows.Max(Function(r) r.Length))))
            Dim count = Math.Max(Table.Rows.Count, rows.Count)
            Grid.ItemsSource = Nothing
            Table.Rows.Clear()
            For Each r In rows
                Table.Rows.Add(r)
            Next
            SetRows(count)
            loading = False
        End Sub

        Private Sub Grid_SelectedCellsChanged(sender As Object, e As SelectedCellsChangedEventArgs)
            If Grid.SelectedCells.Count = 0 Then Return
            Dim r0 = Integer.MaxValue, r1 = -1, c0 = Integer.MaxValue, c1 = -1
            For Each cell In Grid.SelectedCells
                Dim r = Grid.Items.IndexOf(cell.Item), c = Grid.Columns.IndexOf(cell.Column)
                r0 = Math.Min(r0, r) : r1 = Math.Max(r1, r)
                c0 = Math.Min(c0, c) : c1 = Math.Max(c1, c)
            Next
            m_Selection = New RangePosition With {.StartPos = New CellPosition With {.Row = r0, .Col = c0}, .Rows = r1 - r0 + 1, .Cols = c1 - c0 + 1}
        End Sub

        ''' <summary>Spreadsheet column name: A ... Z, AA, AB ...</summary>
        Private Shared Function ColumnName(index As Integer) As String
            Dim s = ""
            index += 1
            Do While index > 0
                index -= 1
                s = ChrW(65 + index Mod 26) & s
                index \= 26
            Loop
            Return s
        End Function
    End Class

    Public Class ReoGridControl
        Inherits UserControl

        ''' <summary>Raised after a cell is edited and after any other change to the sheets.</summary>
        Public Event ActionPerformed As EventHandler(Of Events.WorkbookActionEventArgs)

        Private Class CellEdit
            Public Row As DataRow, Col As Integer, OldValue As Object, NewValue As Object
        End Class

        Private ReadOnly Tabs As New TabControl With {.TabStripPlacement = Dock.Bottom}
        Private ReadOnly UndoList As New Stack(Of CellEdit), RedoList As New Stack(Of CellEdit)
        Private replaying As Boolean

        Public Sub New()
            Content = Tabs
            AddHandler Worksheets.CollectionChanged, AddressOf Worksheets_CollectionChanged
            Worksheets.Add(CreateWorksheet())
        End Sub

        Public ReadOnly Property Worksheets As New ObservableCollection(Of Worksheet)

        ''' <summary>The worksheet whose tab is selected (the first one if none is).</summary>
        Public ReadOnly Property CurrentWorksheet As Worksheet
            Get
                Dim tab = TryCast(Tabs.SelectedItem, TabItem)
                If tab IsNot Nothing Then Return DirectCast(tab.Tag, Worksheet)
                Return Worksheets.FirstOrDefault()
            End Get
        End Property

        ''' <summary>A new 200 x 100 worksheet named "SheetN"; add it to Worksheets to show it.</summary>
        Public Function CreateWorksheet() As Worksheet
            Dim i = 1
            Do While Worksheets.Any(Function(w) w.Name = "Sheet" & i)
                i += 1
            Loop
            Return New Worksheet(Me, "Sheet" & i)
        End Function

        ''' <summary>Replaces the worksheets with those of an Excel 2007 (.xlsx) file.</summary>
        Public Sub Load(path As String, format As IO.FileFormat)
            Dim sheets As New List(Of Worksheet)
            Using wb As New XLWorkbook(path)
                For Each xs In wb.Worksheets
                    Dim lastRow = If(xs.LastRowUsed()?.RowNumber(), 0), lastCol = If(xs.LastColumnUsed()?.ColumnNumber(), 0)
                    Dim rows As New List(Of String())
                    For r = 1 To lastRow
                        Dim fields(lastCol - 1) As String
                        For c = 1 To lastCol
                            Dim v = xs.Cell(r, c).Value
                            fields(c - 1) = If(v.IsDateTime AndAlso v.GetDateTime().TimeOfDay = TimeSpan.Zero, v.GetDateTime().ToShortDateString(), v.ToString())
                        Next
                        rows.Add(fields)
                    Next
                    Dim ws As New Worksheet(Me, xs.Name)
                    ws.Fill(rows)
                    sheets.Add(ws)
                Next
            End Using
            Worksheets.Clear()
            If sheets.Count = 0 Then sheets.Add(CreateWorksheet())
            For Each ws In sheets
                Worksheets.Add(ws)
            Next
            OnAction()
        End Sub

        ''' <summary>Writes every worksheet to an Excel 2007 (.xlsx) file; cell texts that read as numbers are stored as numbers.</summary>
        Public Sub Save(path As String, format As IO.FileFormat)
            Using wb As New XLWorkbook()
                For Each ws In Worksheets
                    Dim xs = wb.Worksheets.Add(ws.Name)
                    For r = 0 To ws.RowCount - 1
                        For c = 0 To ws.ColumnCount - 1
                            Dim text = CStr(ws.GetCellData(r, c)), number As Double
                            If text Is Nothing Then Continue For
                            If Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, number) Then
                                xs.Cell(r + 1, c + 1).Value = number
                            Else
                                xs.Cell(r + 1, c + 1).Value = text
                            End If
                        Next
                    Next
                Next
                wb.SaveAs(path)
            End Using
        End Sub

        ''' <summary>
        ''' Only edits made to single cells are undoable here. Resizing a sheet, loading a file and
        ''' changes to the worksheet list are never recorded. ReoGrid's undo also covers actions
        ''' such as inserting rows and changing styles.
        ''' </summary>
        Public Sub Undo()
            If UndoList.Count = 0 Then Return
            Dim edit = UndoList.Pop()
            Apply(edit, edit.OldValue)
            RedoList.Push(edit)
        End Sub

        Public Sub Redo()
            If RedoList.Count = 0 Then Return
            Dim edit = RedoList.Pop()
            Apply(edit, edit.NewValue)
            UndoList.Push(edit)
        End Sub

        Friend Sub Record(row As DataRow, col As Integer, oldValue As Object, newValue As Object)
            If replaying OrElse Equals(oldValue, newValue) Then Return
            UndoList.Push(New CellEdit With {.Row = row, .Col = col, .OldValue = oldValue, .NewValue = newValue})
            RedoList.Clear()
        End Sub

        Friend Sub OnAction()
            ' The event arguments carry nothing here, so a handler cannot tell which action
            ' happened. ReoGrid's WorkbookActionEventArgs names the action that was performed.
            RaiseEvent ActionPerformed(Me, New Events.WorkbookActionEventArgs)
        End Sub

        Private Sub Apply(edit As CellEdit, value As Object)
            ' A cell whose row or column has since been removed is skipped.
            If edit.Row.RowState = DataRowState.Detached OrElse edit.Col >= edit.Row.Table.Columns.Count Then Return
            replaying = True
            edit.Row(edit.Col) = value
            replaying = False
        End Sub

        Private Sub Worksheets_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            Dim selected = Tabs.SelectedItem
            Tabs.Items.Clear()
            For Each ws In Worksheets
                Tabs.Items.Add(ws.Tab)
            Next
            Tabs.SelectedItem = If(Tabs.Items.Contains(selected), selected, Tabs.Items.Cast(Of Object).FirstOrDefault())
            ' Replacing the whole worksheet list, as Load does through Clear, drops all undo and
            ' redo history. Merely adding or removing a single sheet keeps it.
            If e.Action = NotifyCollectionChangedAction.Reset Then
                UndoList.Clear()
                RedoList.Clear()
            End If
        End Sub
    End Class
End Namespace

Namespace unvell.ReoGrid.Events
    Public Class WorkbookActionEventArgs
        Inherits EventArgs
    End Class
End Namespace

Namespace unvell.ReoGrid.IO
    Public Enum FileFormat
        Excel2007
    End Enum
End Namespace
