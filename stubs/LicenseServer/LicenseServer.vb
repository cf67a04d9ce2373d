' Stands in for the licensing server that src/run.vb calls (ServerURL http://licensing.example/):
' a plain stand-in that answers App/Online.aspx with "Online" and refuses every activation
' (App/Instal.aspx) and every detaching (App/Deactivate.aspx). It holds no keys and never answers True.
' Needs the hosts line "127.0.0.1 licensing.example"; listens on loopback only, port 80 (as root).
' Run: mono stubs/LicenseServer/bin/Debug/net48/LicenseServer.exe
Imports System.Linq
Imports System.Net
Imports System.Text

Module LicenseServer

    Function Main() As Integer
        Dim Local As Boolean = False
        Try
            Local = Dns.GetHostAddresses("licensing.example").Any(Function(a) IPAddress.IsLoopback(a))
        Catch ex As Exception
        End Try
        If Not Local Then
            Console.WriteLine("licensing.example does not point at this machine: add ""127.0.0.1 licensing.example"" to the hosts file.")
            Return 1
        End If
        Dim Listener As New HttpListener()
        ' HttpListener matches the Host header, so both names are listed; both resolve to 127.0.0.1.
        Listener.Prefixes.Add("http://licensing.example:80/")
        Listener.Prefixes.Add("http://127.0.0.1:80/")
        Listener.Start()
        Console.WriteLine("Licence stand-in listening on " & String.Join(" ", Listener.Prefixes))
        Do
            Dim Ctx As HttpListenerContext = Listener.GetContext()
            ' run.vb asks for "//App/Online.aspx" and "//App/Deactivate.aspx" (double slash) and "/App/Instal.aspx".
            Dim Page As String = Ctx.Request.Url.AbsolutePath.TrimStart("/"c).ToLower()
            Dim Reply As String = Nothing
            If Ctx.Request.HttpMethod = "GET" Then
                Select Case Page
                    Case "app/online.aspx" : Reply = "Online"
                    Case "app/instal.aspx" : Reply = "False" & vbCrLf & "This licence server is a stand-in: activation is refused."
                    Case "app/deactivate.aspx" : Reply = "False" & vbCrLf & "This licence server is a stand-in: detaching is refused."
                End Select
            End If
            Console.WriteLine(Ctx.Request.HttpMethod & " " & Ctx.Request.RawUrl & " -> " & If(Reply Is Nothing, "404", "200"))
            Try
                If Reply Is Nothing Then
                    Ctx.Response.StatusCode = 404
                    Reply = "Not found"
                End If
                Dim Body() As Byte = Encoding.UTF8.GetBytes(Reply)
                Ctx.Response.ContentType = "text/plain; charset=utf-8"
                Ctx.Response.ContentLength64 = Body.Length
                Ctx.Response.OutputStream.Write(Body, 0, Body.Length)
                Ctx.Response.Close()
            Catch ex As Exception
                ' The listener may already have answered a malformed request itself (e.g. 411).
            End Try
        Loop
    End Function

End Module
