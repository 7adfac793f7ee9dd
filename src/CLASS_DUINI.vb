Public Class CLASS_DUINI
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    Public Function GetINI(ByVal Section As String, ByVal AppName As String, ByVal lpDefault As String, ByVal FileName As String) As String
        Dim B As String
        ' Values longer than 255 characters are cut off.
        B = LSet(B, 256) '把B变成256个字节长的字符串，如果不够的好，以空格补齐  
        GetPrivateProfileString(Section, AppName, lpDefault, B, Len(B), FileName)
        ' The API null-terminates what it writes, so the text before the first Chr(0) is the
        ' value, or lpDefault when the key is missing.
        GetINI = Left(B, InStr(B, Chr(0)) - 1) '取出前面（0字符所在地）的字符  
    End Function
    ''' <summary>
    ''' lpDefault is the value written; a nonzero return means success.
    ''' </summary>
    Public Function WriteINI(ByVal Section As String, ByVal AppName As String, ByVal lpDefault As String, ByVal FileName As String) As Long
        Dim B As Int32
        B = WritePrivateProfileString(Section, AppName, lpDefault, FileName)
        WriteINI = B
    End Function
End Class
