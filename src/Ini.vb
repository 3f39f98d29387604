''' <summary>
''' Declares the kernel32 WritePrivateProfileString import, which writes a key's value under a
''' section of an INI-format file.
''' </summary>
Class Ini
    Private Declare Function WritePrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Sub New()
    End Sub
End Class
