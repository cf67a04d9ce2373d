' Property panel for a DataProcClass.dbf object. On first load it copies the object's file name
' and as_is flag into the controls. After that, the check-box and text-box handlers write each
' edit back to CurrentObject. A browse menu fills the file name from a dialog, and Enter runs the
' main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_dbf

    Public CurrentObject As DataProcClass.dbf
    ''' <summary>
    ''' Stays True while the Loaded handler fills the controls, so the change events that filling
    ''' raises don't write back; filling happens on the first load only.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_dbf_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        If firstLoad Then

            txt_fileName.Text = CurrentObject.FileName
            If CurrentObject.as_is Then
                chb_as_is.IsChecked = True
            Else
                chb_as_is.IsChecked = False
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter runs the plot through the main window, which must be a MainWindow or
            ' DirectCast throws.
            DirectCast(Application.Current.MainWindow(), MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_as_is_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.as_is = True
        End If

    End Sub

    Private Sub chb_as_is_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.as_is = False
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
            myOpenFileDialog.Filter = ""
            myOpenFileDialog.DefaultExt = "dbf"
            myOpenFileDialog.Filter = "DBF Files (*.dbf)|*.dbf|All files (*.*)|*.*"

            myOpenFileDialog.Multiselect = False
            myOpenFileDialog.CheckFileExists = True
            If myOpenFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                fileName = IO.Path.GetFileNameWithoutExtension(myOpenFileDialog.FileName.ToString).Replace(" ", "_")
                Dim path As String = myOpenFileDialog.FileName.ToString.Replace("\", "/")
                ' Backslashes become forward slashes and the path gets double quotes, so
                ' C:\data\a.dbf shows as "C:/data/a.dbf"; txt_fileName_TextChanged then stores
                ' that text in FileName.
                txt_fileName.Text = """" + path + """"

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
