Option Explicit On

Public Class WQ
    ''' <summary>
    ''' XORs the whole string with each key character in turn, then, for even lengths, reverses each
    ''' half in place; Jmzchdd runs these steps backward. Because PlainStr is ByRef, the caller's
    ''' variable is overwritten with the result.
    ''' </summary>
    Public Function Encrypt(ByRef PlainStr As String, ByRef key As String) As String
        '对称加密子程序
        Dim i As Short, charCode As Integer, j As Short, n As Short
        Dim char1 As String, keych As String, cipher As String, str As String, str1 As String, str2 As String
        For i = 1 To Len(key)
            cipher = ""
            keych = Mid(key, i, 1)
            For j = 1 To Len(PlainStr)
                char1 = Mid(PlainStr, j, 1)
                charCode = Asc(char1) Xor Asc(keych)
                ' Only XOR results that are ASCII digits or letters replace the character; for
                ' example 'a' (97) Xor '1' (49) = 80, which is 'P', while any other result keeps
                ' the original character.
                If (charCode <= 57 And charCode >= 48) Or (charCode <= 90 And charCode >= 65) Or (charCode <= 122 And charCode >= 97) Then
                    cipher = cipher & Chr(charCode)
                Else
                    cipher = cipher & char1
                End If
            Next j
            PlainStr = cipher
        Next i
        ' Odd lengths skip this step; "abcd" becomes "badc".
        If Len(PlainStr) Mod 2 = 0 Then
            str1 = StrReverse(Left(PlainStr, Len(PlainStr) / 2))
            str2 = StrReverse(Right(PlainStr, Len(PlainStr) / 2))
            PlainStr = str1 & str2
        End If
        Encrypt = PlainStr
    End Function
    ''' <summary>
    ''' Undoes the half reversal first, then XORs with the key characters from last to first, the
    ''' reverse of Encrypt's order.
    ''' </summary>
    Public Function Jmzchdd(ByRef PlainStr As String, ByRef key As String) As String
        Dim charCode As Integer
        Dim j As Short, n As Short
        Dim char1 As String, keych As String, cipher As String, str As String, str1 As String, str2 As String
        If Len(PlainStr) Mod 2 = 0 Then
            str1 = StrReverse(Left(PlainStr, Len(PlainStr) / 2))
            str2 = StrReverse(Right(PlainStr, Len(PlainStr) / 2))
            PlainStr = str1 & str2
        End If
        For n = Len(key) To 1 Step -1
            cipher = ""
            keych = Mid(key, n, 1)
            For j = 1 To Len(PlainStr)
                char1 = Mid(PlainStr, j, 1)
                charCode = Asc(char1) Xor Asc(keych)
                If (charCode <= 57 And charCode >= 48) Or (charCode <= 90 And charCode >= 65) Or (charCode <= 122 And charCode >= 97) Then
                    cipher = cipher & Chr(charCode)
                Else
                    cipher = cipher & char1
                End If
            Next j
            PlainStr = cipher
        Next n
        Jmzchdd = PlainStr
    End Function
    Public Function IsEquals(ByVal str1 As String, ByVal str2 As String) As Boolean
        Dim yz As Integer
        Dim I As Integer
        If Len(str1) <> Len(str2) Then
            IsEquals = False
            Exit Function
        End If
        ' Counts every pair of positions holding equal characters and returns True only when that
        ' count equals the length, so "ab" and "ba" give 2 and match; any other count leaves the
        ' default False.
        For I = 1 To Len(str1)
            For j = 1 To Len(str2)
                If Mid(str1, I, 1) = Mid(str2, j, 1) Then
                    yz = yz + 1
                End If
            Next j
        Next I
        If yz = Len(str1) Then
            IsEquals = True
        End If
    End Function
    ''' <summary>
    ''' Decodes the bytes as UTF-8.
    ''' </summary>
    Function ConvertByteArrayToString(ByVal byteArray As Byte()) As String
        Dim tc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim cc As String = tc.GetString(byteArray)
        Return cc
    End Function
End Class
