' Lets the user lay out a geographic facet in a four-column sheet (row, col, code, name), previews
' it as a grid of icons, and turns it into R `data.frame` source text. Loading sets up the sheet's
' headers. Every workbook action rebuilds the preview from the sheet, and the mouse wheel zooms
' it. The apply button calls GetGridCode to validate the sheet, and it sets IsApply and closes the
' window only when that text is non-empty.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports unvell.ReoGrid
Public Class win_Geofacet_definition    
    ''' <summary>
    ''' Stays False when the window is closed any other way; only a successful apply sets it True.
    ''' </summary>
    Public IsApply As Boolean = False
    Private Sub win_Geofacet_definition_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            Dim mysheet As Worksheet = tbl.CurrentWorksheet
            ' Fixing four columns matches the cell indices 0 to 3 read by LoadGeoFacet and
            ' GetGridCode.
            mysheet.ColumnCount = 4
            With mysheet.ColumnHeaders(0)
                .Text = "row"
                .Width = 40
            End With
            With mysheet.ColumnHeaders(1)
                .Text = "col"
                .Width = 40
            End With
            With mysheet.ColumnHeaders(2)
                .Text = "code"
                .Width = 60
            End With
            With mysheet.ColumnHeaders(3)
                .Text = "name"
                .Width = 80
            End With
            myZoom.Zoom = 1
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Every action the grid reports triggers a full rebuild, so the preview follows each edit.
    ''' </summary>
    Private Sub tbl_ActionPerformed(sender As Object, e As Events.WorkbookActionEventArgs) Handles tbl.ActionPerformed
        LoadGeoFacet()
    End Sub

    Private Sub LoadGeoFacet()
        Try
            Dim mrowcount As Integer = 0
            Dim mcolcount As Integer = 0
            Dim mysheet = tbl.CurrentWorksheet
            mygrd.Children.Clear()
            ' The first pass finds the largest row and col values, with unparsable cells read as
            ' 0. For example, rows 1, 3 and 2 give three 38-pixel grid rows.
            For i = 0 To mysheet.RowCount - 1
                Dim mw As Integer = 0
                Integer.TryParse(mysheet.GetCellData(i, 0), mw)
                If mrowcount = 0 Then
                    mrowcount = mw
                Else
                    If mrowcount < mw Then mrowcount = mw
                End If

                mw = 0
                Integer.TryParse(mysheet.GetCellData(i, 1), mw)
                If mcolcount = 0 Then
                    mcolcount = mw
                Else
                    If mcolcount < mw Then mcolcount = mw
                End If
            Next

            ' Children were already cleared, but the old row and column definitions stay when no
            ' positive position exists.
            If mcolcount > 0 And mrowcount > 0 Then
                mygrd.RowDefinitions.Clear()
                mygrd.ColumnDefinitions.Clear()
                For i = 0 To mrowcount - 1
                    Dim tmpr As New RowDefinition
                    tmpr.Height = New GridLength(38)
                    mygrd.RowDefinitions.Add(tmpr)
                Next

                For i = 0 To mcolcount - 1
                    Dim tmpc As New ColumnDefinition
                    tmpc.Width = New GridLength(38)
                    mygrd.ColumnDefinitions.Add(tmpc)
                Next

                Dim geomImage As System.Windows.Media.ImageSource
                ' The bitmap is loaded once with OnLoad caching and shared by every icon placed
                ' below.
                Dim bitmapImagegeom As New BitmapImage()
                bitmapImagegeom.BeginInit()
                bitmapImagegeom.CacheOption = BitmapCacheOption.OnLoad
                bitmapImagegeom.UriSource = New Uri("pack://application:,,,/Norvetix;component/Images/geom_ribbon.png")
                bitmapImagegeom.EndInit()
                geomImage = bitmapImagegeom

                For i = 0 To mysheet.RowCount - 1
                    Dim mrow As Integer = 0
                    Integer.TryParse(mysheet.GetCellData(i, 0), mrow)
                    Dim mcol As Integer = 0
                    Integer.TryParse(mysheet.GetCellData(i, 1), mcol)

                    ' Rows with a blank or non-positive position are skipped. The 1-based sheet
                    ' values map to 0-based grid cells, so row 2, col 3 lands in grid row 1,
                    ' column 2.
                    If mrow > 0 And mcol > 0 Then
                        Dim img As New Image
                        img.Width = 32
                        img.Height = 32
                        img.Source = geomImage
                        Grid.SetColumn(img, mcol - 1)
                        Grid.SetRow(img, mrow - 1)
                        mygrd.Children.Add(img)

                        Dim mcode As String = mysheet.GetCellData(i, 2)
                        Dim mname As String = mysheet.GetCellData(i, 3)
                        Dim mtooltip = "row: " & vbTab & mrow & vbCrLf & "col: " & vbTab & mcol & vbCrLf & "code: " & vbTab & mcode & vbCrLf & "name: " & vbTab & mname
                        img.ToolTip = mtooltip
                        ' The label shares the icon's cell and sits top-centre over it, but only
                        ' when a code is given.
                        If mcode <> "" Then
                            Dim mlbl As New Label
                            mlbl.Content = mcode
                            mlbl.FontWeight = FontWeights.Bold
                            mlbl.Padding = New Thickness(0)
                            mlbl.Margin = New Thickness(0)
                            mlbl.Foreground = New SolidColorBrush(Colors.Black)
                            mlbl.HorizontalAlignment = Windows.HorizontalAlignment.Center
                            mlbl.VerticalAlignment = Windows.VerticalAlignment.Top
                            mlbl.VerticalContentAlignment = Windows.VerticalAlignment.Top
                            mlbl.ToolTip = mtooltip

                            Grid.SetColumn(mlbl, mcol - 1)
                            Grid.SetRow(mlbl, mrow - 1)
                            mygrd.Children.Add(mlbl)
                        End If

                    End If
                Next
                ' Zoom is reset so a rebuilt preview always starts at normal scale.
                myZoom.Zoom = 1
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each wheel notch scales the zoom by 10% of its current value: 1 becomes 1.1 then 1.21 going
    ''' up, or 0.9 going down. A step that would leave the 0.05 to 200 range is skipped.
    ''' </summary>
    Private Sub myZoom_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try

            If e.Delta > 0 Then
                If myZoom.Zoom + myZoom.Zoom * 0.1 <= 200 Then
                    myZoom.Zoom = myZoom.Zoom + myZoom.Zoom * 0.1
                End If
            Else
                If myZoom.Zoom - myZoom.Zoom * 0.1 >= 0.05 Then
                    myZoom.Zoom = myZoom.Zoom - myZoom.Zoom * 0.1
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Collects rows with positive row and col values; rows without a position are ignored even if
    ''' they have text. A positioned row missing code or name shows an error with its 1-based sheet
    ''' row and returns "". For example, rows (1,1,A,Alpha) and (1,2,B,Beta) give
    ''' `data.frame(row=c(1, 1),col=c(1, 2),code=c("A", "B"),name=c("Alpha", "Beta"))`.
    ''' </summary>
    Public Function GetGridCode() As String
        Try

            Dim mysheet = tbl.CurrentWorksheet
            Dim mGridFacet As String
            Dim mrow As New List(Of Integer)
            Dim mcol As New List(Of Integer)
            Dim mcode As New List(Of String)
            Dim mname As New List(Of String)
            For i = 0 To mysheet.RowCount - 1
                Dim irow As Integer = 0
                Integer.TryParse(mysheet.GetCellData(i, 0), irow)
                Dim icol As Integer = 0
                Integer.TryParse(mysheet.GetCellData(i, 1), icol)
                Dim icode As String = mysheet.GetCellData(i, 2)
                Dim iname As String = mysheet.GetCellData(i, 3)
                If irow > 0 And icol > 0 Then
                    If icode <> "" And iname <> "" Then
                        mrow.Add(irow)
                        mcol.Add(icol)
                        ' Code and name are escaped and wrapped in double quotes to form R string
                        ' literals.
                        mcode.Add("""" & win_CreateDataSet.EscapeR(icode) & """")
                        mname.Add("""" & win_CreateDataSet.EscapeR(iname) & """")
                    Else
                        MessageBox.Show("Missing data in row " & (i + 1) & ".", "Error")
                        Return ""
                    End If


                End If
            Next
            ' When no row qualifies, mGridFacet is never assigned and Nothing is returned; an
            ' exception also ends the function with Nothing.
            If mrow.Count > 0 AndAlso mrow.Count = mcol.Count And mrow.Count = mcode.Count And mrow.Count = mname.Count Then
                mGridFacet = "data.frame("
                mGridFacet &= "row=c(" & String.Join(", ", mrow) & "),"
                mGridFacet &= "col=c(" & String.Join(", ", mcol) & "),"
                mGridFacet &= "code=c(" & String.Join(", ", mcode) & "),"
                mGridFacet &= "name=c(" & String.Join(", ", mname) & ")"
                mGridFacet &= ")"
            End If
            Return mGridFacet
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Closes without touching IsApply, so the caller sees a cancel.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        ' Visual Basic compares Nothing equal to "", so both a validation failure and an empty
        ' sheet keep the window open.
        If GetGridCode() <> "" Then
            IsApply = True
            Me.Close()
        End If
    End Sub
End Class
