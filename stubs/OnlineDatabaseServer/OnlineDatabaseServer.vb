''' <summary>
''' STAND-IN for the online database server that receives each label's XML; the real server cannot
''' be had here. Usage: OnlineDatabaseServer.exe PORT FOLDER. It listens on 127.0.0.1 at PORT,
''' stores the body of every POST, as posted, as the next upload-NNNN.xml in FOLDER and answers
''' success.
''' </summary>
Module OnlineDatabaseServer

    Sub Main(ByVal args() As String)
        Dim folder As String = args(1)
        Directory.CreateDirectory(folder)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & CInt(args(0)) & "/")
        listener.Start()
        Console.WriteLine("Storing uploads to " & listener.Prefixes(0) & " in " & folder)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            If context.Request.HttpMethod = "POST" Then
                Dim fileName As String = Path.Combine(folder, String.Format("upload-{0:0000}.xml", Directory.GetFiles(folder, "upload-*.xml").Length + 1))
                Using body As FileStream = File.Create(fileName)
                    context.Request.InputStream.CopyTo(body)
                End Using
                Console.WriteLine("Stored " & fileName)
            Else
                context.Response.StatusCode = 405
            End If
            context.Response.Close()
        Loop
    End Sub

End Module
