' Creates a new dataset from a delimited text file picked by the user. The file dialog fills the
' path box and proposes a name, and OK cleans that name and rejects it if it is empty or already
' used in lst_DataSets or lst_Plot. It then builds a DataSet2 holding a CSV step whose settings
' come from the form, and runs it. Every way of closing the window goes through the Closed
' handler, which redisplays the dataset list.
Imports Norvetix.DataProcClass
Imports Norvetix.MsgWinClass
Imports System.Windows.Threading


Public Class win_DataSetFromCSV
    Public firstLoad As Boolean = True

    ''' <summary>
    ''' Runs after OK's Me.Close as well as Cancel, so the list is redrawn after the new dataset has
    ''' been added.
    ''' </summary>
    Private Sub win_DataSetFromCSV_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Functions.DisplayDataSets()
    End Sub

    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs)
        Try
            'import CSV file
            '***************
            Dim open_dlg As New System.Windows.Forms.OpenFileDialog()
            open_dlg.Filter = ""
            open_dlg.DefaultExt = ".txt"
            open_dlg.Multiselect = False
            open_dlg.CheckFileExists = True
            ' Any result other than OK leaves both text boxes unchanged.
            Select Case open_dlg.ShowDialog
                Case Is <> System.Windows.Forms.DialogResult.OK
                Case Else
                    ' Example: picking C:\data\my file.csv proposes my_file, and underscores
                    ' survive the later cleanup, which removes only spaces and the listed symbols.
                    Dim sourceName As String = IO.Path.GetFileNameWithoutExtension(open_dlg.FileName.ToString).Replace(" ", "_")
                    ' The path later goes inside double quotes in an R script, where a backslash
                    ' would start an escape, so forward slashes are used instead.
                    Dim sourceFile As String = open_dlg.FileName.ToString.Replace("\", "/")
                    txt_FileName.Text = sourceFile
                    ' Setting Text in code does not raise LostFocus, so this name is stripped of
                    ' special characters when the box loses focus or when OK is clicked.
                    txt_DatasetName.Text = sourceName
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub


    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            ' Called directly because the name box may never lose focus; skipped when the box is
            ' empty so that only the message below appears, not two.
            If txt_DatasetName.Text <> "" Then txt_DatasetName_LostFocus(sender, e)
            Dim newName As String = txt_DatasetName.Text.ToString()

            If newName = "" Then
                MessageBox.Show("Set name of your new dataset.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                txt_DatasetName.SelectAll()
                Return
            End If

            ' Names are compared with plain string equality against both lists, so a plot's name
            ' blocks a dataset of the same name.
            For Each item In My.Application.lst_DataSets
                If item.Name = newName Then
                    MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    txt_DatasetName.Focus()
                    txt_DatasetName.SelectAll()
                    Return
                End If
            Next

            For Each item In My.Application.lst_Plot
                If item.Name = newName Then
                    MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    txt_DatasetName.Focus()
                    txt_DatasetName.SelectAll()
                    Return
                End If
            Next

            Dim ds As New DataSet2(newName)
            ' The dataset is listed before the import runs. ExecuteInR only sends the script to R:
            ' an R error shows in the Log panel and the dataset stays listed, so its step can be
            ' fixed and run again.
            My.Application.lst_DataSets.Add(ds)

            ' The step is created with a reference to ds and added to ds.Objects before its
            ' settings are filled in.
            Dim csvFile As New CSV(ds)
            ds.Objects.Add(csvFile)

            'Define file
            csvFile.FileName = """" & txt_FileName.Text & """"
            ' IsChecked is a nullable Boolean, so an indeterminate box counts as False and goes to
            ' the Else branch.
            If cb_Header.IsChecked Then
                csvFile.IncludeHeader = True
            Else
                csvFile.IncludeHeader = False
            End If
            ' Separators are stored wrapped in double quotes, so typing ; stores a three-character
            ' text with the quotes; a blank box leaves the step's own default.
            If txt_separator.Text <> "" Then
                csvFile.ColumnsSeparator = """" & txt_separator.Text & """"
            End If
            If txt_DecSeparator.Text <> "" Then
                csvFile.DecimalSeparator = """" & txt_DecSeparator.Text & """"
            End If
            If txt_Nrows.Text <> "" Then
                ' Unlike the separators, the row count is passed as typed, without quotes.
                csvFile.ReadNrows = txt_Nrows.Text
            End If
            ' Close runs only after ExecuteInR returns; an exception anywhere above skips it and
            ' leaves the window open.
            ds.ExecuteInR(True)
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter activates the default OK button without moving focus, so OK runs this cleanup too.
    ''' </summary>
    Private Sub txt_DatasetName_LostFocus(sender As Object, e As RoutedEventArgs) Handles txt_DatasetName.LostFocus
        Try
            ' On an empty name, focus is pulled back and the text is left as it is.
            If txt_DatasetName.Text = "" Then
                MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                Return
            End If
            ' Example: "my-data (v2)" becomes "mydatav2", since spaces, brackets and hyphens are
            ' removed, while letters, digits, dots and underscores stay.
            txt_DatasetName.Text = txt_DatasetName.Text.ToString _
             .Replace(" ", "") _
             .Replace("+", "").Replace(",", "").Replace("*", "").Replace("/", "").Replace("^", "") _
             .Replace("(", "").Replace(")", "").Replace("[", "").Replace("]", "") _
             .Replace("{", "").Replace("}", "").Replace("<", "").Replace(">", "") _
             .Replace("%", "").Replace("-", "")
        Catch ex As Exception
        End Try
    End Sub

End Class
