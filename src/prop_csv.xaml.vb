' Provides a WPF property panel that edits the reading options of a CSV object from DataProcClass.
' The Loaded handler copies every option from CurrentObject into the controls once, then clears
' firstLoad. After that, each TextChanged, Checked, Unchecked or SelectionChanged handler writes
' its control's value straight back to the same property. Menu items only put preset text into a
' control, so their values reach the object through that control's change handler. Text options
' are kept in the object as literal argument text, such as quoted strings, c(...) lists or
' url(...) calls.
Imports DataProcClass
Imports System.Windows.Input
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_csv
    ''' <summary>
    ''' Must be assigned before the panel loads, because the Loaded handler reads its properties
    ''' without a null check; all change handlers write into this same instance.
    ''' </summary>
    Public CurrentObject As CSV
    ''' <summary>
    ''' Stays True until the Loaded handler has filled every control, so the change handlers that
    ''' fire while controls are being filled do not write back. It also keeps a later Loaded event,
    ''' such as on re-adding the panel to the visual tree, from overwriting the user's edits with
    ''' the object's values.
    ''' </summary>
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' Pressing Enter in the data box runs the main window's plot-run click handler directly, with
    ''' no sender or event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub
    Private Sub prop_csv_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_fileName.Text = CurrentObject.FileName
            'dati
            If CurrentObject.IncludeHeader = True Then
                header.IsChecked = True
            Else
                header.IsChecked = False
            End If
            ' Separator, decimal and quote values are shown exactly as stored, surrounding quote
            ' characters included.
            txt_sep.Text = CurrentObject.ColumnsSeparator
            txt_dec.Text = CurrentObject.DecimalSeparator
            txt_quote.Text = CurrentObject.quote
            txt_col_names.Text = CurrentObject.CustomNames
            If CurrentObject.CharacterToFactor = True Then
                chb_as_is.IsChecked = True
            Else
                chb_as_is.IsChecked = False
            End If
            txt_NA_strings.Text = CurrentObject.NAstring
            txt_col_classes.Text = CurrentObject.CutomClasses
            txt_nrows.Text = CurrentObject.ReadNrows
            txt_skip.Text = CurrentObject.SkipNrows

            txt_comment_char.Text = CurrentObject.CommentChar

            ' The stored encoding includes its quote characters, so the case labels must match
            ' them exactly; a value that matches no case leaves the combo box selection unchanged.
            ' The order of these indexes must stay in step with cb_Encoding_SelectionChanged and
            ' with the order of the combo box items.
            Select Case CurrentObject.Encoding
                Case """unknown"""
                    cb_Encoding.SelectedIndex = 0
                Case """latin1"""
                    cb_Encoding.SelectedIndex = 1
                Case """UTF-8"""
                    cb_Encoding.SelectedIndex = 2
                Case """bytes"""
                    cb_Encoding.SelectedIndex = 3
            End Select

            If CurrentObject.CheckNames = True Then
                chb_check_names.IsChecked = True
            Else
                chb_check_names.IsChecked = False
            End If
            If CurrentObject.Fill = True Then
                chb_fill.IsChecked = True
            Else
                chb_fill.IsChecked = False
            End If
            If CurrentObject.StripWhite = True Then
                chb_strip_white.IsChecked = True
            Else
                chb_strip_white.IsChecked = False
            End If

            If CurrentObject.SkipBlankLines = True Then
                chb_blank_lines_skip.IsChecked = True
            Else
                chb_blank_lines_skip.IsChecked = False
            End If
            If CurrentObject.SkipNull = True Then
                chb_skipNul.IsChecked = True
            Else
                chb_skipNul.IsChecked = False
            End If

            txt_text.Text = CurrentObject._Text
            ' Cleared only after every control is set, so none of the assignments above are echoed
            ' back into CurrentObject.
            firstLoad = False
        End If

    End Sub

    Private Sub txt_fileName_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.FileName = txt_fileName.Text
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a local file and puts its path, as quoted text, into the file-name box;
    ''' the box's TextChanged handler then stores it.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim myDialog As New System.Windows.Forms.OpenFileDialog
            myDialog.Filter = ""
            myDialog.DefaultExt = ".txt"
            myDialog.Multiselect = False
            myDialog.CheckFileExists = True
            Dim out As Windows.Forms.DialogResult = myDialog.ShowDialog()
            ' Any result other than Cancel is taken as a chosen file.
            If out <> Windows.Forms.DialogResult.Cancel Then
                Dim fileName As String = IO.Path.GetFileNameWithoutExtension(myDialog.FileName.ToString()).Replace(" ", "_")
                ' Backslashes become forward slashes before quoting, so C:\data\a.csv is written
                ' as "C:/data/a.csv". Any exception from the dialog is caught and the file-name
                ' box keeps its text.
                Dim path As String = myDialog.FileName.ToString().Replace("\", "/")
                txt_fileName.Text = """" & path & """"
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Inserts a sample url(...) address for the user to edit, but only once loading has finished.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            txt_fileName.Text = "url(""http://example.com/data.csv"")"
        End If

    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            txt_fileName.Text = "url(""ftp://example.com/data.csv"")"
        End If
    End Sub

    Private Sub header_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.IncludeHeader = True
        End If
    End Sub
    Private Sub header_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.IncludeHeader = False
        End If
    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then

            Dim str As String = txt_sep.Text
            ' Text already enclosed in double quotes is stored unchanged; anything else is
            ' wrapped. For example, ; is stored as ";" while "\t" stays "\t". A lone " counts as
            ' both starting and ending with a quote, so it is stored unwrapped.
            If str.StartsWith("""") And str.EndsWith("""") Then
                CurrentObject.ColumnsSeparator = str
            Else
                CurrentObject.ColumnsSeparator = """" & str & """"
            End If
        End If
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_sep.Text = """\t"""
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_sep.Text = ""","""
    End Sub
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        ' Sets an empty quoted string, which the separator handler stores unchanged because it
        ' already starts and ends with a quote.
        txt_sep.Text = """"""
    End Sub

    ''' <summary>
    ''' Uses the same wrapping rule as the column separator: "." is kept as it is, and a typed , is
    ''' stored as ",".
    ''' </summary>
    Private Sub txt_dec_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then

            Dim str As String = txt_dec.Text
            If str.StartsWith("""") And str.EndsWith("""") Then
                CurrentObject.DecimalSeparator = str
            Else
                CurrentObject.DecimalSeparator = """" & str & """"
            End If
        End If
    End Sub
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_dec.Text = """."""
    End Sub
    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_dec.Text = ""","""
    End Sub

    Private Sub txt_col_names_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.CustomNames = txt_col_names.Text
        End If
    End Sub

    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_col_names.Text = "c(""Col_A"", ""Col_B"")"
    End Sub
    Private Sub chb_as_is_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.CharacterToFactor = True
        End If
    End Sub
    Private Sub chb_as_is_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.CharacterToFactor = False
        End If
    End Sub
    Private Sub txt_NA_strings_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.NAstring = txt_NA_strings.Text
        End If
    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_NA_strings.Text = "c(""NA"")"
    End Sub

    Private Sub txt_col_classes_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.CutomClasses = txt_col_classes.Text
        End If
    End Sub
    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        ' The class name comes from the clicked menu item's Tag, read through late binding, and is
        ' wrapped in double quotes before being added to the list.
        Dim newClass = ""
        newClass = """" & sender.Tag & """"
        ' If the text is already a non-empty c(...) list, the new class is added before the closing
        ' parenthesis. For example, c("numeric") becomes c("numeric", "character"). Any other text
        ' is replaced by a new one-item list.
        If txt_col_classes.Text.StartsWith("c(") And txt_col_classes.Text.EndsWith(")") And txt_col_classes.Text <> "c()" Then
            txt_col_classes.Text = txt_col_classes.Text.Substring(0, txt_col_classes.Text.Length - 1) & ", " & newClass & ")"
        Else
            txt_col_classes.Text = "c(" & newClass & ")"
        End If
    End Sub

    ''' <summary>
    ''' The text is assigned to ReadNrows with no check here that it is a number.
    ''' </summary>
    Private Sub txt_nrows_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.ReadNrows = txt_nrows.Text
        End If
    End Sub
    Private Sub txt_skip_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.SkipNrows = txt_skip.Text
        End If
    End Sub
    Private Sub chb_check_names_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.CheckNames = True
        End If
    End Sub

    Private Sub chb_check_names_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.CheckNames = False
        End If
    End Sub

    Private Sub chb_fill_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.Fill = True
        End If
    End Sub
    Private Sub chb_fill_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.Fill = False
        End If
    End Sub
    Private Sub chb_strip_white_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.StripWhite = True
        End If
    End Sub
    Private Sub chb_strip_white_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.StripWhite = False
        End If
    End Sub
    Private Sub chb_blank_lines_skip_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.SkipBlankLines = True
        End If
    End Sub
    Private Sub chb_blank_lines_skip_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.SkipBlankLines = False
        End If
    End Sub

    Private Sub txt_comment_char_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.CommentChar = txt_comment_char.Text
        End If
    End Sub

    ''' <summary>
    ''' Maps the selected index back to the same quoted names that the Loaded handler matches, so
    ''' choosing an item and reloading selects the same item. An index outside 0 to 3, such as -1
    ''' when nothing is selected, leaves Encoding unchanged.
    ''' </summary>
    Private Sub cb_Encoding_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            Select Case cb_Encoding.SelectedIndex
                Case 0
                    CurrentObject.Encoding = """unknown"""
                Case 1
                    CurrentObject.Encoding = """latin1"""
                Case 2
                    CurrentObject.Encoding = """UTF-8"""
                Case 3
                    CurrentObject.Encoding = """bytes"""
            End Select
        End If
    End Sub


    Private Sub chb_skipNul_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.SkipNull = True
        End If
    End Sub

    Private Sub chb_skipNul_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.SkipNull = False
        End If
    End Sub

    ''' <summary>
    ''' Sets an empty quoted comment character; the comment box has no wrapping rule, so whatever
    ''' text it holds is stored as typed.
    ''' </summary>
    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        txt_comment_char.Text = """"""
    End Sub
    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)
        txt_comment_char.Text = """#"""
    End Sub

    ''' <summary>
    ''' Stores the inline data text, which is kept apart from the file name.
    ''' </summary>
    Private Sub txt_text_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject._Text = txt_text.Text
        End If
    End Sub


    Private Sub MenuItem_Click_13(sender As Object, e As RoutedEventArgs)
        ' Builds five CRLF-separated lines, a header and four rows, as sample inline data; it is
        ' stored in _Text through the data box's change handler.
        Dim temp As String = "Col_A,Col_B" & vbCrLf & "1,2" & vbCrLf & "5,6" & vbCrLf & "3,2.23" & vbCrLf & "7,1.66"
        txt_text.Text = temp
    End Sub

    ''' <summary>
    ''' Unlike the separator boxes, the quote box is stored as typed, so the presets below supply
    ''' their own surrounding quotes.
    ''' </summary>
    Private Sub txt_quote_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.quote = txt_quote.Text
        End If
    End Sub

    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)
        txt_quote.Text = """"""
    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        ' Each quote preset is a quoted literal whose inner quote characters are
        ' backslash-escaped, and the box's change handler stores it without changes.
        txt_quote.Text = """\"""""
    End Sub

    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        txt_quote.Text = """\'"""
    End Sub

    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        txt_quote.Text = """\""'"""
    End Sub
End Class
