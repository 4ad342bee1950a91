' Stand-in for the update server: serves the files of a folder by the request's path.
' Usage: UpdateServer.exe FOLDER PORT. Reach it directly or as http_proxy=http://127.0.0.1:PORT.
Module UpdateServer
    Sub Main(args As String())
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & args(1) & "/")
        listener.Start()
        Console.WriteLine("listening on port " & args(1))
        Do
            Dim context = listener.GetContext()
            Dim file = Path.Combine(args(0), context.Request.Url.AbsolutePath.TrimStart("/"c))
            If IO.File.Exists(file) Then
                Dim data = IO.File.ReadAllBytes(file)
                context.Response.OutputStream.Write(data, 0, data.Length)
            Else
                context.Response.StatusCode = 404
            End If
            Console.WriteLine(context.Request.HttpMethod & " " & context.Request.Url.ToString() & " " & context.Response.StatusCode)
            context.Response.Close()
        Loop
    End Sub
End Module
