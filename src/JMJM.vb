Public Class JMJM
    Private Declare Sub CopyMemory Lib "KERNEL32" Alias "RtlMoveMemory" (ByRef pDst As String, ByRef pSrc As String, ByVal ByteLen As Integer)
    Private Declare Function lStrLen Lib "KERNEL32" Alias "lstrlenA" (ByVal lpString As String) As Integer
    Function GetStringFromArray(ByRef arr As Object) As String
        Dim arr_tem(UBound(arr)) As Byte
        Dim i As Short
        Dim Tmp As String
        For i = LBound(arr) To UBound(arr)
            arr_tem(i) = arr(i)
            ' XOR with &H85 undoes itself, so values written by GetArrayFromString come back as
            ' the original bytes, e.g. 65 Xor 133 = 196 and 196 Xor 133 = 65.
            arr_tem(i) = arr_tem(i) Xor &H85
        Next i

        Tmp = Space(UBound(arr) + 1)
        CopyMemory(Tmp, arr_tem(0), UBound(arr) + 1)
        GetStringFromArray = Tmp
    End Function
    Function GetArrayFromString(ByRef str_Renamed As String) As String
        Dim arr() As Byte
        Dim i As Short
        Dim TmpStr As String
        Dim lngth As Short

        ' lstrlenA counts ANSI bytes, not characters.
        lngth = lStrLen(str_Renamed)
        ReDim arr(lngth - 1)
        CopyMemory(arr(0), str_Renamed, lngth)
        TmpStr = "GetStringFromArray(Array("
        For i = 0 To lngth - 1
            TmpStr = TmpStr & CStr(arr(i) Xor &H85) & ","
        Next i
        ' Left drops the trailing comma the loop leaves.
        GetArrayFromString = Left(TmpStr, Len(TmpStr) - 1) & "))"

    End Function

End Class
