Imports System
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Forms.MessageBox
Imports System.Net
Imports System.Management
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.AccessControl

''' <summary>
''' Holds the licensing state shared with the windows. CheckLicense must run before RegisterLicense
''' or DetachLicense, because it fills ComputerName, ComputerID and RegFull, which those methods
''' send or write.
''' </summary>
Public Module run


#Region "Variables"
    Public FileToOpen As String

    Private ServerURL As String = "http://licensing.example/"
    Public Version As String = "2.1"
    Private RegFile As String
    Private RegFull As String
    ''' <summary>
    ''' Read by LicenseActivation. CheckLicense sets it from whether the license file exists, and
    ''' the register and detach calls change it only after the server answers with "true".
    ''' </summary>
    Public isRegistered As Boolean = False
    Private ComputerName As String = ""
    Private ComputerID As String = ""
    ''' <summary>
    ''' The directory lives under the machine-wide application data folder, so one license file
    ''' serves every user account on the computer.
    ''' </summary>
    Private fileDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\STGR_2_1")
#End Region

#Region "License methods"

    ''' <summary>
    ''' Registration is decided only by whether a file exists. Its name is the hash of version,
    ''' volume serial and computer name with spaces removed, so a different version, renamed machine
    ''' or different volume gives a different file name. The file's contents are never read here.
    ''' </summary>
    Public Sub CheckLicense()
        Try
            ' Turns off the Expect: 100-continue handshake for the web requests this process makes
            ' later.
            System.Net.ServicePointManager.Expect100Continue = False
            ComputerName = GetCoputerName()
            ComputerID = GetComputerID()
            RegFile = GetMD5HashData((Version + ComputerID + ComputerName).ToString.Replace(" ", "")) + ".lc"

            If Not Directory.Exists(fileDir) Then
                Dim Result As Boolean = False
                Dim dirinfo As DirectoryInfo = Directory.CreateDirectory(fileDir)
                Dim dirsecurity As DirectorySecurity = dirinfo.GetAccessControl()
                ' The new folder gets an allow rule for the Users group with AppendData rights, no
                ' inheritance flags and InheritOnly propagation, added to its existing access
                ' rules.
                Dim intaccessrule As AccessRule = New FileSystemAccessRule("Users", FileSystemRights.AppendData, InheritanceFlags.None, PropagationFlags.InheritOnly, AccessControlType.Allow)
                dirsecurity.ModifyAccessRule(AccessControlModification.Add, intaccessrule, Result)
                dirinfo.SetAccessControl(dirsecurity)
            End If

            RegFull = Path.Combine(fileDir, RegFile)


            ' If the main window is not a MainWindow, the cast throws before isRegistered is set.
            ' The empty Catch then hides the failure and leaves the flag at its earlier value.
            Dim MWin As MainWindow = DirectCast(System.Windows.Application.Current.MainWindow, MainWindow)

            If File.Exists(RegFull) Then
                isRegistered = True
                MWin.rb_License_attach.Visibility = Visibility.Hidden
                MWin.rb_License_detach.Visibility = Visibility.Visible
                MWin.Title = "Norvetix 2.1 Proffesional"
            Else
                isRegistered = False
                MWin.rb_License_attach.Visibility = Visibility.Visible
                MWin.rb_License_detach.Visibility = Visibility.Hidden
                MWin.Title = "Norvetix 2.1"
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the response body is exactly "Online". Any network or HTTP error
    ''' shows a message and returns False.
    ''' </summary>
    Public Function CheckServer() As Boolean
        Dim Online As Boolean = False
        Try
            Dim CallText As String = ServerURL + "/App/Online.aspx"
            Dim ServClient As WebClient = New WebClient()
            Dim data As String = ServClient.DownloadString(CallText)

            If data = "Online" Then
                Online = True
            End If
        Catch ex As Exception
            Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Online
    End Function

    Public Sub RegisterLicense(Email As String, Code As String)
        Try
            If isRegistered = True Then
                Show("This software is registered.", "Registration", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' The parameters travel in the query string of a GET request made by
                ' DownloadString, despite the variable being named postData.
                Dim CallText As String = ServerURL
                CallText = CallText + "App/Instal.aspx"
                Dim postData As String = "GUID=" + Uri.EscapeUriString(Code) _
                            + "&" + "Version=" + Uri.EscapeUriString(Version) _
                            + "&" + "Email=" + Uri.EscapeUriString(Email) _
                            + "&" + "ComputerID=" + Uri.EscapeUriString(ComputerID) _
                            + "&" + "ComputerName=" + Uri.EscapeUriString(ComputerName)

                Dim Wc As New WebClient
                Dim data As String = Wc.DownloadString(CallText + "?" + postData)

                ' The server reports failures with an HTML page, recognised by this heading text
                ' rather than by an HTTP status.
                If data.Contains("<h3>An Error Has Occured</h3>") Then
                    Show("Server Error has occured.", "Server Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Dim info() As String = data.Split(Chr(13))
                    If info(0).ToLower.Contains("true") = True Then
                        If Not Directory.Exists(fileDir) Then
                            Dim Result As Boolean = False
                            Dim dirinfo As DirectoryInfo = Directory.CreateDirectory(fileDir)
                            Dim dirsecurity As DirectorySecurity = dirinfo.GetAccessControl()
                            Dim intaccessrule As AccessRule = New FileSystemAccessRule("Users", FileSystemRights.AppendData, InheritanceFlags.None, PropagationFlags.InheritOnly, AccessControlType.Allow)
                            dirsecurity.ModifyAccessRule(AccessControlModification.Add, intaccessrule, Result)
                            dirinfo.SetAccessControl(dirsecurity)
                        End If

                        ' Any old file is replaced. BinaryWriter stores the escaped code as a
                        ' length-prefixed string.
                        If File.Exists(RegFull) Then
                            File.Delete(RegFull)
                        End If
                        Dim fstr As New BinaryWriter(File.Open(RegFull, FileMode.Create))
                        fstr.Write(Uri.EscapeUriString(Code))
                        fstr.Close()
                        fstr.Dispose()
                        Show(info(1).Substring(1), "License registration", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        isRegistered = True

                        Dim MWin As MainWindow = DirectCast(System.Windows.Application.Current.MainWindow, MainWindow)
                        MWin.Title = "Norvetix 2.1 Professional"
                    Else
                        Show(info(1).Substring(1), "License registration", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        Catch ex As Exception
            Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is sent unless the user answers Yes. The request carries the code, version and
    ''' ComputerID, and the Email argument is not included.
    ''' </summary>
    Public Sub DetachLicense(Email As String, Code As String)
        Try
            If Show("Do you really want to detach installed license from this computer?", "License Detaching", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Yes Then
                Dim CallText As String = ServerURL
                CallText = CallText + "/App/Deactivate.aspx"
                Dim postData As String = "GUID=" + Uri.EscapeUriString(Code) _
                            + "&" + "Version=" + Uri.EscapeUriString(Version) _
                            + "&" + "ComputerID=" + Uri.EscapeUriString(ComputerID) _
                            + "&"

                Dim Wc As New WebClient
                Dim data As String = Wc.DownloadString(CallText + "?" + postData)

                If data.Contains("<h3>An Error Has Occured</h3>") Then
                    Show("Server Error has occured.", "Server Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Dim info() As String = data.Split(Chr(13))
                    If info(0).ToLower.Contains("true") = True Then

                        If File.Exists(RegFull) Then
                            File.Delete(RegFull)
                        End If

                        ' The folder is removed only when it is completely empty, so other files
                        ' kept there survive a detach.
                        If Directory.GetDirectories(fileDir).Count = 0 And Directory.GetFiles(fileDir).Count = 0 Then
                            Directory.Delete(fileDir)
                        End If

                        isRegistered = False
                        Show(info(1).Substring(1), "License Detaching", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        Show(info(1).Substring(1), "License Detaching", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        Catch ex As Exception
            Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function GetCoputerName() As String
        Return My.Computer.Name
    End Function

    ''' <summary>
    ''' Uses the volume serial number of the drive the application runs from. The drive letter is
    ''' the first character of the install path, so "C:\Apps" queries deviceid "C:". Any lookup
    ''' failure returns a fixed text, so the hash in CheckLicense still gets an ID.
    ''' </summary>
    Private Function GetComputerID() As String
        Dim VolumeSerialNumber As String
        Try
            Dim DiscLatter As String = My.Application.Info.DirectoryPath.ToString.Substring(0, 1)
            Dim Obj As ManagementObject = New ManagementObject(String.Format("win32_logicaldisk.deviceid=""{0}:""", DiscLatter))
            Obj.Get()
            VolumeSerialNumber = Obj("VolumeSerialNumber").ToString()
        Catch ex As Exception
            VolumeSerialNumber = "no_disc_ID"
        End Try
        Return VolumeSerialNumber
    End Function

    ''' <summary>
    ''' Each hash byte is appended as an unpadded decimal with no separator. For example, bytes 10,
    ''' 2 and 255 become "102255", so the result is 16 to 48 characters long. Encoding.Default uses
    ''' the system code page, so non-ASCII computer names hash according to that setting. On failure
    ''' the function shows the error and returns Nothing.
    ''' </summary>
    Public Function GetMD5HashData(data As String) As String
        Try
            Dim Provider As HashAlgorithm = MD5.Create()
            Dim SuperFast() As Byte = Provider.ComputeHash(System.Text.Encoding.Default.GetBytes(data))
            Dim Sb As New StringBuilder()
            For Counter As Int32 = 0 To SuperFast.Length - 1
                Sb.Append(SuperFast(Counter).ToString())
            Next
            Return Sb.ToString()
        Catch ex As Exception
            Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

#End Region

End Module
