''' <summary>
''' Stand-in for the update site, which can't be had here: a small HTTP server on 127.0.0.1 that
''' serves the files under a folder by each request's path, whatever host the request names (a
''' proxy request carries the whole URL), and 404 for the rest.
''' Usage: UpdateSite.exe folder port
''' </summary>
Module UpdateSite

    Sub Main(ByVal args() As String)
        Dim lobjListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(args(1)))
        lobjListener.Start()
        Console.WriteLine("Serving " & args(0) & " on 127.0.0.1:" & args(1))
        Do
            Using lobjClient As Net.Sockets.TcpClient = lobjListener.AcceptTcpClient()
                Try
                    Serve(lobjClient.GetStream(), args(0))
                Catch ex As Exception
                    Console.WriteLine("Error : " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal pobjStream As IO.Stream, ByVal pstrFolder As String)
        Dim lobjReader As New IO.StreamReader(pobjStream)
        Dim lstrTarget As String = lobjReader.ReadLine().Split(" "c)(1)
        ' The headers are read and let go.
        Do While lobjReader.ReadLine().Length > 0
        Loop
        If lstrTarget.StartsWith("http://") Then lstrTarget = New Uri(lstrTarget).AbsolutePath
        Dim lstrFile As String = IO.Path.Combine(pstrFolder, Uri.UnescapeDataString(lstrTarget).TrimStart("/"c))
        Dim lbytBody() As Byte
        Dim lstrStatus As String = "200 OK"
        If IO.File.Exists(lstrFile) Then
            lbytBody = IO.File.ReadAllBytes(lstrFile)
        Else
            lstrStatus = "404 Not Found"
            lbytBody = Text.Encoding.ASCII.GetBytes("Not Found")
        End If
        Console.WriteLine(lstrStatus & " " & lstrTarget)
        Dim lbytHead() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & lstrStatus & vbCrLf & "Content-Length: " & lbytBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        pobjStream.Write(lbytHead, 0, lbytHead.Length)
        pobjStream.Write(lbytBody, 0, lbytBody.Length)
    End Sub

End Module
