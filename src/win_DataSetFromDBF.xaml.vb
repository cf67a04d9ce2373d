' Creates a new dataset from a DBF file, following the same steps as the CSV import window. The
' dialog lists only .dbf files and fills the path and a proposed name. OK checks that the name is
' not empty and not already used by any dataset or plot, then registers a DataSet2 holding a dbf
' step and runs it. The step's as_is flag follows the checkbox. Closing the window redisplays the
' dataset list.
Imports Norvetix.DataProcClass
Imports Norvetix.MsgWinClass
Imports System.Windows.Threading


Public Class win_DataSetFromDBF

    Private Sub win_DataSetFromDBF_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Functions.DisplayDataSets()
    End Sub

    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs)
        Try
            'import DBF file
            '***************
            Dim open_dlg As New System.Windows.Forms.OpenFileDialog()
            open_dlg.Filter = ""
            open_dlg.DefaultExt = ".dbf"
            ' This assignment replaces the one two lines above, so the dialog shows only *.dbf
            ' files.
            open_dlg.Filter = "DBF document (.dbf)|*.dbf"
            open_dlg.Multiselect = False
            open_dlg.CheckFileExists = True
            Select Case open_dlg.ShowDialog
                Case Is <> System.Windows.Forms.DialogResult.OK
                Case Else
                    ' Spaces become underscores, which the LostFocus cleanup keeps, so a file
                    ' named "sales 2" proposes sales_2.
                    Dim sourceName As String = IO.Path.GetFileNameWithoutExtension(open_dlg.FileName.ToString).Replace(" ", "_")
                    ' Forward slashes keep the path free of backslashes, which would act as
                    ' escapes inside the quoted R string it is later put into.
                    Dim sourceFile As String = open_dlg.FileName.ToString.Replace("\", "/")
                    txt_FileName.Text = sourceFile
                    txt_DatasetName.Text = sourceName
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        ' Cancel refreshes the list here, and again through the Closed handler when Me.Close runs.
        Functions.DisplayDataSets()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs the LostFocus cleanup first, as a name set by the file dialog or confirmed with Enter
    ''' never lost focus. An empty name is rejected here as well as by the LostFocus handler.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            If txt_DatasetName.Text <> "" Then txt_DatasetName_LostFocus(sender, e)
            Dim newName As String = txt_DatasetName.Text.ToString()
            If newName = "" Then
                MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                Return
            End If

            ' Uniqueness is checked against both lists with plain string equality, so a plot name
            ' also blocks a dataset name.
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
            ' The dataset is listed before the import. ExecuteInR only sends the script to R: an R
            ' error shows in the Log panel and the dataset stays listed, so its step can be fixed.
            My.Application.lst_DataSets.Add(ds)

            ' The dbf step is given a reference to ds and joins ds.Objects before its file name
            ' and flag are set.
            Dim dbfFile As New dbf(ds)
            ds.Objects.Add(dbfFile)

            'Define file
            dbfFile.FileName = """" & txt_FileName.Text & """"
            ' IsChecked is a nullable Boolean, so an indeterminate checkbox is treated as False.
            If cb_AsIs.IsChecked Then
                dbfFile.as_is = True
            Else
                dbfFile.as_is = False
            End If

            ' The window closes only if ExecuteInR returns without an exception; otherwise it
            ' stays open with the form as filled.
            ds.ExecuteInR(True)
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txt_DatasetName_LostFocus(sender As Object, e As RoutedEventArgs) Handles txt_DatasetName.LostFocus
        Try
            ' An empty name only pulls focus back; the text is not changed.
            If txt_DatasetName.Text = "" Then
                MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                Return
            End If
            ' Example: "old-data [1]" becomes "olddata1", because spaces, hyphens and brackets are
            ' removed.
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
