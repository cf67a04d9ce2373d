' Copies the current settings into the controls on load. Each checkbox, text box and the file
' picker then writes its value back to the settings as soon as it changes. Both the Checked and
' Unchecked handlers are needed, so that ticking in either direction is stored.
Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports System.IO.IsolatedStorage
Imports System.Windows.Automation

''' <summary>
''' Settings window that writes each change straight into My.Application.Norvetix_settings as it
''' happens, so there is no save or cancel step; closing keeps whatever was typed or ticked.
''' </summary>
Public Class win_Properties


    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub win_Properties_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' All fields share one Try block, so an exception on any line leaves every control after
        ' it unfilled.
        Try
            txt_Rconn.Text = My.Application.Norvetix_settings.RConnection
            cb_sound_dataset.IsChecked = My.Application.Norvetix_settings.Sound_Dataset
            cb_sound_Log.IsChecked = My.Application.Norvetix_settings.Sound_Log
            cb_sound_plot.IsChecked = My.Application.Norvetix_settings.Sound_Plot
            cb_dataset_auto.IsChecked = My.Application.Norvetix_settings.AutoExecuteDataset
            ' DPI is held as an integer, so it is converted to text for display.
            ' txt_DPI_TextChanged converts it back.
            txt_DPI.Text = CStr(My.Application.Norvetix_settings.DPI)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btn_Rconn_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' A Windows Forms OpenFileDialog is used here rather than a WPF one. The variable name
            ' sfd does not make it a save dialog.
            Dim sfd As New Windows.Forms.OpenFileDialog()
            sfd.CheckFileExists = True
            sfd.Multiselect = False

            sfd.Filter = "Rterm.exe File (*.exe)|*.exe"
            sfd.Title = "Set Rterm.exe directory"


            If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Only a file named exactly Rterm.exe or R.exe is accepted. Any other executable
                ' is rejected with an error box, and the stored connection is left unchanged.
                If System.IO.Path.GetFileName(sfd.FileName) = "Rterm.exe" Or System.IO.Path.GetFileName(sfd.FileName) = "R.exe" Then
                    ' Assigning the text is what stores the path, through txt_Rconn_TextChanged.
                    ' This window writes nothing to RConnection directly.
                    txt_Rconn.Text = sfd.FileName
                    MessageBox.Show("This settings will be available after application restart.")
                Else
                    MessageBox.Show("Any error ocurred at R connection definition.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cb_sound_dataset_Checked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.Sound_Dataset = True
    End Sub

    Private Sub cb_sound_dataset_Unchecked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.Sound_Dataset = False
    End Sub

    Private Sub cb_sound_plot_Checked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.Sound_Plot = True
    End Sub

    Private Sub cb_sound_plot_Unchecked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.Sound_Plot = False
    End Sub

    Private Sub cb_sound_Log_Checked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.Sound_Log = True
    End Sub

    Private Sub cb_sound_Log_Unchecked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.Sound_Log = False
    End Sub

    Private Sub cb_dataset_auto_Checked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.AutoExecuteDataset = True
    End Sub

    Private Sub cb_dataset_auto_Unchecked(sender As Object, e As RoutedEventArgs)
        My.Application.Norvetix_settings.AutoExecuteDataset = False
    End Sub

    Private Sub txt_Rconn_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Every keystroke overwrites RConnection, including partial or empty paths typed by hand,
        ' because no check like the one in btn_Rconn_Click applies here.
        My.Application.Norvetix_settings.RConnection = txt_Rconn.Text
    End Sub

    Private Sub txt_DPI_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' CInt rounds half to even, so "96.5" stores 96. Empty or non-numeric text throws, and
            ' the exception is swallowed, so DPI keeps its last valid value while the box shows
            ' the invalid text.
            My.Application.Norvetix_settings.DPI = CInt(txt_DPI.Text)
        Catch ex As Exception

        End Try
    End Sub
End Class
