' Stand-in for dsZip.dll (ZipFile/UnzipFile): packs the named files into a zip archive and unpacks it, through System.IO.Compression.
Friend Class dsZip
    Private Shared Function LJ(ByVal path As String) As String
        Return path.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>Packs ZipOption.src (files or folders, separated by ";") into the archive ZipOption.dst, replacing it.
    ''' A folder gives its files, and with IncludeSubDir those of its subfolders too, named relative to it.</summary>
    Public Shared Function ZipFile(ByRef ZipOption As Module_qzzip.ZipOption_t, ByRef StepFunc As Module_qzzip.StepFunc_t) As Boolean
        Try
            Dim wjs As New System.Collections.Generic.List(Of String()) ' {file path, entry name}
            For Each y As String In Split(ZipOption.src, ";")
                y = LJ(Trim(y))
                If y = "" Then Continue For
                If System.IO.Directory.Exists(y) Then
                    Dim ml As String = y.TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
                    For Each f As String In System.IO.Directory.GetFiles(ml, "*", If(ZipOption.IncludeSubDir, System.IO.SearchOption.AllDirectories, System.IO.SearchOption.TopDirectoryOnly))
                        wjs.Add(New String() {f, f.Substring(ml.Length).Replace(System.IO.Path.DirectorySeparatorChar, "/"c)})
                    Next
                ElseIf System.IO.File.Exists(y) Then
                    wjs.Add(New String() {y, System.IO.Path.GetFileName(y)})
                Else
                    Return False
                End If
            Next
            If wjs.Count = 0 Then Return False
            Dim mb As String = LJ(ZipOption.dst)
            If System.IO.File.Exists(mb) Then System.IO.File.Delete(mb)
            If StepFunc.BeginStep IsNot Nothing Then StepFunc.BeginStep("正在压缩", wjs.Count)
            Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.Open(mb, System.IO.Compression.ZipArchiveMode.Create)
                For n As Integer = 0 To wjs.Count - 1
                    If StepFunc.Step_ IsNot Nothing Then StepFunc.Step_(wjs(n)(1), n + 1)
                    System.IO.Compression.ZipFileExtensions.CreateEntryFromFile(zip, wjs(n)(0), wjs(n)(1))
                Next
            End Using
            If StepFunc.EndStep IsNot Nothing Then StepFunc.EndStep()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Unpacks the archive ZipOption.src. An archive of one file is written to the file ZipOption.dst (replacing it);
    ''' otherwise, or when dst is a folder, the files go into the folder dst. Returns False when src is not such an archive.</summary>
    Public Shared Function UnzipFile(ByRef UnZipOption As Module_qzzip.ZipOption_t, ByRef StepFunc As Module_qzzip.StepFunc_t) As Boolean
        Try
            Dim mb As String = LJ(UnZipOption.dst)
            Using zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(LJ(UnZipOption.src))
                Dim wjs As New System.Collections.Generic.List(Of System.IO.Compression.ZipArchiveEntry)
                For Each en As System.IO.Compression.ZipArchiveEntry In zip.Entries
                    If en.Name <> "" Then wjs.Add(en)
                Next
                If wjs.Count = 0 Then Return False
                Dim dg As Boolean = wjs.Count = 1 AndAlso Not System.IO.Directory.Exists(mb)
                If StepFunc.BeginStep IsNot Nothing Then StepFunc.BeginStep("正在解压", wjs.Count)
                For n As Integer = 0 To wjs.Count - 1
                    If StepFunc.Step_ IsNot Nothing Then StepFunc.Step_(wjs(n).FullName, n + 1)
                    Dim wjlj As String = If(dg, mb, System.IO.Path.Combine(mb, wjs(n).FullName.Replace("/"c, System.IO.Path.DirectorySeparatorChar)))
                    Dim ml As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(wjlj))
                    If Not System.IO.Directory.Exists(ml) Then System.IO.Directory.CreateDirectory(ml)
                    System.IO.Compression.ZipFileExtensions.ExtractToFile(wjs(n), wjlj, True)
                Next
            End Using
            If StepFunc.EndStep IsNot Nothing Then StepFunc.EndStep()
            Return True
        Catch
            Return False
        End Try
    End Function
End Class
