' Builds an R script that turns the selected cells of a ReoGrid worksheet into a named R data
' frame, after letting the user pick a type for each column. LoadColumns reads the selection from
' CurrentSheet and fills itms with one Colls entry per column, guessing Text, Number or Date Time
' from a sample cell. The list and combo box handlers show and change those entries. The Apply
' handler checks the dataset name, writes one R vector per column, then a data.frame call and
' names() assignments, and hands the script to a new DataSet2 to run in R. The window refreshes
' the dataset display whenever it closes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Globalization
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class win_CreateDataSet
    Inherits Window

    Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' One sample cell text per selected column, at the same index as ColNames and itms; the Number
    ''' choice also uses it as its format string.
    ''' </summary>
    Public SampleVals As New List(Of String)
    Public ColNames As New List(Of String)
    ''' <summary>
    ''' Bound to lst_Columns; index i matches selected sheet column StartPos.Col + i and the R
    ''' variable col_i.
    ''' </summary>
    Public itms As New List(Of Colls)
    ''' <summary>
    ''' LoadColumns and the Apply handler read its SelectionRange, so it must be assigned before
    ''' either runs.
    ''' </summary>
    Public CurrentSheet As unvell.ReoGrid.Worksheet
    ''' <summary>
    ''' Lets LoadColumns run lazily, once, on the first focus of the name box or the first mouse
    ''' move over the grid.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' Holds a column's cleaned name, its type label ("Text", "Number" or "Date Time") and a
    ''' display format string. It raises no change notifications, so the list is re-bound after
    ''' edits.
    ''' </summary>
    Public Class Colls
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = Value
            End Set
        End Property
        Private m_Name As String

        Public Property Format() As String
            Get
                Return m_Format
            End Get
            Set(value As String)
                m_Format = Value
            End Set
        End Property
        Private m_Format As String

        Public Property FormatString() As String
            Get
                Return m_FormatString
            End Get
            Set(value As String)
                m_FormatString = Value
            End Set
        End Property
        Private m_FormatString As String

        Public Sub New(Name As String, Format As String, FormatString As String)
            m_Name = Name
            m_Format = Format
            m_FormatString = FormatString
        End Sub
    End Class


    ''' <summary>
    ''' Rebuilds every column entry from the current selection and re-binds the list. An exception
    ''' ends the load with no message.
    ''' </summary>
    Public Sub LoadColumns()
        Try

            itms.Clear()
            lst_Columns.SelectedIndex = -1
            cb_Format.SelectedIndex = -1
            ColNames.Clear()
            SampleVals.Clear()
            ' With a header, the first selected row gives the names and the row under it gives the
            ' samples.
            If cb_IncludeHeader.IsChecked = True Then
                For i As Integer = 0 To CurrentSheet.SelectionRange.Cols - 1
                    Dim c As Integer = CurrentSheet.SelectionRange.StartPos.Col
                    ColNames.Add(CurrentSheet.GetCellData(CurrentSheet.SelectionRange.StartPos.Row, c + i))
                    SampleVals.Add(CurrentSheet.GetCellData(CurrentSheet.SelectionRange.StartPos.Row + 1, c + i))

                Next
            Else

                ' Without a header, names are Col_1, Col_2, … and the first selected row is the
                ' sample.
                For i As Integer = 0 To CurrentSheet.SelectionRange.Cols - 1
                    Dim c As Integer = CurrentSheet.SelectionRange.StartPos.Col
                    ColNames.Add("Col_" & i + 1)
                    SampleVals.Add(CurrentSheet.GetCellData(CurrentSheet.SelectionRange.StartPos.Row, c + i))
                Next
            End If
            For i As Integer = 0 To ColNames.Count - 1
                Dim s As String
                Dim v As String
                Dim D As Double
                ' A sample that fails to parse goes on to the date test.
                If Double.TryParse(SampleVals(i), D) Then
                    s = "Number"
                    v = D.ToString
                Else
                    Dim dT As DateTime
                    ' A failed parse leaves dT at DateTime.MinValue, which equals Nothing, so the
                    ' test below sends such samples to Text.
                    DateTime.TryParse(SampleVals(i), dT)
                    If dT <> Nothing Then
                        s = "Date Time"
                        ' Only a display string; Apply always writes dates as yyyy-MM-dd HH:mm:ss,
                        ' whatever this pattern is.
                        v = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongDatePattern.ToString()
                    Else

                        s = "Text"
                        v = "No Format"
                    End If
                End If
                ' In VB an empty string also equals Nothing, so blank header cells get a generated
                ' name too.
                If ColNames(i) = Nothing Then
                    ColNames(i) = "Col_" & i + 1
                End If
                ' Strips spaces and operator or bracket characters, e.g. "Unit Price (%)" becomes
                ' "UnitPrice".
                Dim col As New Colls(ColNames(i).ToString().Replace(" ", "").Replace("+", "").Replace(",", "").Replace("*", "").Replace("/", "").Replace("^", "").Replace("(", "").Replace(")", "").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("<", "").Replace(">", "").Replace("%", "").Replace("-", ""), s, v)
                Me.itms.Add(col)
            Next

            ' Clearing ItemsSource first forces the list to re-read itms, since assigning the same
            ' list again would not refresh it.
            Me.lst_Columns.ItemsSource = Nothing
            Me.lst_Columns.ItemsSource = itms
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected column's type in cb_Format, using the same index order (0 Text, 1 Number,
    ''' 2 Date Time) that Button_Click reads back.
    ''' </summary>
    Private Sub lst_Columns_SelectionChanged(sender As Object, e As Windows.Controls.SelectionChangedEventArgs)
        Try
            If lst_Columns.SelectedIndex >= 0 Then

                Dim CurrentItem As Colls = lst_Columns.SelectedItem
                Select Case CurrentItem.Format
                    Case "Text"
                        cb_Format.SelectedIndex = 0
                    Case "Number"
                        cb_Format.SelectedIndex = 1
                    Case "Date Time"
                        cb_Format.SelectedIndex = 2
                End Select
                lbl_colName.Content = CurrentItem.Name

            Else
                lbl_colName.Content = ""
                cb_Format.SelectedIndex = -1
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub cb_IncludeHeader_Checked(sender As Object, e As RoutedEventArgs)
        LoadColumns()
    End Sub


    Private Sub txt_DataSetName_GotFocus(sender As Object, e As RoutedEventArgs)
        If FirstLoad = True Then
            LoadColumns()
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the cb_Format choice to the selected column; an unselected combo (-1) changes
    ''' nothing.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            If lst_Columns.SelectedIndex > -1 Then
                Dim c As Integer = lst_Columns.SelectedIndex
                If lst_Columns.SelectedIndex >= 0 Then
                    Select Case cb_Format.SelectedIndex
                        Case 0
                            itms(c).Format = "Text"
                            itms(c).FormatString = "No Format"
                        Case 1
                            itms(c).Format = "Number"
                            ' For Number the stored format string is just the column's sample
                            ' value.
                            itms(c).FormatString = SampleVals(c).ToString()
                        Case 2
                            itms(c).Format = "Date Time"
                            Dim currentCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture
                            itms(c).FormatString = currentCultureInfo.DateTimeFormat.LongDatePattern.ToString()
                    End Select


                    ' Re-binding shows the changed Colls values but drops the selection, so the
                    ' index is saved in c and restored.
                    Me.lst_Columns.ItemsSource = Nothing
                    Me.lst_Columns.ItemsSource = itms
                    Me.lst_Columns.SelectedIndex = c

                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only re-binds the list and restores the selection.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            If lst_Columns.SelectedIndex > -1 Then
                Dim c As Integer = lst_Columns.SelectedIndex
                Me.lst_Columns.ItemsSource = Nothing
                Me.lst_Columns.ItemsSource = itms
                Me.lst_Columns.SelectedIndex = c
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub Grid_MouseMove(sender As Object, e As Input.MouseEventArgs)
        Try
            If Me.FirstLoad = True Then
                LoadColumns()
                FirstLoad = False
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closing also raises the Closed event, whose handler calls DisplayDataSets again.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles btn_Cancel.Click
        Try
            DisplayDataSets()
            Me.Close()
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are doubled before quotes are escaped, so the backslashes added for quotes are
    ''' not doubled again: a"b\ becomes a\"b\\.
    ''' </summary>
    Friend Shared Function EscapeR(value As String) As String
        Return value.Replace("\", "\\").Replace("""", "\""")
    End Function

    ''' <summary>
    ''' Checks the name, builds the R script and creates the dataset. Any exception leaves the
    ''' window open and shows nothing.
    ''' </summary>
    Private Sub btn_Apply_Click(sender As Object, e As RoutedEventArgs) Handles btn_Apply.Click
        Try
            ' Runs the same character stripping as on losing focus, so the checks below see the
            ' cleaned name.
            If txt_DataSetName.Text <> "" Then txt_DataSetName_LostFocus(sender, e)
            Dim NewName As String = txt_DataSetName.Text.ToString
            If NewName = "" Then
                MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DataSetName.Focus()
                Exit Sub
            End If

            ' The name must differ from every existing dataset and plot name.
            For Each item In My.Application.lst_DataSets
                If item.Name = NewName Then
                    MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    txt_DataSetName.Focus()
                    txt_DataSetName.SelectAll()
                    Exit Sub
                End If
            Next
            For Each item In My.Application.lst_Plot
                If item.Name = NewName Then
                    MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    txt_DataSetName.Focus()
                    txt_DataSetName.SelectAll()
                    Exit Sub
                End If
            Next
            Dim newDataSet = New DataProcClass.DataSet2(NewName)

            Dim ColumnScript As String = ""
            For i As Integer = 0 To Me.itms.Count - 1
                Dim CurrentLine As String = "c("
                Dim c As Integer = Me.CurrentSheet.SelectionRange.StartPos.Col
                ' Data starts one row below the header when the header box is checked.
                Dim r As Integer = Me.CurrentSheet.SelectionRange.StartPos.Row + If(Me.cb_IncludeHeader.IsChecked = True, 1, 0)

                ' The row count excludes the header row, so a 5-row selection with a header yields
                ' 4 values per column.
                For ii As Integer = 0 To CurrentSheet.SelectionRange.Rows - 1 - If(Me.cb_IncludeHeader.IsChecked = True, 1, 0)
                    ' Empty cells stay "NA" and are written as R's unquoted NA.
                    Dim CellValue As String = "NA"

                    If IsNothing(CurrentSheet.GetCellData(r + ii, c + i)) = False Then

                        CellValue = CurrentSheet.GetCellData(r + ii, c + i)
                    End If
                    If CellValue = "NA" Then
                        CurrentLine &= "NA,"
                    Else
                        Select Case Me.itms(i).Format

                            Case "Text"
                                CurrentLine &= """" & EscapeR(CellValue) & ""","
                            Case "Number"
                                Dim CommaTempValue As Double
                                If Double.TryParse(CellValue, CommaTempValue) Then
                                    ' Numbers are quoted and later converted by as.numeric;
                                    ' replacing the comma turns a culture decimal comma into R's
                                    ' dot, e.g. 3,5 becomes "3.5".
                                    CurrentLine &= """" & CommaTempValue.ToString.Replace(",", ".") & ""","
                                Else
                                    CurrentLine &= "NA,"
                                End If

                            Case "Date Time"
                                Dim Val As New DateTime
                                DateTime.TryParse(CellValue, Val)
                                ' Parses as (Val = Nothing) = False, i.e. the value parsed to
                                ' something other than DateTime.MinValue.
                                If Val = Nothing = False Then
                                    ' This layout matches the strptime format used for the column
                                    ' below.
                                    CurrentLine &= """" & Format(Val, "yyyy-MM-dd HH:mm:ss") & ""","
                                Else
                                    CurrentLine &= "NA,"
                                End If

                        End Select
                    End If
                Next
                ' Replaces the trailing comma with the closing parenthesis.
                CurrentLine = CurrentLine.Substring(0, CurrentLine.Length - 1) & ")"

                ' Example: a Number column 1 gives col_1<- as.numeric(c("2","NA",...)); Text
                ' columns stay a plain c(...).
                Select Case Me.itms(i).Format
                    Case "Text"
                        CurrentLine = "col_" & i & "<- " & CurrentLine
                    Case "Number"
                        CurrentLine = "col_" & i & "<- as.numeric(" & CurrentLine & ")"
                    Case "Date Time"
                        CurrentLine = "col_" & i & "<- strptime(" & CurrentLine & ", format=""%Y-%m-%d %H:%M:%S"")"
                End Select
                ColumnScript &= vbNewLine & CurrentLine
            Next

            ' Produces e.g. ds<-data.frame( col_0, col_1, row.names = NULL, ...); every column
            ' variable is listed in index order.
            ColumnScript &= vbNewLine & Me.txt_DataSetName.Text.ToString & "<-data.frame("
            For i As Integer = 0 To Me.itms.Count - 1
                ColumnScript &= " col_" & i & ","
            Next
            ' The checkbox value is upper-cased to give R's TRUE or FALSE.
            ColumnScript &= " row.names = NULL, check.rows = FALSE, check.names = TRUE, fix.empty.names = TRUE,  stringsAsFactors =" & Me.cb_StringAsFactor.IsChecked.Value.ToString.ToUpper & ")" & vbNewLine

            ' Column names come from ColNames, cleaned and escaped the same way, and are set by
            ' position after data.frame, e.g. names(ds)[1] <- "Name".
            For i As Integer = 0 To Me.ColNames.Count - 1
                ColumnScript &= "names(" & txt_DataSetName.Text.ToString & ")[" & i + 1 & "] <- """ & EscapeR(ColNames(i).ToString().Replace(" ", "").Replace("+", "").Replace(",", "").Replace("*", "").Replace("/", "").Replace("^", "").Replace("(", "").Replace(")", "").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("<", "").Replace(">", "").Replace("%", "").Replace("-", "")) & """" & vbNewLine
            Next

            newDataSet = New DataProcClass.DataSet2(txt_DataSetName.Text)
            ' The dataset is registered before its create command runs, then the script is stored
            ' on that command and executed in R.
            My.Application.lst_DataSets.Add(newDataSet)
            Dim createCommand = New DataProcClass.create(newDataSet)
            createCommand.dataset = ColumnScript
            newDataSet.Objects.Add(createCommand)
            newDataSet.ExecuteInR(True)
            Me.Close()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty name shows an error and takes focus back; otherwise the same characters stripped
    ''' from column names are removed from the name.
    ''' </summary>
    Private Sub txt_DataSetName_LostFocus(sender As Object, e As RoutedEventArgs) Handles txt_DataSetName.LostFocus
        Try
            If txt_DataSetName.Text = "" Then
                MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DataSetName.Focus()
                Exit Sub
            Else
                txt_DataSetName.Text = txt_DataSetName.Text.ToString().Replace(" ", "").Replace("+", "").Replace(",", "").Replace("*", "").Replace("/", "").Replace("^", "").Replace("(", "").Replace(")", "").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("<", "").Replace(">", "").Replace("%", "").Replace("-", "")

            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the dataset display on every close, including after Apply.
    ''' </summary>
    Private Sub win_CreateDataSet_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        DisplayDataSets()
    End Sub
End Class
