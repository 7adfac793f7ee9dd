Imports System
Imports System.Data
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports System.Management

''' <summary>
''' Encrypts a string with DES into uppercase hex, and decrypts such hex back, using one key string
''' as both the DES key and the IV. key1 and key2 are built once from byte arrays and cut to eight
''' characters, the size DES needs. Safer and Lglp must be given the same key and run under the same
''' default code page for text to round-trip. GetEncryptedData and GetDecryptedData only convert
''' ASCII text to and from Base64.
''' </summary>
Module Module3
    Public SoKEY As String
    Public Function Safer(ByVal pToEncrypt As String, ByVal sKey As String) As String
        ' sKey must encode to exactly 8 ASCII bytes, because DES takes an 8-byte key and an 8-byte
        ' IV.
        On Error Resume Next
        '把字符串放入byte数组  
        Dim byKey() As Byte
        Dim inputByteArray() As Byte

        '建立加密对象的密钥和偏移量，也就是IV向量，这是为了使加密算法更安全，来干扰破解  
        'DES数据加密标准，是3DES的基础  
        Dim des As New DESCryptoServiceProvider()
        ' Encoding.Default is the machine's ANSI code page, so Lglp decodes with the same
        ' encoding; text outside that code page does not survive the round trip.
        inputByteArray = Encoding.Default.GetBytes(pToEncrypt)

        'CreateEncryptor, 方法返回到System.Security.Cryptography.DES加密器的链接  
        'System.Security.Cryptography.ICryptoTransform 类型的链接  
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        'ASCIIEncoding 是System.Text 命名空间里， ASCII 字符编码，美国标准信息交换代码（American Standard Code for Information Interchange） 是国际上最广为流行的字符编码。  
        Dim mStream As New MemoryStream()
        Dim cStream As New CryptoStream(mStream, des.CreateEncryptor(), CryptoStreamMode.Write)

        cStream.Write(inputByteArray, 0, inputByteArray.Length)
        ' FlushFinalBlock writes the last padded block, so the output is always a multiple of 8
        ' bytes; for example, 5 input bytes become 8 bytes, which is 16 hex characters.
        cStream.FlushFinalBlock()

        'MemoryStream是System.IO命名空间一个类，存储流  
        Dim sb As New StringBuilder()
        'StringBuilder 是 System.Text 命名空间里  
        Dim b As Byte
        For Each b In mStream.ToArray()
            ' "X2" writes each byte as two uppercase hex digits, for example 79 as "4F", which
            ' Lglp parses back pair by pair.
            sb.AppendFormat("{0:X2}", b)
        Next b
        Return sb.ToString()

    End Function

    '解密程序  
    Public Function Lglp(ByVal pToDecrypt As String, ByVal sKey As String) As String
        On Error Resume Next
        Dim des As New DESCryptoServiceProvider()
        Dim iPos As Integer
        ' A 16-character hex string gives an upper bound of 7, which means an 8-byte buffer.
        Dim outputByteArray(pToDecrypt.Length() / 2 - 1) As Byte
        Dim i As Integer
        For i = 0 To pToDecrypt.Length / 2 - 1
            ' Each two-character slice is parsed as base 16; for example, "4F" becomes 79.
            iPos = Convert.ToInt32(pToDecrypt.Substring(i * 2, 2), 16)
            outputByteArray(i) = iPos
        Next
        '用用于解密，所以IV向量和KEY的值必须和加密时的保持一样  
        '由密钥和IV向量建立的解密对象  
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)

        Dim mStream As New MemoryStream()
        ' In write mode, FlushFinalBlock removes the padding that Safer added, which leaves only
        ' the original bytes in mStream.
        Dim cStream As New CryptoStream(mStream, des.CreateDecryptor(), CryptoStreamMode.Write)

        cStream.Write(outputByteArray, 0, outputByteArray.Length)
        cStream.FlushFinalBlock()
        Dim ret As String = Encoding.Default.GetString(mStream.ToArray())
        Return ret

    End Function
    ''' <summary>
    ''' Both fields are set when the module is first used; Left keeps the first eight characters so
    ''' each fits the DES key size.
    ''' </summary>
    Public key1 As String = Left(mGetString_DEJM(), 8)
    Public key2 As String = Left(mGetString_xbsj(), 8)

    Public Function mGetString_DEJM() As String
        ' Declaring aa(8) makes nine elements, and only indices 0 to 7 are set, so the ninth
        ' decodes as a trailing character that Left(...,8) cuts off.
        Dim aa(8) As Byte
        aa(0) = &H4B
        aa(1) = &H45
        aa(2) = &H59
        aa(3) = &H50
        aa(4) = &H4C
        aa(5) = &H41
        aa(6) = &H43
        aa(7) = &H45
        mGetString_DEJM = Encoding.UTF8.GetString(aa)
    End Function

    Public Function mGetString_xbsj() As String
        ' Declaring aa(11) makes twelve elements, and index 11 stays zero; key2 keeps only the
        ' first eight decoded characters.
        Dim aa(11) As Byte
        aa(0) = &H53
        aa(1) = &H45
        aa(2) = &H43
        aa(3) = &H52
        aa(4) = &H45
        aa(5) = &H54
        aa(6) = &H50
        aa(7) = &H4C
        aa(8) = &H41
        aa(9) = &H43
        aa(10) = &H45
        mGetString_xbsj = Encoding.UTF8.GetString(aa)
    End Function

    Public Function GetEncryptedData(ByVal Data As String) As String
        Dim encoder As New System.Security.Cryptography.SHA1Managed()

        Convert.ToBase64String(encoder.ComputeHash(System.Text.Encoding.ASCII.GetBytes(Data)))

        Dim zzData As Byte() = System.Text.Encoding.ASCII.GetBytes(Data)
        ' ASCII encoding turns any non-ASCII character into "?", and that change is lost for good;
        ' for example, "AB" becomes bytes 65, 66, which encode as "QUI=".
        Dim yyData As String = Convert.ToBase64String(zzData)

        Dim xxData As String = yyData

        Return xxData
    End Function

    Public Function GetDecryptedData(ByVal Data As String) As String
        ' Input that is not valid Base64 throws a FormatException here, because this function has
        ' no error handler.
        Dim bb As Byte() = Convert.FromBase64String(Data)
        Dim dd As String = System.Text.Encoding.ASCII.GetString(bb)
        Dim hash As String = dd

        Return hash
    End Function


End Module
