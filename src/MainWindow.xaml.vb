Class MainWindow

    ''' <summary>
    ''' Downloads the address in UrlBox on a worker thread into the current folder, under the
    ''' address's last segment, showing its progress on DownloadProgress and its result in StatusText.
    ''' </summary>
    Private Async Sub DownloadButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles DownloadButton.Click
        Dim url As String = UrlBox.Text
        Dim progress As New ThreadSafeProgress(DownloadProgress)
        Dim downloader As New WebFileDownloader()
        Dim downloaded As Long = 0
        Dim failure As Exception = Nothing
        AddHandler downloader.FileDownloadSizeObtained, Sub(ByVal fileSize As Long) progress.Maximum = fileSize
        AddHandler downloader.AmountDownloadedChanged, Sub(ByVal bytesDownloaded As Long)
                                                           downloaded = bytesDownloaded
                                                           progress.Value = bytesDownloaded
                                                       End Sub
        AddHandler downloader.FileDownloadFailed, Sub(ByVal ex As Exception) failure = ex
        If Await Task.Run(Function() downloader.DownloadFileWithProgress(url, url.Substring(url.LastIndexOf("/"c) + 1))) Then
            StatusText.Text = WebFileDownloader.FormatFileSize(downloaded)
        Else
            StatusText.Text = failure.Message
        End If
    End Sub
End Class
