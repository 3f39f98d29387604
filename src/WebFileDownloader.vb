Imports System
Imports System.Windows.Threading


''' <summary>
''' This class is to be used for downloading files. It downloads files in a thread-safe manner, ie the UI will not freeze
''' </summary>

Partial Friend Class WebFileDownloader
    Public Event AmountDownloadedChanged As AmountDownloadedChangedEventHandler
    Public Event FileDownloadComplete As FileDownloadCompleteEventHandler
    Public Event FileDownloadFailed As FileDownloadFailedEventHandler
    Public Event FileDownloadSizeObtained As FileDownloadSizeObtainedEventHandler

    ''' <summary>
    ''' Creates a new instance of the WebDownloader, ready to be used
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Downloads URL into the file Location in chunks, raising the events on the calling thread.
    ''' Returns True once the file is complete; on any failure raises FileDownloadFailed and returns False.
    ''' </summary>
    Public Function DownloadFileWithProgress(ByVal URL As String, ByVal Location As String) As Boolean
        Try
            Using response As Net.WebResponse = Net.WebRequest.Create(URL).GetResponse()
                RaiseEvent FileDownloadSizeObtained(response.ContentLength)
                Using body As IO.Stream = response.GetResponseStream(), file As New IO.FileStream(Location, IO.FileMode.Create)
                    Dim buffer(4095) As Byte
                    Dim total As Long = 0
                    Dim read As Integer = body.Read(buffer, 0, buffer.Length)
                    While read > 0
                        file.Write(buffer, 0, read)
                        total += read
                        RaiseEvent AmountDownloadedChanged(total)
                        read = body.Read(buffer, 0, buffer.Length)
                    End While
                End Using
            End Using
        Catch ex As Exception
            RaiseEvent FileDownloadFailed(ex)
            Return False
        End Try
        RaiseEvent FileDownloadComplete()
        Return True
    End Function

    ''' <summary>
    ''' Uses binary units: 1536 shows as "1.50KB", 1048576 as "1.00MB". Zero and negative sizes
    ''' take the bytes branch.
    ''' </summary>
    Public Shared Function FormatFileSize(ByVal bytes As Long) As String
        If bytes < 1024 Then
            Return String.Format("{0:0} bytes", bytes)
        ElseIf bytes < 1048576 Then
            ' No provider is passed, so the decimal separator follows the current culture.
            Return String.Format("{0:###0.00}KB", bytes / 1024.0)
        ElseIf bytes < 1073741824 Then
            Return String.Format("{0:###0.00}MB", bytes / 1024.0 / 1024.0)
        Else
            ' There is no larger unit, so 2 TiB shows as "2048.00GB".
            Return String.Format("{0:###0.00}GB", bytes / 1024.0 / 1024.0 / 1024.0)
        End If
    End Function

#Region "Private Classes"

#End Region

End Class





#Region "Public Classes"
''' <summary>
''' Carries the bytes downloaded so far.
''' </summary>
Public Delegate Sub AmountDownloadedChangedEventHandler(ByVal bytesDownloaded As Long)
''' <summary>
''' Raised when the whole file has been written.
''' </summary>
Public Delegate Sub FileDownloadCompleteEventHandler()
''' <summary>
''' Carries the exception that stopped the download.
''' </summary>
Public Delegate Sub FileDownloadFailedEventHandler(ByVal ex As Exception)
''' <summary>
''' Carries the file's size in bytes.
''' </summary>
Public Delegate Sub FileDownloadSizeObtainedEventHandler(ByVal fileSize As Long)
#End Region
