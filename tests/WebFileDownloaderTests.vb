''' <summary>
''' Serves two in-memory files from a local HttpListener and downloads each through
''' WebFileDownloader into one temporary file. It checks the bytes written, the reported size, the
''' last progress value and the completion event. A request for an unknown path must return False,
''' report a WebException and not raise completion.
''' </summary>
Public Class WebFileDownloaderTests
    <Fact>
    Public Sub DownloadsEachFileAndFailsOnAMissingOne()
        Dim large(9999) As Byte
        Call New Random(1).NextBytes(large)
        Dim files As New Dictionary(Of String, Byte()) From {{"/small.bin", New Byte() {1, 2, 3}}, {"/large.bin", large}}
        ' Binding to port 0 lets the system pick a free port, which is read and then released so
        ' HttpListener can claim it by prefix.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim prefix As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        ' Serves requests until listener.Close in the Finally makes GetContext throw, which the
        ' empty Catch absorbs to end the loop.
        Task.Run(Sub()
                     Try
                         While True
                             Dim context As Net.HttpListenerContext = listener.GetContext()
                             Dim body As Byte() = Nothing
                             If files.TryGetValue(context.Request.Url.AbsolutePath, body) Then
                                 ' Setting ContentLength64 gives the response a known length,
                                 ' which the test expects back as the size event's value.
                                 context.Response.ContentLength64 = body.Length
                                 context.Response.OutputStream.Write(body, 0, body.Length)
                             Else
                                 context.Response.StatusCode = 404
                             End If
                             context.Response.Close()
                         End While
                     Catch ex As Exception
                     End Try
                 End Sub)
        Try
            Dim downloader As New WebFileDownloader()
            Dim size, progress As Long
            Dim completed As Boolean
            Dim failure As Exception = Nothing
            AddHandler downloader.FileDownloadSizeObtained, Sub(fileSize) size = fileSize
            AddHandler downloader.AmountDownloadedChanged, Sub(bytesDownloaded) progress = bytesDownloaded
            AddHandler downloader.FileDownloadComplete, Sub() completed = True
            AddHandler downloader.FileDownloadFailed, Sub(ex) failure = ex
            Dim target As String = IO.Path.GetTempFileName()
            For Each file As KeyValuePair(Of String, Byte()) In files
                ' Reset before each download so a True value proves this download raised
                ' completion.
                completed = False
                Assert.True(downloader.DownloadFileWithProgress(prefix & file.Key.Substring(1), target))
                Assert.Equal(file.Value, IO.File.ReadAllBytes(target))
                Assert.Equal(file.Value.Length, size)
                Assert.Equal(file.Value.Length, progress)
                Assert.True(completed)
            Next
            completed = False
            Assert.False(downloader.DownloadFileWithProgress(prefix & "missing.bin", target))
            Assert.IsType(Of Net.WebException)(failure)
            Assert.False(completed)
            IO.File.Delete(target)
        Finally
            listener.Close()
        End Try
    End Sub
End Class
