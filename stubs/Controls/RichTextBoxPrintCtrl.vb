' Stand-in for RichTextBoxPrintCtrl: a RichTextBox that prints a range of its text on a page.
Namespace Global.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
    Public Class RichTextBoxPrintCtrl
        Inherits System.Windows.Forms.RichTextBox

        ''' <summary>
        ''' Draws the text from charFrom up to charTo inside the page's margins and returns the index of the
        ''' first character that did not fit (charTo when all of it fit), so a print loop moves on each page.
        ''' </summary>
        Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Dim s As String = Text
            If charTo > s.Length Then charTo = s.Length
            If charFrom < 0 Then charFrom = 0
            If charFrom >= charTo Then Return charTo
            s = s.Substring(charFrom, charTo - charFrom)
            Dim bj As New System.Drawing.RectangleF(e.MarginBounds.X, e.MarginBounds.Y, e.MarginBounds.Width, e.MarginBounds.Height)
            Dim gs As New System.Drawing.StringFormat(System.Drawing.StringFormatFlags.LineLimit)
            Dim zs, hs As Integer
            e.Graphics.MeasureString(s, Font, bj.Size, gs, zs, hs)
            If zs < 1 Then zs = 1
            Using bs As New System.Drawing.SolidBrush(ForeColor)
                e.Graphics.DrawString(s.Substring(0, zs), Font, bs, bj, gs)
            End Using
            Return charFrom + zs
        End Function

        ''' <summary>
        ''' As RichTextBox.SaveFile; RTF is written with each character above 255 as \uN? (Mono's writer puts it as
        ''' \'XXXX, four hex digits, which no reader takes back).
        ''' </summary>
        Public Shadows Sub SaveFile(ByVal path As String, ByVal fileType As System.Windows.Forms.RichTextBoxStreamType)
            If fileType <> System.Windows.Forms.RichTextBoxStreamType.RichText Then MyBase.SaveFile(path, fileType) : Return
            Dim rtf As String = MyBase.Rtf
            Dim sb As New System.Text.StringBuilder
            ' The escapes follow the text's characters above 127 in order, after the font table.
            Dim p As Integer = rtf.IndexOf("{\fonttbl", StringComparison.Ordinal)
            If p >= 0 Then
                Dim depth As Integer = 0
                Do
                    If rtf(p) = "{"c Then depth += 1
                    If rtf(p) = "}"c Then depth -= 1
                    p += 1
                Loop While depth > 0 AndAlso p < rtf.Length
            Else
                p = 0
            End If
            sb.Append(rtf, 0, p)
            For Each ch As Char In Text
                If AscW(ch) < 128 Then Continue For
                Dim esc As String = "\'" & AscW(ch).ToString("X2")
                Dim q As Integer = rtf.IndexOf(esc, p, StringComparison.Ordinal)
                If q < 0 Then Continue For
                sb.Append(rtf, p, q - p)
                sb.Append(If(AscW(ch) > 255, "\u" & CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0)).ToString() & "?", esc))
                p = q + esc.Length
            Next
            sb.Append(rtf, p, rtf.Length - p)
            System.IO.File.WriteAllText(path, sb.ToString(), System.Text.Encoding.ASCII)
        End Sub

        ''' <summary>
        ''' As RichTextBox.LoadFile; RTF's closing \par ends the last paragraph and adds no line, as RichEdit reads it
        ''' (Mono's reader makes an empty line of it, so each save and open added one).
        ''' </summary>
        Public Shadows Sub LoadFile(ByVal path As String, ByVal fileType As System.Windows.Forms.RichTextBoxStreamType)
            If fileType <> System.Windows.Forms.RichTextBoxStreamType.RichText Then MyBase.LoadFile(path, fileType) : Return
            Dim rtf As String = System.IO.File.ReadAllText(path, System.Text.Encoding.GetEncoding(28591))
            Dim p As Integer = rtf.LastIndexOf("\par", StringComparison.Ordinal)
            If p >= 0 AndAlso rtf.Substring(p + 4).Trim(" "c, ControlChars.Cr, ControlChars.Lf, "}"c) = "" Then rtf = rtf.Remove(p, 4)
            MyBase.LoadFile(New System.IO.MemoryStream(System.Text.Encoding.GetEncoding(28591).GetBytes(rtf)), fileType)
        End Sub
    End Class
End Namespace
