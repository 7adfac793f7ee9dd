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
    End Class
End Namespace
