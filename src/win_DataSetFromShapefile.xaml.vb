' WPF dialog that imports a shapefile as a new dataset. Picking a file fills the path box and
' suggests a dataset name; import checks that name, builds a dataset whose one object reads the
' file, runs it in R and closes. The Closed handler calls DisplayDataSets, so the view refreshes
' however the window closes; the plain close button also calls it before closing. Exceptions in
' both file picking and import are caught and dropped.
Imports System.Windows

Public Class win_DataSetFromShapefile

  Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs)

    Try
      Dim ofd As New Forms.OpenFileDialog
      ofd.Filter = ""
      ofd.DefaultExt = ".shp"
      ofd.Filter = "ESRI ShapeFile (.shp)|*.shp"
      ofd.Multiselect = False
      ofd.CheckFileExists = True
      If ofd.ShowDialog = Forms.DialogResult.OK Then
        ' The suggested name is the file name without folder or extension, with spaces turned into
        ' underscores, e.g. "C:\maps\My Roads.shp" gives "My_Roads".
        Dim tempDsName As String = System.IO.Path.GetFileNameWithoutExtension(ofd.FileName.ToString).Replace(" ", "_")
        Dim fName As String = ofd.FileName.ToString
        txt_FileName.Text = fName
        txt_DatasetName.Text = tempDsName
      End If
    Catch ex As Exception
    End Try

  End Sub

  Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
    DisplayDataSets()
    Me.Close()
  End Sub

  Private Sub win_DataSetFromShapefile_Closed(sender As Object, e As EventArgs) Handles Me.Closed
    DisplayDataSets()
  End Sub

  ''' <summary>
  ''' Import: makes a new dataset whose first step reads the shapefile, and runs it in R.
  ''' </summary>
  Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
    Try
      Dim newName As String = txt_DatasetName.Text
      If newName = "" Then
        MessageBox.Show("Define new dataset name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        txt_DatasetName.Focus()
        Return
      End If

      ' Datasets and plots share one name space.
      If Not IsNameUnique(newName) Then
        MessageBox.Show("Your new dataset must have unique name.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        txt_DatasetName.Focus()
        txt_DatasetName.SelectAll()
        Return
      End If

      Dim ds As New DataProcClass.DataSet2(newName)
      My.Application.lst_DataSets.Add(ds)

      ' The shapefile object gets the dataset in its constructor and is also added to that
      ' dataset's Objects, so both sides reference each other.
      Dim shpFile As New DataProcClass.shapefile(ds)
      ds.Objects.Add(shpFile)

      ' Forward slashes let the path sit in a quoted R string.
      shpFile.FileName = """" & txt_FileName.Text.Replace("\", "/") & """"
      ' IsChecked is a nullable Boolean; an unset box counts as false here, so ConvertCoord is
      ' then False.
      If chb_ConvertCoord.IsChecked Then
        shpFile.ConvertCoord = True
      Else
        shpFile.ConvertCoord = False
      End If

      ds.ExecuteInR(True)
      Me.Close()
    Catch ex As Exception
    End Try
  End Sub
End Class
