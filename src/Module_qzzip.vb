Module Module_qzzip
    ''' <summary>
    ''' Returns the UTF-16LE bytes of A as Base64. "AB" gives "QQBCAA==". A is not modified despite
    ''' being ByRef.
    ''' </summary>
    Public Function EncryptStr(ByRef A As String) As String
        Dim B As Byte()
        Dim C As String
        Dim D As System.Text.Encoding
        D = System.Text.Encoding.Unicode
        B = D.GetBytes(A)
        C = Convert.ToBase64String(B)
        EncryptStr = C

    End Function
    ''' <summary>
    ''' Reverses EncryptStr. Input that is not valid Base64 throws FormatException.
    ''' </summary>
    Public Function DecryptStr(ByVal A As String) As String
        Dim B As Byte()
        Dim C As String
        Dim D As System.Text.Encoding
        D = System.Text.Encoding.Unicode
        B = Convert.FromBase64String(A)
        C = D.GetString(B)

        DecryptStr = C
    End Function

End Module
