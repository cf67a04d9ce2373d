' Property panel for the read settings of a DataProcClass.excel object. On first load the Loaded
' handler copies each setting into its control. From then on, each check-box and text-box handler
' writes its control's value straight back to CurrentObject, and firstLoad separates these two
' phases. Menu items put sample values or a chosen path into the text boxes, which reach
' CurrentObject through the same text-changed handlers. Enter runs the main window's plot.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_excel

    Public CurrentObject As DataProcClass.excel
    ''' <summary>
    ''' True until the Loaded handler has filled the controls; while it is set, the change handlers
    ''' ignore the events that filling raises.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The main window must be a MainWindow or DirectCast throws; Nothing is passed as
            ' sender and event args.
            DirectCast(Application.Current.MainWindow(), MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_excel_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded


        ' CurrentObject must be assigned before the first load, since it is read here without a
        ' null check.
        If firstLoad Then
            txt_fileName.Text = CurrentObject.FileName
            If CurrentObject.ColNames Then
                col_names.IsChecked = True
            Else
                col_names.IsChecked = False
            End If
            txt_sheet.Text = CurrentObject.Sheet
            txt_range.Text = CurrentObject.Range

            txt_col_types.Text = CurrentObject.ColTypes

            txt_NA_strings.Text = CurrentObject.na
            If CurrentObject.trim_ws Then
                chb_trim_ws.IsChecked = True
            Else
                chb_trim_ws.IsChecked = False
            End If

            ' These three boxes are not validated here, and their change handlers store the raw
            ' text back unchanged.
            txt_skip.Text = CurrentObject.skip
            txt_n_max.Text = CurrentObject.n_max
            txt_guess_max.Text = CurrentObject.guess_max

            firstLoad = False
        End If
    End Sub

    Private Sub col_names_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.ColNames = True
        End If

    End Sub

    Private Sub col_names_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.ColNames = False
        End If
    End Sub

    Private Sub txt_sheet_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.Sheet = txt_sheet.Text
        End If
    End Sub

    Private Sub txt_range_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.Range = txt_range.Text
        End If
    End Sub


    Private Sub txt_fileName_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.FileName = txt_fileName.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)


        Try
            Dim myOpenFileDialog As New System.Windows.Forms.OpenFileDialog
            Dim fileName As String

            myOpenFileDialog.Filter = "Excel Files (*.xlsx)|*.xlsx|Excel Old Files (*.xls)|*.xls|All files (*.*)|*.*"

            myOpenFileDialog.Multiselect = False
            myOpenFileDialog.CheckFileExists = True
            If myOpenFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                fileName = IO.Path.GetFileNameWithoutExtension(myOpenFileDialog.FileName.ToString).Replace(" ", "_")
                Dim path As String = myOpenFileDialog.FileName.ToString.Replace("\", "/")
                ' Forward slashes and surrounding double quotes are kept in the stored text, so
                ' C:\x\book.xlsx becomes "C:/x/book.xlsx".
                txt_fileName.Text = """" + path + """"

            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' This sample is a bare position, while the next menu gives a quoted name; the quotes stay
        ' in the text and so in Sheet.
        txt_sheet.Text = "1"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_sheet.Text = """Sheet1"""

    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_range.Text = """B3:D87"""

    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_range.Text = """Sheet1!B3:D87"""
    End Sub

    Private Sub txt_col_types_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.ColTypes = txt_col_types.Text
        End If
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        ' Sets the text to two double-quote characters, that is an empty quoted string.
        txt_NA_strings.Text = """"""
    End Sub

    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_NA_strings.Text = """NA"""
    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_NA_strings.Text = """-"""
    End Sub

    Private Sub txt_NA_strings_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.na = txt_NA_strings.Text
        End If
    End Sub

    Private Sub chb_trim_ws_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.trim_ws = True
        End If
    End Sub

    Private Sub chb_trim_ws_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.trim_ws = False
        End If
    End Sub

    Private Sub txt_skip_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.skip = txt_skip.Text
        End If
    End Sub

    Private Sub txt_n_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.n_max = txt_n_max.Text
        End If
    End Sub

    Private Sub txt_guess_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.guess_max = txt_guess_max.Text
        End If
    End Sub

    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        Dim val As String = ""
        ' Tag is read late-bound from the clicked menu item and wrapped in double quotes, so a Tag
        ' of date gives "date".
        val = """" & sender.Tag & """"

        ' Appends to an existing c(...) list, otherwise starts a new one. For example,
        ' c("numeric") plus date gives c("numeric", "date"). Empty or other text, c() included, is
        ' replaced by c("date").
        If txt_col_types.Text.StartsWith("c(") And txt_col_types.Text.EndsWith(")") And txt_col_types.Text <> "c()" Then
            ' Removes the closing parenthesis, adds a comma and the new quoted entry, then closes
            ' the list again; the text change then updates ColTypes.
            txt_col_types.Text = txt_col_types.Text.Substring(0, txt_col_types.Text.Length - 1) + ", " + val + ")"
        Else
            txt_col_types.Text = "c(" + val + ")"
        End If

    End Sub

    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        ' The Tag holds a range written with single quotes, and each one becomes a double quote,
        ' so 'A1:C10' turns into "A1:C10".
        txt_range.Text = sender.Tag.ToString.Replace("'", """")
    End Sub
End Class
