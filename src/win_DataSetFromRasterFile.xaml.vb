' Lets the user pick a raster file, proposes a data set name from it, and on import adds a new
' data set with a step that reads that file, then runs it in R. The file dialog fills the two text
' boxes that the import handler later reads. Every close raises the Closed handler, which
' refreshes the data set display.
Imports System.Windows

Public Class win_DataSetFromRasterFile

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

        DisplayDataSets()
        ' Closing raises the Closed handler, so DisplayDataSets runs a second time on this path.
        Me.Close()

    End Sub

    Private Sub win_DataSetFromRasterFile_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        DisplayDataSets()

    End Sub

    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs) Handles btn_OpenFile.Click

        Try

            Dim openFileDlg As New System.Windows.Forms.OpenFileDialog()

            openFileDlg.Filter = ""
            openFileDlg.DefaultExt = ".*"
            openFileDlg.Filter = "Raster Data (.*)|*.*"
            openFileDlg.Multiselect = False
            openFileDlg.CheckFileExists = True

            If openFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' Spaces become underscores, so "C:\maps\my map.tif" proposes "my_map".
                Dim dsName As String = System.IO.Path.GetFileNameWithoutExtension(openFileDlg.FileName.ToString).Replace(" ", "_")
                Dim fileName As String = openFileDlg.FileName.ToString

                txt_FileName.Text = fileName
                txt_DatasetName.Text = dsName

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Import: makes a new data set whose first step reads the raster file, and runs it in R.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            Dim newName As String = txt_DatasetName.Text
            ' Only an empty name is rejected here, so a name of spaces passes.
            If newName = "" Then
                MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                Return
            End If

            ' Data sets and plots share one name space.
            If Not IsNameUnique(newName) Then
                MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                txt_DatasetName.Focus()
                txt_DatasetName.SelectAll()
                Return
            End If

            Dim ds As New DataProcClass.DataSet2(newName)
            My.Application.lst_DataSets.Add(ds)

            Dim rasterFile As New DataProcClass.raster_file(ds)
            ds.Objects.Add(rasterFile)

            ' Forward slashes let the path sit in a quoted R string.
            rasterFile.FileName = """" & txt_FileName.Text.Replace("\", "/") & """"
            ' IsChecked is a nullable Boolean, so an indeterminate box falls to False.
            If chb_ConvertCoord.IsChecked Then
                rasterFile.ConvertCoord = True
            Else
                rasterFile.ConvertCoord = False
            End If

            ds.ExecuteInR(True)
            ' The Closed handler then refreshes the display, which shows the new data set.
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
