' Event handlers behind a WPF window that drive a ReoGrid spreadsheet control named tbl. They open
' and save CSV, text or xlsx files picked in dialogs, clear the workbook, undo and redo, resize
' the current sheet, auto-fit its columns, and hand the current sheet to a dataset dialog. Most
' handlers wrap their work in Try: the file handlers report errors in a message box, and the
' others drop them silently.
Imports System.Windows
Imports unvell.ReoGrid
Imports unvell.ReoGrid.IO

Public Class Table

    Private Sub Table_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

    End Sub

    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim WS_open As New System.Windows.Forms.OpenFileDialog
            WS_open.Filter = ""
            WS_open.DefaultExt = ".txt"
            WS_open.Filter = "CSV document (.csv)|*.csv|CSV document (.txt)|*.txt|Excel document (.xlsx)|*.xlsx"
            WS_open.Multiselect = False
            WS_open.CheckFileExists = True
            If WS_open.ShowDialog Then
                ' The format is chosen by a substring test on the lowercased full path, with the
                ' CSV test first. A path such as "a.txt.xlsx" contains ".txt", so it loads as CSV.
                If WS_open.FileName.ToLower.Contains(".csv") Or WS_open.FileName.ToLower.Contains(".txt") Then
                    ' CSV and text files load into the current worksheet only, while xlsx goes
                    ' through tbl.Load for the whole workbook.
                    tbl.CurrentWorksheet.LoadCSV(WS_open.FileName)
                ElseIf WS_open.FileName.ToLower.Contains(".xlsx") Then
                    tbl.Load(WS_open.FileName, FileFormat.Excel2007)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot open file." & vbCrLf & ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)

        End Try
    End Sub

    Private Sub btn_SaveFile_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim WS_Save As New System.Windows.Forms.SaveFileDialog
            WS_Save.Filter = ""
            WS_Save.DefaultExt = ".txt"
            WS_Save.Filter = "CSV document (.csv)|*.csv|CSV document (.txt)|*.txt|Excel document (.xlsx)|*.xlsx"
            If WS_Save.ShowDialog Then
                If WS_Save.FileName.ToLower.Contains(".csv") Or WS_Save.FileName.ToLower.Contains(".txt") Then
                    ' CSV export writes only the current worksheet, while the xlsx branch saves
                    ' through the workbook-level tbl.Save.
                    tbl.CurrentWorksheet.ExportAsCSV(WS_Save.FileName)
                ElseIf WS_Save.FileName.ToLower.Contains(".xlsx") Then
                    tbl.Save(WS_Save.FileName, FileFormat.Excel2007)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot save file." & vbCrLf & ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)

        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As RoutedEventArgs)
        Try
            If MessageBox.Show("Can you really remove all worksheets and create new empty worksheet?", "Clear Spreadsheet", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                ' Clearing leaves no worksheets, so a new sheet is created and added so that the
                ' grid is not left empty.
                tbl.Worksheets.Clear()
                Dim WS As Worksheet = tbl.CreateWorksheet
                tbl.Worksheets.Add(WS)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_undo_Click(sender As Object, e As RoutedEventArgs)
        tbl.Undo()
    End Sub

    Private Sub btn_redo_Click(sender As Object, e As RoutedEventArgs)
        tbl.Redo()
    End Sub

    Private Sub btnSetRows_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim c As Integer = 0
            ' If the user cancels or types text that is not a number, TryParse leaves c at 0, and
            ' the range check then shows the error.
            Integer.TryParse(InputBox("Set number of rows.", "Rows Count", 200), c)
            ' Both bounds are exclusive, so 1 to 1048575 rows are accepted.
            If c > 0 And c < 1048576 Then
                tbl.CurrentWorksheet.SetRows(c)
            Else
                MessageBox.Show("Out of range (0 > N < 1 048 576).", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSetColumns_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim c As Integer = 0
            Integer.TryParse(InputBox("Set number of columns.", "Columns Count", 100), c)
            ' Both bounds are exclusive, so 1 to 32767 columns are accepted.
            If c > 0 And c < 32768 Then
                tbl.CurrentWorksheet.SetCols(c)
            Else
                MessageBox.Show("Out of range (0 > N < 32 768).", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFitColumnsSize_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Columns is a count, so indices run from 0 to Columns-1.
            For i As Integer = 0 To tbl.CurrentWorksheet.Columns - 1
                tbl.CurrentWorksheet.AutoFitColumnWidth(i)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCreateDataset_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' A selection passes if it spans more than one cell in either direction, such as 1×5
            ' or 3×1; a single cell is rejected.
            If tbl.CurrentWorksheet.SelectionRange.Cols > 1 Or tbl.CurrentWorksheet.SelectionRange.Rows > 1 Then
                Dim DS As New win_CreateDataSet
                ' The modal dialog receives the live worksheet rather than the selected values.
                DS.CurrentSheet = tbl.CurrentWorksheet
                DS.ShowDialog()
            Else
                MessageBox.Show("Select data from that you can create new dataset.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
