''' <summary>
''' Wraps string encoding and the zip entry points of dsZip for the rest of the program. EncryptStr
''' and DecryptStr are inverses: one turns text into UTF-16 little-endian bytes and then Base64, and
''' the other reverses both steps. ZipFile and UnzipFile pass a ZipOption_t and a StepFunc_t of
''' three progress delegates straight to dsZip. The module's BeginStep, Step_ and EndStep are
''' matching callbacks that write the latest progress text into the shared zip_ht.
''' </summary>
Module Module_qzzip
    Public Function EncryptStr(ByRef A As String) As String
        Dim B As Byte()
        Dim C As String
        Dim D As System.Text.Encoding
        D = System.Text.Encoding.Unicode
        B = D.GetBytes(A)
        C = Convert.ToBase64String(B)
        EncryptStr = C

    End Function
    Public Function DecryptStr(ByVal A As String) As String
        Dim B As Byte()
        Dim C As String
        Dim D As System.Text.Encoding
        D = System.Text.Encoding.Unicode
        ' FromBase64String throws FormatException when the input is not valid Base64 text.
        B = Convert.FromBase64String(A)
        C = D.GetString(B)

        DecryptStr = C
    End Function

    Public zip_ht As String
    Public Delegate Sub BeginStep_t(ByVal Msg As String, ByVal Count As Integer)
    Public Delegate Sub Step_t(ByVal Msg As String, ByVal Position As Integer)
    Public Delegate Sub EndStep_t()
    Public Structure StepFunc_t
        Dim BeginStep As BeginStep_t
        Dim Step_ As Step_t
        Dim EndStep As EndStep_t
    End Structure

    Public Structure ZipOption_t
        Dim FileType As String '文件类型
        Dim pwd As String '密码
        Dim Version As String '版本说明
        Dim Memos As String '备注
        Dim Reserved As String '预留内容
        Dim src As String '源文件列表,分号分隔
        Dim dst As String '打包成文件名
        Dim IncludeSubDir As Boolean '是否包括子目录

    End Structure

    ''' <summary>
    ''' The entry points of dsZip.dll, answered by its stand-in (stubs/Win32/dsZip.vb).
    ''' </summary>
    Public Function ZipFile(ByRef ZipOption As ZipOption_t, ByRef StepFunc As StepFunc_t) As Boolean
        Return dsZip.ZipFile(ZipOption, StepFunc)
    End Function
    Public Function UnzipFile(ByRef UnZipOption As ZipOption_t, ByRef StepFunc As StepFunc_t) As Boolean
        Return dsZip.UnzipFile(UnZipOption, StepFunc)
    End Function
    Public BB As StepFunc_t
    Sub BeginStep(ByVal Msg As String, ByVal Count As Integer)
        zip_ht = Msg
    End Sub

    Sub Step_(ByVal Msg As String, ByVal Position As Integer)
        ' Builds text such as abc-3: the message, a hyphen, then the position number.
        zip_ht = Msg + "-" & Position
    End Sub

    Sub EndStep()
        zip_ht = "完成"
    End Sub

End Module
