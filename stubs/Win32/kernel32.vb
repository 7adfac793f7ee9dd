' Stand-in for kernel32's GetPrivateProfileString/WritePrivateProfileString: reads and writes INI files ([section] and key=value lines) in UTF-8.
Public Class kernel32
    Private Shared Function LJ(ByVal path As String) As String
        Return path.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>The value of key lpKeyName in section lpApplicationName (both case-blind), or lpDefault; copied into
    ''' lpReturnedString followed by Chr(0), cut to nSize - 1 characters. Returns the number of characters copied.</summary>
    Public Shared Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim zhi As String = Nothing
        Dim wj As String = LJ(lpFileName)
        If System.IO.File.Exists(wj) Then
            Dim jie As String = Nothing
            For Each hang As String In System.IO.File.ReadAllLines(wj, System.Text.Encoding.UTF8)
                Dim t As String = hang.Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    jie = t.Substring(1, t.Length - 2).Trim()
                ElseIf t.Contains("=") AndAlso String.Equals(jie, lpApplicationName, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(t.Substring(0, t.IndexOf("="c)).Trim(), lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                    zhi = t.Substring(t.IndexOf("="c) + 1).Trim()
                    If zhi.Length >= 2 AndAlso (zhi.StartsWith("""") AndAlso zhi.EndsWith("""") OrElse zhi.StartsWith("'") AndAlso zhi.EndsWith("'")) Then zhi = zhi.Substring(1, zhi.Length - 2)
                    Exit For
                End If
            Next
        End If
        If zhi Is Nothing Then zhi = If(lpDefault, "").TrimEnd()
        If nSize < 1 Then Return 0
        If zhi.Length > nSize - 1 Then zhi = zhi.Substring(0, nSize - 1)
        Dim cd As Integer = If(lpReturnedString Is Nothing, 0, lpReturnedString.Length)
        lpReturnedString = (zhi & ChrW(0)).PadRight(cd)
        Return zhi.Length
    End Function

    ''' <summary>Sets key lpKeyName of section lpApplicationName to lpString, adding the section, the key or the file as
    ''' needed; lpString Nothing removes the key, lpKeyName Nothing the whole section. Returns 1, or 0 on failure.</summary>
    Public Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Try
            Dim wj As String = LJ(lpFileName)
            Dim hs As New System.Collections.Generic.List(Of String)
            If System.IO.File.Exists(wj) Then hs.AddRange(System.IO.File.ReadAllLines(wj, System.Text.Encoding.UTF8))
            Dim jie As String = Nothing
            Dim ks As Integer = -1, js As Integer = hs.Count, jh As Integer = -1
            For n As Integer = 0 To hs.Count - 1
                Dim t As String = hs(n).Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    If ks >= 0 Then js = n : Exit For
                    jie = t.Substring(1, t.Length - 2).Trim()
                    If String.Equals(jie, lpApplicationName, StringComparison.OrdinalIgnoreCase) Then ks = n
                ElseIf ks >= 0 AndAlso lpKeyName IsNot Nothing AndAlso t.Contains("=") AndAlso String.Equals(t.Substring(0, t.IndexOf("="c)).Trim(), lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                    jh = n
                End If
            Next
            If lpKeyName Is Nothing Then
                If ks >= 0 Then hs.RemoveRange(ks, js - ks)
            ElseIf jh >= 0 Then
                If lpString Is Nothing Then hs.RemoveAt(jh) Else hs(jh) = lpKeyName & "=" & lpString
            ElseIf lpString IsNot Nothing Then
                If ks < 0 Then
                    hs.Add("[" & lpApplicationName & "]")
                    js = hs.Count
                End If
                ' A new key goes after the last non-blank line of its section.
                While js > ks + 1 AndAlso hs(js - 1).Trim() = ""
                    js -= 1
                End While
                hs.Insert(js, lpKeyName & "=" & lpString)
            End If
            System.IO.File.WriteAllText(wj, String.Join(vbCrLf, hs) & vbCrLf, New System.Text.UTF8Encoding(False))
            Return 1
        Catch
            Return 0
        End Try
    End Function
End Class
