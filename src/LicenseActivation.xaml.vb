Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Public Class LicenseActivation

    ''' <summary>
    ''' Clicking Register removes every space from both fields and hands them to RegisterLicense. It
    ''' then shows the Register or Detach button from the shared isRegistered flag. The inner Try
    ''' catches errors from that call, so the cursor reset and the button refresh below still run.
    ''' The outer handler only sees failures in that UI code.
    ''' </summary>
    Private Sub btn_Register_Click(sender As Object, e As RoutedEventArgs) Handles btn_Register.Click
        Try
            Me.Cursor = Cursors.Wait
            Try
                If Not txt_Email.Text = "" Then
                    If Not txt_RegistrationCode.Text = "" Then
                        RegisterLicense(txt_Email.Text.Replace(" ", "").ToString, txt_RegistrationCode.Text.Replace(" ", "").ToString)
                    Else
                        System.Windows.MessageBox.Show("You must insert registration code.", "User Input Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If
                Else
                    System.Windows.MessageBox.Show("You must insert regitration email.", "User Input Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Internal Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
            ' This runs after success and after a caught failure alike, so the wait cursor never
            ' stays on.
            Me.Cursor = Cursors.Arrow

            ' RegisterLicense sets isRegistered to True only when the server confirms. After a
            ' rejected or failed attempt, the window stays in its Register state with the email
            ' editable.
            If isRegistered = True Then
                btn_Register.Visibility = Visibility.Hidden
                btn_Detach.Visibility = Visibility.Visible
                txt_Email.IsEnabled = False
            Else
                btn_Register.Visibility = Visibility.Visible
                btn_Detach.Visibility = Visibility.Hidden
                txt_Email.IsEnabled = True
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Detaching sends the same space-stripped values to DetachLicense, but only the registration
    ''' code is checked for being empty. DetachLicense asks for confirmation itself, so a "No"
    ''' answer leaves isRegistered and the buttons unchanged.
    ''' </summary>
    Private Sub btn_Detach_Click(sender As Object, e As RoutedEventArgs) Handles btn_Detach.Click
        Try
            Me.Cursor = Cursors.Wait
            Try
                If Not txt_RegistrationCode.Text = "" Then
                    DetachLicense(txt_Email.Text.Replace(" ", "").ToString, txt_RegistrationCode.Text.Replace(" ", "").ToString)
                Else
                    System.Windows.MessageBox.Show("You must insert registration code.", "User Input Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Internal Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
            Me.Cursor = Cursors.Arrow

            ' After a confirmed detach, isRegistered is False, so Register comes back and the
            ' email field is unlocked for a new registration.
            If isRegistered = True Then
                btn_Register.Visibility = Visibility.Hidden
                btn_Detach.Visibility = Visibility.Visible
                txt_Email.IsEnabled = False
            Else
                btn_Register.Visibility = Visibility.Visible
                btn_Detach.Visibility = Visibility.Hidden
                txt_Email.IsEnabled = True
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On load, the window asks the server for its status. CheckServer downloads synchronously, so
    ''' the window's Loaded handling waits for that request to finish or fail.
    ''' </summary>
    Private Sub LicenseActivation_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            If CheckServer() = True Then
                lbl_SeverStatus.Content = "Online"
                lbl_SeverStatus.Foreground = New SolidColorBrush(Colors.Green)
            Else
                lbl_SeverStatus.Content = "Offline - Try Later"
                lbl_SeverStatus.Foreground = New SolidColorBrush(Colors.Red)
                ' When the server is unreachable, both buttons stay disabled for as long as this
                ' window is open. Nothing here checks the server again.
                btn_Detach.IsEnabled = False
                btn_Register.IsEnabled = False
            End If

            ' The same visibility rule is used in all three handlers: registered shows Detach and
            ' locks the email, unregistered shows Register.
            If isRegistered = True Then
                btn_Register.Visibility = Visibility.Hidden
                btn_Detach.Visibility = Visibility.Visible
                txt_Email.IsEnabled = False
            Else
                btn_Register.Visibility = Visibility.Visible
                btn_Detach.Visibility = Visibility.Hidden
                txt_Email.IsEnabled = True
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
        
    End Sub
End Class
