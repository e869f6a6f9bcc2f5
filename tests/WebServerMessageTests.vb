''' <summary>
''' Runs the whole application against a local HTTP server and checks which files it saves. A
''' background thread answers each request with the bytes mapped to its path. An INI file in a
''' temporary current directory lists File1, File2 and File4. A second Shown handler records the
''' window state and closes the window, which lets Main return before the files and the language are
''' asserted.
''' </summary>
Public Class WebServerMessageTests

    <Fact>
    Public Sub ReceivesTheListedFilesUntilOneIsMissing()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        ' Byte 500 of a.bin is set so the comparison checks content, not just a 1000-byte length.
        Dim Served As New Dictionary(Of String, Byte()) From {{"/a.bin", New Byte(999) {}}, {"/b.txt", {104, 105}}, {"/c.txt", {1}}}
        Served("/a.bin")(500) = 7

        Dim Port As Integer
        ' Port 0 lets the system pick a free port, which is released again for HttpListener.
        With New Sockets.TcpListener(IPAddress.Loopback, 0)
            .Start()
            Port = CType(.LocalEndpoint, IPEndPoint).Port
            .Stop()
        End With
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        ' As a background thread, the server blocked in GetContext does not keep the process
        ' alive.
        Dim Server As New Thread(
            Sub()
                Do
                    Dim Context As HttpListenerContext = Listener.GetContext()
                    Dim Data As Byte() = Served(Context.Request.Url.AbsolutePath)
                    Context.Response.ContentLength64 = Data.Length
                    Context.Response.OutputStream.Write(Data, 0, Data.Length)
                    Context.Response.Close()
                Loop
            End Sub) With {.IsBackground = True}
        Server.Start()

        Dim URL As String = "http://127.0.0.1:" & Port
        ' File3 is left out, so the download loop stops there and c.txt is never fetched.
        File.WriteAllText(Path.Combine(Folder, "WebServerMessage.ini"),
            "[Settings]" & vbLf & "Language=FRANÇAIS" & vbLf & "[Files]" & vbLf &
            "File1=" & URL & "/a.bin" & vbLf & "File2=" & URL & "/b.txt" & vbLf & "File4=" & URL & "/c.txt" & vbLf)
        Dim Start As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Folder
        HasError = False

        ' The form's own Shown handler receives the files; this one, added after it, then reads
        ' the window and closes it.
        Dim Window As WebServerMessage = Global.WindowsApplication1.My.MyProject.Forms.WebServerMessage
        Dim Seen As String = ""
        AddHandler Window.Shown,
            Sub()
                Seen = Window.ProgBar.Value & "|" & Window.Label_Progress.Text & "|" & Window.Button_ProgbarFull.Visible
                Window.Close()
            End Sub
        Global.WindowsApplication1.My.MyApplication.Main(New String() {})
        Environment.CurrentDirectory = Start
        Listener.Stop()

        Assert.Equal("FRANÇAIS", DefaultLanguage)
        Assert.Equal(Served("/a.bin"), File.ReadAllBytes(Path.Combine(Folder, "a.bin")))
        Assert.Equal(Served("/b.txt"), File.ReadAllBytes(Path.Combine(Folder, "b.txt")))
        Assert.False(File.Exists(Path.Combine(Folder, "c.txt")))
        Assert.Equal("0||False", Seen)
        Directory.Delete(Folder, True)
    End Sub

End Class
