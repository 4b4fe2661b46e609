' Stand-in for the chat server, which can't be had here. The console uses it as its HTTP proxy
' (http_proxy=http://127.0.0.1:PORT), so every request reaches it whatever its host. It answers a
' path with the file under the folder of pages, and the console's Winapp requests with the page of
' commands that the server would send. Start: ChatServer.exe PORT FOLDER
Imports System.IO
Imports System.Net
Imports System.Text

Module ChatServer

    Sub Main(ByVal args() As String)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Chat server stand-in on port {0}, pages in {1}", args(0), args(1))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim request As HttpListenerRequest = context.Request
            Console.WriteLine("{0} {1}", request.HttpMethod, request.Url)
            Dim page As String = request.Url.AbsolutePath
            Dim body As String = Nothing
            If page.EndsWith("/Winapp/1.0/wServer.asp") Then
                Select Case request.QueryString("action")
                    Case "status"
                        body = Command("status&popupval1=" & request.QueryString("status"))
                    Case "closewinapp"
                        body = Command("closewinapp")
                End Select
            ElseIf page.EndsWith("/Winapp/1.0/wLogoff.asp") Then
                body = Command("status&popupval1=0")
            Else
                Dim file As String = Path.Combine(args(1), Uri.UnescapeDataString(page).TrimStart("/"c))
                If Directory.Exists(file) Then file = Path.Combine(file, "index.html")
                If System.IO.File.Exists(file) Then body = System.IO.File.ReadAllText(file)
            End If
            If body Is Nothing Then
                context.Response.StatusCode = 404
                body = "Not found"
            End If
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            context.Response.ContentType = "text/html; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Command(ByVal popup As String) As String
        Return "<html><body><!--Popup:popuptype=" & popup & "Popup--></body></html>"
    End Function

End Module
