Option Explicit On
Option Infer Off

Imports System.Data
Imports _BaseFunctions.Functions
Imports DataProcClass
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Norvetix.BaseFunctions


Public Class win_DataSetFromXL

    ''' <summary>
    ''' Runs on every close, including OK and the title bar, so the dataset list is refreshed on
    ''' each exit.
    ''' </summary>
    Private Sub win_DataSetFromXL_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        DisplayDataSets()
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        DisplayDataSets()
        Me.Close()
    End Sub

    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs)
        Try

            Dim MyOpenDialog As New System.Windows.Forms.OpenFileDialog()

            ' Initialize the OpenFileDialog to look for Excel files.
            MyOpenDialog.Filter = ""
            MyOpenDialog.DefaultExt = ".xlsx"
            MyOpenDialog.Filter = "MS Excel document (.xlsx)|*.xlsx| MS Excel document (older version) (.xls)|*.xls"
            MyOpenDialog.Multiselect = False
            MyOpenDialog.CheckFileExists = True
            ' Determine whether the user selected a file from the OpenFileDialog.  
            If MyOpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The default name is the file name without its extension, with spaces turned into
                ' underscores: "my data.xlsx" gives "my_data".
                Dim var_DSName As String = IO.Path.GetFileNameWithoutExtension(MyOpenDialog.FileName.ToString).Replace(" ", "_")
                ' Backslashes become forward slashes before the path is shown and later quoted
                ' into FileName.
                Dim var_fileName As String = MyOpenDialog.FileName.ToString.Replace("\", "/")
                txt_FileName.Text = var_fileName
                txt_DatasetName.Text = var_DSName
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try

            Dim DataSetName As String = txt_DatasetName.Text.ToString

            ' The name must not match any dataset or plot name. The match is exact and
            ' case-sensitive. An empty name is refused.
            If DataSetName = "" Then
                MessageBox.Show("Define a name for your new dataset.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                Exit Sub
            End If
            For Each ds As Object In My.Application.lst_DataSets
                If ds.Name = DataSetName Then
                    MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    txt_DatasetName.Focus()
                    txt_DatasetName.SelectAll()
                    Exit Sub
                End If
            Next

            For Each pl As Object In My.Application.lst_Plot
                If pl.Name = DataSetName Then
                    MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    txt_DatasetName.Focus()
                    txt_DatasetName.SelectAll()
                    Exit Sub
                End If
            Next

            If txt_Sheet.Text = "" Then
                MessageBox.Show("Define sheet name or index from that you want to read your data.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_Sheet.Focus()
                txt_Sheet.SelectAll()
                Exit Sub
            End If

            ' The dataset is added to lst_DataSets before ExecuteInR runs, which only sends the
            ' script to R: an R error shows in the Log panel and the dataset stays listed, so its
            ' step can be fixed and run again.
            Dim ds1 As New DataSet2(DataSetName)
            My.Application.lst_DataSets.Add(ds1)
            Dim exc As New excel(ds1)
            ds1.Objects.Add(exc)

            ' FileName gets the path wrapped in double quotes, while txt_FileName keeps it
            ' unquoted. A sheet index stays a bare number; a sheet name is quoted the same way.
            exc.FileName = """" + txt_FileName.Text + """"
            exc.Sheet = If(IsNumeric(txt_Sheet.Text), txt_Sheet.Text, """" & txt_Sheet.Text & """")
            ' IsChecked is Nullable(Of Boolean), so Nothing takes the Else branch.
            If chb_Colnames.IsChecked Then
                exc.ColNames = True
            Else
                exc.ColNames = False
            End If

            ds1.ExecuteInR(True)

            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

End Class
