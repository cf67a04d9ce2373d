' Shows a preview of the most recently created dataset in a WPF DataGrid. LoadDatasetSample finds
' the dataset whose Name followed by RunID equals LastCreatedDataset, reads its tab-separated
' preview file from the temp folder through ConvertCSVtoDataTable, and binds the result to the
' grid. It then adds each column's type to its header and styles the header and cells by that
' type. ClearDatasetSample blanks the labels, unbinds the grid and shows an error text. Both run
' their UI work through the control's dispatcher, and row headers are numbered from one as rows
' load.
Imports System.Data
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class cTable_Grid

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Converts a file that contains data separeted by tabs, to a dataTable
    ''' </summary>
    Public Shared Function ConvertCSVtoDataTable(ByVal strFilePath As String) As DataTable
        ' Any failure is thrown to the caller, whose Catch shows it. This includes an empty
        ' file, where the first ReadLine returns Nothing and Split throws.
        Dim dt As New DataTable
        ' The reader is disposed at End Using before File.Delete runs, because a reader that is
        ' still open would hold the file and the delete would fail.
        Using sr As New IO.StreamReader(strFilePath)
            'read the first line and create datatable columns
            Dim line As String = sr.ReadLine
            'support for files that use TAB
            Dim strArray As String() = line.Split(vbTab)
            ' Each header field becomes a String-typed column, in file order. DataTable rejects
            ' duplicate column names, so a header that repeats a name throws
            ' DuplicateNameException.
            For Each str As String In strArray
                dt.Columns.Add(str)
            Next
            'then split lines data to subsequent datatable rows
            Do While sr.EndOfStream <> True
                line = sr.ReadLine
                'this adds columns delimited by TAB
                Dim strArray1 As String() = line.Split(vbTab)
                ' NewRow gives a detached row with the table's schema, and it only becomes part of
                ' the table at Rows.Add below.
                Dim dr As DataRow
                dr = dt.NewRow
                Dim i As Integer = 0
                For i = 0 To strArray.Length - 1
                    ' A data line with fewer fields than the header throws
                    ' IndexOutOfRangeException, so the whole load fails. Extra
                    ' fields beyond the header count are dropped.
                    dr(i) = strArray1(i)
                Next
                dt.Rows.Add(dr)
            Loop
        End Using
        ' The preview file is consumed on a successful read. A second call for the same
        ' dataset finds no file and leaves the grid unchanged. If an exception occurs, the
        ' file stays on disk and the reader is closed.
        IO.File.Delete(strFilePath)
        ' Every cell holds the raw text from the file, so no column is typed as numeric or date
        ' here.
        Return dt

    End Function

    ''' <summary>
    ''' Fills the labels and grid for the dataset named by LastCreatedDataset. The preview file must
    ''' already exist in the temp folder and the dataset must already be in
    ''' My.Application.lst_DataSets when this runs.
    ''' </summary>
    Public Sub LoadDatasetSample()
        Try
            ' Invoke runs the lambda synchronously on the UI thread, so an exception raised inside
            ' it comes back out of Invoke and reaches the Catch below. The Exit Sub further down
            ' leaves only the lambda.
            Me.Dispatcher.Invoke(Sub()
                                     Dim dset As DataProcClass.DataSet2 = Nothing
                                     ' The labels are cleared first, so a call that finds no
                                     ' matching dataset leaves them empty instead of showing the
                                     ' previous dataset.
                                     lbl_dat.Content = ""
                                     lbl_desc.Content = ""
                                     lbl_err.Content = ""
                                     Dim final_columnDefs As New List(Of String)
                                     ' The loop does not stop at the first match. If several
                                     ' entries match, the last one sets the labels and dset, while
                                     ' final_columnDefs gathers the definitions of all of them.
                                     For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                                         ' The match key is Name joined directly to RunID. For
                                         ' example, Name "iris" and RunID 3 give "iris3". An entry
                                         ' only counts if it has Info and a non-empty
                                         ' Final_ColumnsDef.
                                         If ((My.Application.lst_DataSets.Item(i).Name & My.Application.lst_DataSets.Item(i).RunID).ToString = LastCreatedDataset) AndAlso (Not IsNothing(My.Application.lst_DataSets.Item(i).Info) AndAlso Not IsNothing(My.Application.lst_DataSets.Item(i).Info.Final_ColumnsDef) AndAlso My.Application.lst_DataSets.Item(i).Info.Final_ColumnsDef.Count > 0) Then
                                             final_columnDefs.AddRange(My.Application.lst_DataSets.Item(i).Info.Final_ColumnsDef)
                                             lbl_dat.Content = My.Application.lst_DataSets.Item(i).Name
                                             lbl_desc.Content = " [" & My.Application.lst_DataSets.Item(i).Info.ToolTip & "]"
                                             dset = My.Application.lst_DataSets.Item(i)
                                         End If
                                     Next
                                     ' A matched dataset that reports zero columns gets its labels
                                     ' set but no grid update.
                                     If IsNothing(dset) = False AndAlso dset.Info.NColumns <> 0 Then
                                         ' The path is
                                         ' <temp>\Norvetix\<LastCreatedDataset>.prw.
                                         Dim filetowrite As String = IO.Path.Combine(IO.Path.Combine(IO.Path.GetTempPath(), "Norvetix"), LastCreatedDataset & ".prw")
                                         ' If the file is missing, the labels still show the newly
                                         ' matched dataset while the grid keeps its earlier
                                         ' content.
                                         If IO.File.Exists(filetowrite) = True Then
                                             Dim dt As DataTable = ConvertCSVtoDataTable(filetowrite)
                                             ' The prompt comes after the file has already been
                                             ' read and deleted. Answering No therefore keeps the
                                             ' old grid, and a later call cannot load this preview
                                             ' again.
                                             If dt.Columns.Count > 200 AndAlso MessageBox.Show("Your dataset has more than 200 columns. Do you still want to display it?", "Quetion", MessageBoxButton.YesNo, MessageBoxImage.Question) = Windows.MessageBoxResult.No Then
                                                 Exit Sub
                                             End If
                                             ' The loop below reaches the generated columns by
                                             ' position, so it relies on grd.Columns following the
                                             ' same order as dt.Columns.
                                             grd.ItemsSource = dt.DefaultView
                                             grd.AutoGenerateColumns = True
                                             For i As Integer = 0 To dt.Columns.Count - 1
                                                 ' The test includes i equal to NColumns. With
                                                 ' NColumns 3 and a table of 5 columns, indices 0
                                                 ' through 3 get a type header and styles, and index
                                                 ' 4 keeps the plain generated header.
                                                 If dset.Info.NColumns >= i Then
                                                     Dim cDef As String = dset.Info.Final_ColumnsDef(i)
                                                     ' The type goes on a second header line. For
                                                     ' example, column "age" with definition " integer"
                                                     ' becomes "age", a line break, then "[integer]".
                                                     grd.Columns(i).Header = grd.Columns(i).Header & vbCrLf & "[" & cDef.Trim & "]"
                                                     ' Format Cell Style depending on the type of column
                                                     Dim cellStyle As New Style()
                                                     Dim headerStyle As New Style()
                                                     ' An empty definition leaves both styles without
                                                     ' setters, so the column keeps default alignment and
                                                     ' header color.
                                                     If cDef <> "" Then
                                                         ' Matching is case-sensitive after trimming, which
                                                         ' is why "date" and "Date" are listed separately.
                                                         ' Text types are left-aligned with brown headers,
                                                         ' numeric types are right-aligned with teal headers,
                                                         ' and date and time types are right-aligned with
                                                         ' midnight blue headers. Logical values are centered
                                                         ' under a dark gray header. Any other type gets a
                                                         ' black header and default cell alignment.
                                                         Select Case cDef.Trim
                                                             Case "character"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Left))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Brown)))
                                                             Case "factor"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Left))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(System.Windows.Media.Color.FromRgb(78, 0, 0))))
                                                             Case "complex"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Teal)))
                                                             Case "double"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Teal)))
                                                             Case "integer"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Teal)))
                                                             Case "numeric"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Teal)))
                                                             Case "single"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Teal)))
                                                             Case "raw"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Teal)))
                                                             Case "date"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.MidnightBlue)))
                                                             Case "datetime"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.MidnightBlue)))
                                                             Case "POSIXct"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.MidnightBlue)))
                                                             Case "POSIXlt"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.MidnightBlue)))
                                                             Case "POSIXt"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.MidnightBlue)))
                                                             Case "Date"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Right))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.MidnightBlue)))
                                                             Case "logical"
                                                                 cellStyle.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment.Center))
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.DarkGray)))
                                                             Case Else
                                                                 headerStyle.Setters.Add(New Setter(TextBlock.ForegroundProperty, New SolidColorBrush(Colors.Black)))
                                                         End Select
                                                     End If
                                                     ' The row style is rebuilt and assigned again for
                                                     ' every styled column, and only the last assignment
                                                     ' stays. It makes a row's text bold while the mouse
                                                     ' is over it.
                                                     Dim rowStyle As New Style
                                                     Dim trgHover As New Trigger
                                                     trgHover.Property = DataGridRow.IsMouseOverProperty
                                                     trgHover.Value = True
                                                     trgHover.Setters.Add(New Setter(TextBlock.FontWeightProperty, FontWeights.Bold))
                                                     rowStyle.Triggers.Add(trgHover)
                                                     grd.RowStyle = rowStyle
                                                     grd.Columns(i).CellStyle = cellStyle
                                                     grd.Columns(i).HeaderStyle = headerStyle
                                                 End If
                                             Next
                                         End If
                                     End If

                                 End Sub)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in cTable_Grid.LoadDataSample", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the dataset labels, puts the error text in lbl_err, and unbinds the grid so no stale
    ''' preview remains on screen. Like the load method, it can be called from any thread because it
    ''' goes through the dispatcher.
    ''' </summary>
    Public Sub ClearDatasetSample()
        Try
            Me.Dispatcher.Invoke(Sub()
                                     lbl_dat.Content = ""
                                     lbl_desc.Content = ""
                                     lbl_err.Content = "An error has occurred while processing the dataset. For more information, see the Log panel."
                                     grd.ItemsSource = Nothing
                                 End Sub)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in cTable_Grid.LoadDataSample", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub grd_LoadingRow(sender As Object, e As System.Windows.Controls.DataGridRowEventArgs) Handles grd.LoadingRow
        ' GetIndex is zero-based, so the first row shows 1. LoadingRow fires whenever a row
        ' container is prepared, including containers reused during virtualized scrolling, which
        ' keeps the numbers in step with the visible rows.
        e.Row.Header = e.Row.GetIndex() + 1
    End Sub
End Class
