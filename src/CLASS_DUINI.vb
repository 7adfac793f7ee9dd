''' <summary>
''' Reads and writes string values in INI-style files through private wrappers over the kernel32
''' profile-string functions. GetINI returns the stored text for a section and key, or the given
''' default, and WriteINI hands back the API's write result unchanged.
''' </summary>
Public Class CLASS_DUINI
    Private Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
        Return kernel32.GetPrivateProfileString(lpApplicationName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName)
    End Function
    Private Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
        Return kernel32.WritePrivateProfileString(lpApplicationName, lpKeyName, lpString, lpFileName)
    End Function
    Public Function GetINI(ByVal Section As String, ByVal AppName As String, ByVal lpDefault As String, ByVal FileName As String) As String
        Dim B As String
        B = LSet(B, 256) '把B变成256个字节长的字符串，如果不够的好，以空格补齐  
        GetPrivateProfileString(Section, AppName, lpDefault, B, Len(B), FileName)
        ' The API ends the text with a null character inside the 256-character buffer, and
        ' everything from that null onward is dropped, so a value of at most 255 characters comes
        ' back whole.
        GetINI = Left(B, InStr(B, Chr(0)) - 1) '取出前面（0字符所在地）的字符  
    End Function
    Public Function WriteINI(ByVal Section As String, ByVal AppName As String, ByVal lpDefault As String, ByVal FileName As String) As Long
        Dim B As Int32
        B = WritePrivateProfileString(Section, AppName, lpDefault, FileName)
        WriteINI = B
    End Function
End Class
