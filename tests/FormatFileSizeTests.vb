''' <summary>
''' Checks that FormatFileSize picks bytes, KB, MB or GB by size and formats the number in the
''' current thread's culture, then restores the original culture in Finally.
''' </summary>
Public Class FormatFileSizeTests
    <Fact>
    Public Sub FormatsEachUnitInTheCurrentCulture()
        Dim previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            Assert.Equal("1023 bytes", WebFileDownloader.FormatFileSize(1023))
            Assert.Equal("1.50KB", WebFileDownloader.FormatFileSize(1536))
            Assert.Equal("1.00MB", WebFileDownloader.FormatFileSize(1048576))
            ' Expects 2×1024⁴ bytes to stay in GB as 2048.00 rather than move to a larger unit.
            Assert.Equal("2048.00GB", WebFileDownloader.FormatFileSize(2L * 1024 * 1024 * 1024 * 1024))
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            Assert.Equal("1,50KB", WebFileDownloader.FormatFileSize(1536))
        Finally
            Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub
End Class
