' Property panel for the image held in CurrentImage. On first load it copies the image's file name
' and URL flag into the text box and checkbox, and later edits write straight back to that object.
' CurrentImage must be set before the panel loads.
Imports System.Windows

Public Class prop_Image
    Public CurrentImage As DataClass._Image
    ''' <summary>
    ''' Stops a later Loaded event from overwriting the controls with the image's values again.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub cb_isURL_Checked(sender As Object, e As RoutedEventArgs)
        'Set URL Option
        CurrentImage.isURL = True
    End Sub

    Private Sub cb_isURL_Unchecked(sender As Object, e As RoutedEventArgs)
        'Set URL Option
        CurrentImage.isURL = False
    End Sub

    Private Sub prop_Image_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Errors are swallowed, so a missing CurrentImage just leaves the controls empty.
        Try
            'define if this is the first time we've loaded this object (no dyn commands)
            If firstLoad Then
                txt_Data.Text = CurrentImage.FileName

                If CurrentImage.isURL Then
                    cb_isURL.IsChecked = True
                Else
                    cb_isURL.IsChecked = False
                End If
                If firstLoad Then
                    firstLoad = False
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs) Handles btn_OpenFile.Click
        Try
            'Get file name
            Dim myDialog As New Forms.OpenFileDialog
            myDialog.Filter = ""
            myDialog.DefaultExt = ".png"
            myDialog.Filter = "Portable Network Graphics (.png)|*.png"
            myDialog.Title = "Import Image to Project"
            myDialog.Multiselect = False 'disallow multiselect
            myDialog.CheckFileExists = True
            ' A path is taken only on OK and only if the file exists; backslashes become forward
            ' slashes, so C:\img\a.png becomes C:/img/a.png.
            If myDialog.ShowDialog() = Forms.DialogResult.OK AndAlso IO.File.Exists(myDialog.FileName) Then
                'Define new filename
                txt_Data.Text = myDialog.FileName.Replace("\", "/")
            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_Data_KeyDown(sender As Object, e As Input.KeyEventArgs)
        Try
            If e.Key = Input.Key.Enter Then

                ' Enter reruns the plot through the main window's plot definition.
                CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so FileName always matches the box text.
    ''' </summary>
    Private Sub txt_Data_TextChanged(sender As Object, e As Controls.TextChangedEventArgs)
        'update data
        CurrentImage.FileName = txt_Data.Text

    End Sub
End Class
