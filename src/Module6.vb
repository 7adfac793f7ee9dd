' Reads hardware identifiers through WMI and builds an encoded text payload.
Imports System.Management
Module Module6
    ''' <summary>
    ''' With several disks the loop keeps the last signature; with none, Nothing is returned.
    ''' </summary>
    Public Function info_hdd() As String
        Using query As New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive"), results As ManagementObjectCollection = query.Get
            Dim p_info As ManagementObject
            For Each p_info In results
                info_hdd = CStr(p_info("signature"))
            Next
        End Using
        Return info_hdd
    End Function

    ''' <summary>
    ''' Likewise returns the last processor's ProcessorId.
    ''' </summary>
    Public Function info_cpu() As String
        Using query As New ManagementObjectSearcher("SELECT * FROM Win32_Processor"), results As ManagementObjectCollection = query.Get
            Dim p_info As ManagementObject
            For Each p_info In results
                info_cpu = p_info("ProcessorId").ToString
            Next
        End Using
        Return info_cpu
    End Function

    ''' <summary>
    ''' The text is first wrapped in a PHP-serialized array mapping action to content and keyword to
    ''' str. The length is the UTF-8 byte count, so "中" gives s:3. The Base64 result then has each +
    ''' written as %2b.
    ''' </summary>
    Function base64_encode(ByVal str As String) As String
        Dim _base64 As String
        Dim _Byte() As Byte
        _base64 = "a:2:{s:6:" & Chr(34) & "action" & Chr(34) & ";s:7:" & Chr(34) & "content" & Chr(34) & ";s:7:" & Chr(34) & "keyword" & Chr(34) & ";s:" & System.Text.Encoding.UTF8.GetByteCount(str) & ":" & Chr(34)
        _base64 &= str & Chr(34) & ";}"
        _Byte = System.Text.Encoding.UTF8.GetBytes(_base64)
        base64_encode = Convert.ToBase64String(_Byte).Replace("+", "%2b")
    End Function
End Module
