' Stand-in for the FlexCell grid control's files and output: .flx (the stand-in's XML format), Excel (NPOI), PDF and printing.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Xml

Namespace Global.FlexCell
    Partial Public Class Grid
        Private Shared ReadOnly sAlignNames As String() = {"General", "LeftTop", "LeftCenter", "LeftBottom", "CenterTop", "CenterCenter", "CenterBottom", "RightTop", "RightCenter", "RightBottom"}
        Private Shared ReadOnly sTypeNames As String() = {"TextBox", "ComboBox", "CheckBox", "Button", "Numeric", "ComboList"}

        ' ---------- .flx ----------
        Public Sub OpenFile(ByVal FileName As String)
            LoadFromXMLString(Global.System.IO.File.ReadAllText(FileName, System.Text.Encoding.UTF8))
        End Sub

        Public Sub SaveFile(ByVal FileName As String)
            Global.System.IO.File.WriteAllText(FileName, ExportToXMLString(), New System.Text.UTF8Encoding(False))
        End Sub

        Public Function ExportToXMLString() As String
            EndEdit(True)
            Dim sb As New System.Text.StringBuilder
            Dim st As New XmlWriterSettings With {.Indent = True, .Encoding = New System.Text.UTF8Encoding(False)}
            Using ms As New Global.System.IO.MemoryStream
                Using w As XmlWriter = XmlWriter.Create(ms, st)
                    w.WriteStartDocument()
                    w.WriteStartElement("FlexCell")
                    w.WriteAttributeString("Rows", mRows.Count.ToString())
                    w.WriteAttributeString("Cols", mCols.Count.ToString())
                    w.WriteAttributeString("FixedRows", mFixedRows.ToString())
                    w.WriteAttributeString("FixedCols", mFixedCols.ToString())
                    w.WriteAttributeString("DefaultRowHeight", mDefRowH.ToString())
                    For c = 0 To mCols.Count - 1
                        Dim cd As FlexColData = mCols(c)
                        w.WriteStartElement("Column")
                        w.WriteAttributeString("Index", c.ToString())
                        w.WriteAttributeString("Width", cd.Width.ToString())
                        If cd.Hidden Then w.WriteAttributeString("Hidden", "1")
                        If cd.Locked Then w.WriteAttributeString("Locked", "1")
                        If cd.Align >= 0 Then w.WriteAttributeString("Alignment", sAlignNames(cd.Align))
                        If cd.CellType >= 0 Then w.WriteAttributeString("CellType", sTypeNames(cd.CellType))
                        w.WriteEndElement()
                    Next
                    For r = 0 To mRows.Count - 1
                        Dim rd As FlexRowData = mRows(r)
                        If rd.Height >= 0 OrElse rd.Hidden OrElse rd.Locked Then
                            w.WriteStartElement("Row")
                            w.WriteAttributeString("Index", r.ToString())
                            If rd.Height >= 0 Then w.WriteAttributeString("Height", rd.Height.ToString())
                            If rd.Hidden Then w.WriteAttributeString("Hidden", "1")
                            If rd.Locked Then w.WriteAttributeString("Locked", "1")
                            w.WriteEndElement()
                        End If
                    Next
                    For r = 0 To mRows.Count - 1
                        If mRows(r).Cells Is Nothing Then Continue For
                        For c = 0 To Math.Min(mCols.Count, mRows(r).Cells.Length) - 1
                            Dim d As FlexCellData = mRows(r).Cells(c)
                            If d Is Nothing Then Continue For
                            w.WriteStartElement("Cell")
                            w.WriteAttributeString("Row", r.ToString())
                            w.WriteAttributeString("Col", c.ToString())
                            w.WriteAttributeString("Text", d.Text)
                            If d.Tag <> "" Then w.WriteAttributeString("Tag", d.Tag)
                            If d.Font IsNot Nothing Then
                                w.WriteAttributeString("FontName", d.Font.Name)
                                w.WriteAttributeString("FontSize", d.Font.Size.ToString(Global.System.Globalization.CultureInfo.InvariantCulture))
                                If d.Font.Bold Then w.WriteAttributeString("FontBold", "1")
                            End If
                            If Not d.ForeColor.IsEmpty Then w.WriteAttributeString("ForeColor", ColorHex(d.ForeColor))
                            If Not d.BackColor.IsEmpty Then w.WriteAttributeString("BackColor", ColorHex(d.BackColor))
                            If d.Align >= 0 Then w.WriteAttributeString("Alignment", sAlignNames(d.Align))
                            If d.Wrap = 1 Then w.WriteAttributeString("WrapText", "1")
                            If d.Locked = 1 Then w.WriteAttributeString("Locked", "1")
                            If d.CellType >= 0 Then w.WriteAttributeString("CellType", sTypeNames(d.CellType))
                            w.WriteEndElement()
                        Next
                    Next
                    For Each m In mMerges
                        w.WriteStartElement("Merge")
                        w.WriteAttributeString("Row1", m(0).ToString()) : w.WriteAttributeString("Col1", m(1).ToString())
                        w.WriteAttributeString("Row2", m(2).ToString()) : w.WriteAttributeString("Col2", m(3).ToString())
                        w.WriteEndElement()
                    Next
                    w.WriteStartElement("PageSetup")
                    Dim p As PageSetup = mPage
                    Dim inv As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.InvariantCulture
                    For Each pr In GetType(PageSetup).GetProperties()
                        Dim v As Object = pr.GetValue(p, Nothing)
                        If TypeOf v Is Global.System.Drawing.Printing.PaperSize Then
                            w.WriteAttributeString(pr.Name, DirectCast(v, Global.System.Drawing.Printing.PaperSize).PaperName)
                        ElseIf TypeOf v Is Boolean Then
                            w.WriteAttributeString(pr.Name, If(CBool(v), "1", "0"))
                        ElseIf TypeOf v Is Single Then
                            w.WriteAttributeString(pr.Name, CSng(v).ToString(inv))
                        Else
                            w.WriteAttributeString(pr.Name, If(v, "").ToString())
                        End If
                    Next
                    w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteEndDocument()
                End Using
                Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Function

        Private Shared Function ColorHex(ByVal c As Color) As String
            Return "#" & c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
        End Function

        Private Shared Function ParseColor(ByVal s As String) As Color
            s = s.Trim()
            If s.StartsWith("#") AndAlso s.Length = 7 Then Return Color.FromArgb(Convert.ToInt32(s.Substring(1), 16) Or &HFF000000)
            Dim n As Integer
            If Integer.TryParse(s, n) Then Return Color.FromArgb(n)
            Return Color.FromName(s)
        End Function

        Private Shared Function ParseEnum(ByVal s As String, ByVal names As String()) As Integer
            Dim n As Integer
            If Integer.TryParse(s, n) Then Return n
            For i = 0 To names.Length - 1
                If String.Equals(names(i), s, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Dim t As Type = If(names Is sAlignNames, GetType(AlignmentEnum), GetType(CellTypeEnum))
            Try
                Return CInt([Enum].Parse(t, s, True))
            Catch
                Return -1
            End Try
        End Function

        Private Shared Function Att(ByVal e As XmlElement, ByVal name As String) As String
            If e.HasAttribute(name) Then Return e.GetAttribute(name)
            Return Nothing
        End Function

        Private Shared Function Flag(ByVal s As String) As Boolean
            Return s IsNot Nothing AndAlso (s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase))
        End Function

        Private Shared Function Num(ByVal s As String, ByVal def As Double) As Double
            Dim v As Double
            If s IsNot Nothing AndAlso Double.TryParse(s, Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture, v) Then Return v
            Return def
        End Function

        Public Sub LoadFromXMLString(ByVal XMLString As String)
            Dim doc As New XmlDocument
            doc.LoadXml(XMLString)
            Dim root As XmlElement = doc.DocumentElement
            EndEdit(False)
            Dim keep As Boolean = mRedraw
            mRedraw = False
            mRows.Clear() : mCols.Clear() : mMerges.Clear()
            If mBreaks IsNot Nothing Then mBreaks.mList.Clear()
            mFixedRows = CInt(Num(Att(root, "FixedRows"), 1))
            mFixedCols = CInt(Num(Att(root, "FixedCols"), 1))
            mDefRowH = CInt(Num(Att(root, "DefaultRowHeight"), mDefRowH))
            Cols = CInt(Num(Att(root, "Cols"), 1))
            Rows = CInt(Num(Att(root, "Rows"), 1))
            For Each n As XmlNode In root.ChildNodes
                Dim e As XmlElement = TryCast(n, XmlElement)
                If e Is Nothing Then Continue For
                Select Case e.Name
                    Case "Column"
                        Dim c As Integer = CInt(Num(Att(e, "Index"), -1))
                        If c < 0 OrElse c >= mCols.Count Then Continue For
                        Dim cd As FlexColData = mCols(c)
                        cd.Width = CInt(Num(Att(e, "Width"), cd.Width))
                        cd.Hidden = Flag(Att(e, "Hidden"))
                        cd.Locked = Flag(Att(e, "Locked"))
                        If Att(e, "Alignment") IsNot Nothing Then cd.Align = ParseEnum(Att(e, "Alignment"), sAlignNames)
                        If Att(e, "CellType") IsNot Nothing Then cd.CellType = ParseEnum(Att(e, "CellType"), sTypeNames)
                    Case "Row"
                        Dim r As Integer = CInt(Num(Att(e, "Index"), -1))
                        If r < 0 OrElse r >= mRows.Count Then Continue For
                        Dim rd As FlexRowData = mRows(r)
                        rd.Height = CInt(Num(Att(e, "Height"), -1))
                        rd.Hidden = Flag(Att(e, "Hidden"))
                        rd.Locked = Flag(Att(e, "Locked"))
                    Case "Cell"
                        Dim d As FlexCellData = GetCD(CInt(Num(Att(e, "Row"), -1)), CInt(Num(Att(e, "Col"), -1)), True)
                        If d Is Nothing Then Continue For
                        d.Text = If(Att(e, "Text"), "")
                        d.Tag = If(Att(e, "Tag"), "")
                        If Att(e, "FontName") IsNot Nothing OrElse Att(e, "FontSize") IsNot Nothing OrElse Att(e, "FontBold") IsNot Nothing Then
                            Dim f As Font = DefaultFont
                            Try
                                d.Font = New Font(If(Att(e, "FontName"), f.Name), CSng(Num(Att(e, "FontSize"), f.Size)), If(Flag(Att(e, "FontBold")), FontStyle.Bold, FontStyle.Regular))
                            Catch
                            End Try
                        End If
                        If Att(e, "ForeColor") IsNot Nothing Then d.ForeColor = ParseColor(Att(e, "ForeColor"))
                        If Att(e, "BackColor") IsNot Nothing Then d.BackColor = ParseColor(Att(e, "BackColor"))
                        If Att(e, "Alignment") IsNot Nothing Then d.Align = ParseEnum(Att(e, "Alignment"), sAlignNames)
                        If Att(e, "WrapText") IsNot Nothing Then d.Wrap = If(Flag(Att(e, "WrapText")), 1, 0)
                        If Att(e, "Locked") IsNot Nothing Then d.Locked = If(Flag(Att(e, "Locked")), 1, 0)
                        If Att(e, "CellType") IsNot Nothing Then d.CellType = ParseEnum(Att(e, "CellType"), sTypeNames)
                    Case "Merge"
                        Dim m As Integer() = {CInt(Num(Att(e, "Row1"), -1)), CInt(Num(Att(e, "Col1"), -1)), CInt(Num(Att(e, "Row2"), -1)), CInt(Num(Att(e, "Col2"), -1))}
                        If m(0) >= 0 AndAlso m(1) >= 0 AndAlso m(2) < mRows.Count AndAlso m(3) < mCols.Count AndAlso m(2) >= m(0) AndAlso m(3) >= m(1) Then mMerges.Add(m)
                    Case "PageSetup"
                        For Each a As XmlAttribute In e.Attributes
                            Dim pr = GetType(PageSetup).GetProperty(a.Name)
                            If pr Is Nothing Then Continue For
                            Try
                                If pr.PropertyType Is GetType(Global.System.Drawing.Printing.PaperSize) Then
                                    pr.SetValue(mPage, PaperByName(a.Value), Nothing)
                                ElseIf pr.PropertyType Is GetType(Boolean) Then
                                    pr.SetValue(mPage, Flag(a.Value), Nothing)
                                ElseIf pr.PropertyType Is GetType(String) Then
                                    pr.SetValue(mPage, a.Value, Nothing)
                                Else
                                    pr.SetValue(mPage, Convert.ChangeType(Num(a.Value, 0), pr.PropertyType), Nothing)
                                End If
                            Catch
                            End Try
                        Next
                End Select
            Next
            mTop = mFixedRows : mLeft = mFixedCols + mFrozen
            mActR = Math.Min(mFixedRows, mRows.Count - 1) : mActC = Math.Min(mFixedCols, mCols.Count - 1)
            mSelR1 = mActR : mSelR2 = mActR : mSelC1 = mActC : mSelC2 = mActC : mAncR = mActR : mAncC = mActC
            mRedraw = keep
            Changed()
        End Sub

        Private Shared Function PaperByName(ByVal name As String) As Global.System.Drawing.Printing.PaperSize
            Select Case name.ToUpperInvariant()
                Case "A3" : Return New Global.System.Drawing.Printing.PaperSize("A3", 1169, 1654)
                Case "B5" : Return New Global.System.Drawing.Printing.PaperSize("B5", 717, 1012)
                Case "LETTER" : Return New Global.System.Drawing.Printing.PaperSize("Letter", 850, 1100)
                Case Else : Return New Global.System.Drawing.Printing.PaperSize(If(name = "", "A4", name), 827, 1169)
            End Select
        End Function

        ' ---------- pages (shared by printing and PDF) ----------
        Private Function PrintRows() As List(Of Integer)
            Dim l As New List(Of Integer)
            For r = 0 To mRows.Count - 1
                If Not mRows(r).Hidden Then l.Add(r)
            Next
            Return l
        End Function

        Private Function PrintCols() As List(Of Integer)
            Dim l As New List(Of Integer)
            For c = 0 To mCols.Count - 1
                If Not mCols(c).Hidden AndAlso mCols(c).Width > 0 Then l.Add(c)
            Next
            Return l
        End Function

        ' Page size and printable area in 1/100 inch.
        Private Sub PageBox(ByRef pw As Single, ByRef ph As Single, ByRef area As RectangleF)
            Dim ps As Global.System.Drawing.Printing.PaperSize = mPage.PaperSize
            pw = ps.Width : ph = ps.Height
            If mPage.Landscape Then
                Dim t As Single = pw : pw = ph : ph = t
            End If
            Dim k As Single = 100.0F / 2.54F
            area = New RectangleF(mPage.LeftMargin * k, mPage.TopMargin * k, pw - (mPage.LeftMargin + mPage.RightMargin) * k, ph - (mPage.TopMargin + mPage.BottomMargin) * k)
        End Sub

        ' Scale from grid pixels to 1/100 inch: zoom, shrunk to fit the page width.
        Private Function PageScale(ByVal cols As List(Of Integer), ByVal area As RectangleF) As Single
            Dim tw As Integer = 0
            For Each c In cols
                tw += mCols(c).Width
            Next
            Dim s As Single = 100.0F / 96.0F * If(mPage.Zoom > 0, mPage.Zoom, 1.0F)
            If tw * s > area.Width AndAlso tw > 0 Then s = area.Width / tw
            Return s
        End Function

        ' Splits the printed rows into pages: each page holds rows that fit under the title rows; a manual page
        ' break at row r starts a page with row r.
        Private Function Paginate(ByRef titles As List(Of Integer)) As List(Of List(Of Integer))
            Dim pw, ph As Single, area As RectangleF
            PageBox(pw, ph, area)
            Dim rows As List(Of Integer) = PrintRows()
            Dim s As Single = PageScale(PrintCols(), area)
            titles = New List(Of Integer)
            Dim nt As Integer = Math.Max(0, mPage.PrintTitleRows)
            Dim body As New List(Of Integer)
            For Each r In rows
                If titles.Count < nt AndAlso r >= 1 Then titles.Add(r) Else body.Add(r)
            Next
            Dim th As Single = 0
            For Each r In titles
                th += RowH(r) * s
            Next
            Dim pages As New List(Of List(Of Integer))
            Dim cur As New List(Of Integer)
            Dim y As Single = th
            For Each r In body
                Dim h As Single = RowH(r) * s
                Dim brk As Boolean = mBreaks IsNot Nothing AndAlso mBreaks.mList.Contains(r)
                If cur.Count > 0 AndAlso (brk OrElse y + h > area.Height) Then
                    pages.Add(cur) : cur = New List(Of Integer) : y = th
                End If
                cur.Add(r) : y += h
            Next
            If cur.Count > 0 OrElse pages.Count = 0 Then pages.Add(cur)
            Return pages
        End Function

        Public ReadOnly Property TotalPages As Integer
            Get
                Return Paginate(Nothing).Count
            End Get
        End Property

        Private Function HeadText(ByVal s As String, ByVal page As Integer, ByVal total As Integer) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&P", (page + mPage.FirstPageNumber).ToString()).Replace("&N", total.ToString())
        End Function

        ' ---------- printing ----------
        Private Function MakeDocument() As Global.System.Drawing.Printing.PrintDocument
            EndEdit(True)
            Dim doc As New Global.System.Drawing.Printing.PrintDocument
            If mPage.PrinterName <> "" Then doc.PrinterSettings.PrinterName = mPage.PrinterName
            doc.DefaultPageSettings.Landscape = mPage.Landscape
            Try
                doc.DefaultPageSettings.PaperSize = mPage.PaperSize
            Catch
            End Try
            Dim titles As List(Of Integer) = Nothing
            Dim pages As List(Of List(Of Integer)) = Nothing
            Dim idx As Integer = 0
            AddHandler doc.BeginPrint, Sub(s, e)
                                           pages = Paginate(titles) : idx = 0
                                       End Sub
            AddHandler doc.PrintPage, Sub(s, e)
                                          e.Graphics.PageUnit = GraphicsUnit.Display
                                          DrawPage(e.Graphics, pages, titles, idx)
                                          idx += 1
                                          e.HasMorePages = idx < pages.Count
                                      End Sub
            Return doc
        End Function

        Private Sub DrawPage(ByVal g As Graphics, ByVal pages As List(Of List(Of Integer)), ByVal titles As List(Of Integer), ByVal idx As Integer)
            Dim pw, ph As Single, area As RectangleF
            PageBox(pw, ph, area)
            Dim cols As List(Of Integer) = PrintCols()
            Dim s As Single = PageScale(cols, area)
            Dim k As Single = 100.0F / 2.54F
            Using f As New Font(DefaultFont.FontFamily, 9)
                Dim hy As Single = mPage.HeaderMargin * k, fy As Single = ph - mPage.FooterMargin * k - f.GetHeight(g)
                Dim hs As String() = {HeadText(mPage.LeftHeader, idx, pages.Count), HeadText(mPage.CenterHeader, idx, pages.Count), HeadText(mPage.RightHeader, idx, pages.Count)}
                Dim fs As String() = {HeadText(mPage.LeftFooter, idx, pages.Count), HeadText(mPage.CenterFooter, idx, pages.Count), HeadText(mPage.RightFooter, idx, pages.Count)}
                For i = 0 To 2
                    Using sf As New StringFormat With {.Alignment = CType(i, StringAlignment)}
                        g.DrawString(hs(i), f, Brushes.Black, New RectangleF(area.X, hy, area.Width, f.GetHeight(g) + 2), sf)
                        g.DrawString(fs(i), f, Brushes.Black, New RectangleF(area.X, fy, area.Width, f.GetHeight(g) + 2), sf)
                    End Using
                Next
            End Using
            Dim tw As Single = 0
            For Each c In cols
                tw += mCols(c).Width * s
            Next
            Dim x0 As Single = area.X + If(mPage.CenterHorizontally, Math.Max(0, (area.Width - tw) / 2), 0)
            Dim rows As New List(Of Integer)(titles)
            rows.AddRange(pages(idx))
            Dim y As Single = area.Y
            If mPage.CenterVertically Then
                Dim th As Single = 0
                For Each r In rows
                    th += RowH(r) * s
                Next
                y += Math.Max(0, (area.Height - th) / 2)
            End If
            Dim ys As New Dictionary(Of Integer, Single)
            For Each r In rows
                ys(r) = y : y += RowH(r) * s
            Next
            Dim xs As New Dictionary(Of Integer, Single)
            Dim x As Single = x0
            For Each c In cols
                xs(c) = x : x += mCols(c).Width * s
            Next
            Dim st As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(0, 0)
            For Each r In rows
                For Each c In cols
                    Dim m As Integer() = FindMerge(r, c)
                    Dim rr As Integer = r, cc As Integer = c
                    Dim rc As RectangleF
                    If m IsNot Nothing Then
                        If (r <> m(0) AndAlso rows.Contains(m(0))) OrElse (c <> m(1) AndAlso cols.Contains(m(1))) Then Continue For
                        rr = m(0) : cc = m(1)
                        Dim w As Single = 0, h As Single = 0
                        For Each c2 In cols
                            If c2 >= c AndAlso c2 <= m(3) Then w += mCols(c2).Width * s
                        Next
                        For Each r2 In rows
                            If r2 >= r AndAlso r2 <= m(2) Then h += RowH(r2) * s
                        Next
                        rc = New RectangleF(xs(c), ys(r), w, h)
                    Else
                        rc = New RectangleF(xs(c), ys(r), mCols(c).Width * s, RowH(r) * s)
                    End If
                    If rc.Height <= 0 Then Continue For
                    PrintCell(g, rr, cc, rc, s)
                Next
            Next
            g.Restore(st)
        End Sub

        Private Sub PrintCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal rc As RectangleF, ByVal s As Single)
            Dim d As FlexCellData = GetCD(r, c, False)
            If d IsNot Nothing AndAlso Not d.BackColor.IsEmpty AndAlso d.BackColor.ToArgb() <> Color.White.ToArgb() Then
                Using b As New SolidBrush(d.BackColor)
                    g.FillRectangle(b, rc)
                End Using
            End If
            Dim t As String = DisplayText(r, c)
            If t <> "" Then
                Dim f As Font = CellFont(r, c)
                Using pf As New Font(f.FontFamily, Math.Max(1.0F, f.SizeInPoints * s * 96.0F / 100.0F), f.Style, GraphicsUnit.Point)
                    Dim dv As Double
                    Using sf As StringFormat = MakeFormat(CellAlign(r, c), d IsNot Nothing AndAlso d.Wrap = 1, Double.TryParse(t, dv), r < mFixedRows OrElse c < mFixedCols)
                        Using b As New SolidBrush(If(d IsNot Nothing AndAlso Not d.ForeColor.IsEmpty, d.ForeColor, Color.Black))
                            g.DrawString(t, pf, b, RectangleF.Inflate(rc, -2 * s, 0), sf)
                        End Using
                    End Using
                End Using
            End If
            If d IsNot Nothing Then
                If d.BL > 0 Then g.DrawLine(If(d.BL > 1, New Pen(Color.Black, 2), Pens.Black), rc.Left, rc.Top, rc.Left, rc.Bottom)
                If d.BT > 0 Then g.DrawLine(If(d.BT > 1, New Pen(Color.Black, 2), Pens.Black), rc.Left, rc.Top, rc.Right, rc.Top)
                If d.BR > 0 Then g.DrawLine(If(d.BR > 1, New Pen(Color.Black, 2), Pens.Black), rc.Right, rc.Top, rc.Right, rc.Bottom)
                If d.BB > 0 Then g.DrawLine(If(d.BB > 1, New Pen(Color.Black, 2), Pens.Black), rc.Left, rc.Bottom, rc.Right, rc.Bottom)
            End If
        End Sub

        Public Sub Print()
            ' No printer installed: the pages are drawn as the preview draws them, and printing ends there.
            If Global.System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                For Each im In PageImages()
                    im.Dispose()
                Next
                Return
            End If
            MakeDocument().Print()
        End Sub

        Public Sub PrintPreview()
            PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
        End Sub

        Public Sub PrintPreview(ByVal ShowPrintButton As Boolean, ByVal ShowPageSetupButton As Boolean, ByVal ShowZoomButton As Boolean, ByVal Zoom As Single, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
            Dim dlg As Form
            If Global.System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                Dim pd As New PrintPreviewDialog
                pd.Document = MakeDocument()
                If Zoom > 0 Then pd.PrintPreviewControl.Zoom = Zoom
                dlg = pd
            Else
                ' No printer installed: the pages are drawn to images and shown in a plain window.
                dlg = New Form With {.Text = "打印预览", .Width = 900, .Height = 700, .StartPosition = FormStartPosition.CenterScreen}
                Dim fp As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
                dlg.Controls.Add(fp)
                For Each im In PageImages()
                    fp.Controls.Add(New PictureBox With {.Image = im, .Size = im.Size, .BackColor = Color.White})
                Next
            End If
            If Width > 0 AndAlso Height > 0 Then dlg.StartPosition = FormStartPosition.Manual : dlg.Bounds = New Rectangle(Left, Top, Width, Height)
            Using dlg
                dlg.ShowDialog()
            End Using
        End Sub

        ' The printed pages drawn as images, one pixel per 1/100 inch.
        Friend Function PageImages() As List(Of Bitmap)
            EndEdit(True)
            Dim titles As List(Of Integer) = Nothing
            Dim pages As List(Of List(Of Integer)) = Paginate(titles)
            Dim pw, ph As Single, area As RectangleF
            PageBox(pw, ph, area)
            Dim l As New List(Of Bitmap)
            For i = 0 To pages.Count - 1
                Dim bm As New Bitmap(CInt(pw), CInt(ph))
                Using g As Graphics = Graphics.FromImage(bm)
                    g.Clear(Color.White)
                    g.PageUnit = GraphicsUnit.Pixel
                    DrawPage(g, pages, titles, i)
                End Using
                l.Add(bm)
            Next
            Return l
        End Function

        Public Sub ShowPageSetupDialog()
            Dim ps As New Global.System.Drawing.Printing.PageSettings
            Dim k As Single = 100.0F / 2.54F
            ps.Landscape = mPage.Landscape
            ps.PaperSize = mPage.PaperSize
            ps.Margins = New Global.System.Drawing.Printing.Margins(CInt(mPage.LeftMargin * k), CInt(mPage.RightMargin * k), CInt(mPage.TopMargin * k), CInt(mPage.BottomMargin * k))
            Using dlg As New PageSetupDialog
                dlg.PageSettings = ps
                dlg.EnableMetric = True
                If dlg.ShowDialog() = DialogResult.OK Then
                    mPage.Landscape = ps.Landscape
                    mPage.PaperSize = ps.PaperSize
                    mPage.LeftMargin = ps.Margins.Left / k : mPage.RightMargin = ps.Margins.Right / k
                    mPage.TopMargin = ps.Margins.Top / k : mPage.BottomMargin = ps.Margins.Bottom / k
                End If
            End Using
        End Sub

        ' ---------- Excel (NPOI) ----------
        Public Sub ExportToExcel(ByVal FileName As String, Optional ByVal ExportFixedRows As Boolean = False, Optional ByVal ExportFixedCols As Boolean = False)
            EndEdit(True)
            If FileName = "" Then
                Using dlg As New SaveFileDialog
                    dlg.Filter = "Excel 文件|*.xls;*.xlsx"
                    If dlg.ShowDialog() <> DialogResult.OK Then Return
                    FileName = dlg.FileName
                End Using
            End If
            Dim wb As NPOI.SS.UserModel.IWorkbook
            If FileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then wb = New NPOI.XSSF.UserModel.XSSFWorkbook() Else wb = New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim sh As NPOI.SS.UserModel.ISheet = wb.CreateSheet("Sheet1")
            Dim rows As New List(Of Integer), cols As New List(Of Integer)
            For Each r In PrintRows()
                rows.Add(r)
            Next
            For Each c In PrintCols()
                If c >= mFixedCols OrElse ExportFixedCols Then cols.Add(c)
            Next
            Dim styles As New Dictionary(Of String, NPOI.SS.UserModel.ICellStyle)
            For i = 0 To rows.Count - 1
                Dim r As Integer = rows(i)
                Dim xr As NPOI.SS.UserModel.IRow = sh.CreateRow(i)
                xr.HeightInPoints = RowH(r) * 0.75F
                For j = 0 To cols.Count - 1
                    Dim c As Integer = cols(j)
                    Dim xc As NPOI.SS.UserModel.ICell = xr.CreateCell(j)
                    Dim t As String = GetText(r, c)
                    Dim v As Double
                    If t <> "" AndAlso Double.TryParse(t, Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture, v) AndAlso Not (t.Length > 1 AndAlso t.StartsWith("0") AndAlso Not t.StartsWith("0.")) Then
                        xc.SetCellValue(v)
                    Else
                        xc.SetCellValue(t)
                    End If
                    Dim d As FlexCellData = GetCD(r, c, False)
                    Dim al As AlignmentEnum = CellAlign(r, c)
                    Dim f As Font = CellFont(r, c)
                    Dim key As String = CInt(al) & "|" & f.Name & "|" & f.Size & "|" & f.Bold & "|" & (d IsNot Nothing AndAlso d.Wrap = 1) & "|" & If(d Is Nothing, "", d.BL & d.BT & d.BR & d.BB)
                    Dim cs As NPOI.SS.UserModel.ICellStyle = Nothing
                    If Not styles.TryGetValue(key, cs) Then
                        cs = wb.CreateCellStyle()
                        Dim xf As NPOI.SS.UserModel.IFont = wb.CreateFont()
                        xf.FontName = f.Name : xf.FontHeightInPoints = f.SizeInPoints : xf.IsBold = f.Bold
                        cs.SetFont(xf)
                        cs.WrapText = d IsNot Nothing AndAlso d.Wrap = 1
                        If al <> AlignmentEnum.General Then
                            Dim h As Integer = (al - 1) \ 3, vv As Integer = (al - 1) Mod 3
                            cs.Alignment = If(h = 0, NPOI.SS.UserModel.HorizontalAlignment.Left, If(h = 1, NPOI.SS.UserModel.HorizontalAlignment.Center, NPOI.SS.UserModel.HorizontalAlignment.Right))
                            cs.VerticalAlignment = If(vv = 0, NPOI.SS.UserModel.VerticalAlignment.Top, If(vv = 1, NPOI.SS.UserModel.VerticalAlignment.Center, NPOI.SS.UserModel.VerticalAlignment.Bottom))
                        Else
                            cs.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
                        End If
                        If d IsNot Nothing Then
                            cs.BorderLeft = XBorder(d.BL) : cs.BorderTop = XBorder(d.BT) : cs.BorderRight = XBorder(d.BR) : cs.BorderBottom = XBorder(d.BB)
                        End If
                        styles(key) = cs
                    End If
                    xc.CellStyle = cs
                Next
            Next
            For j = 0 To cols.Count - 1
                sh.SetColumnWidth(j, Math.Min(255 * 256, CInt(mCols(cols(j)).Width * 256 / 7)))
            Next
            For Each m In mMerges
                Dim a As Integer = rows.IndexOf(m(0)), b As Integer = rows.IndexOf(m(2)), cc1 As Integer = cols.IndexOf(m(1)), cc2 As Integer = cols.IndexOf(m(3))
                If a >= 0 AndAlso b >= 0 AndAlso cc1 >= 0 AndAlso cc2 >= 0 AndAlso (b > a OrElse cc2 > cc1) Then sh.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(a, b, cc1, cc2))
            Next
            sh.PrintSetup.Landscape = mPage.Landscape
            If mBreaks IsNot Nothing Then
                For Each br In mBreaks.mList
                    Dim a As Integer = rows.IndexOf(br)
                    If a > 0 Then sh.SetRowBreak(a - 1)
                Next
            End If
            Using fs As New Global.System.IO.FileStream(FileName, Global.System.IO.FileMode.Create, Global.System.IO.FileAccess.Write)
                wb.Write(fs)
            End Using
        End Sub

        Private Shared Function XBorder(ByVal st As Integer) As NPOI.SS.UserModel.BorderStyle
            If st >= 2 Then Return NPOI.SS.UserModel.BorderStyle.Medium
            If st = 1 Then Return NPOI.SS.UserModel.BorderStyle.Thin
            Return NPOI.SS.UserModel.BorderStyle.None
        End Function

        ' ---------- PDF ----------
        ' A small PDF writer: the printed pages' cells as text in the Adobe Song font (STSong-Light, UniGB-UCS2-H,
        ' not embedded) with cell borders, laid out as the printout is.
        Public Sub ExportToPDF(ByVal FileName As String)
            EndEdit(True)
            Dim titles As List(Of Integer) = Nothing
            Dim pages As List(Of List(Of Integer)) = Paginate(titles)
            Dim pw, ph As Single, area As RectangleF
            PageBox(pw, ph, area)
            Dim cols As List(Of Integer) = PrintCols()
            Dim s As Single = PageScale(cols, area)
            Dim inv As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.InvariantCulture
            Dim P = Function(v As Single) (v * 0.72F).ToString("0.##", inv)
            Dim contents As New List(Of String)
            For pi = 0 To pages.Count - 1
                Dim sb As New System.Text.StringBuilder
                sb.Append("0.5 w" & vbLf)
                Dim rows As New List(Of Integer)(titles)
                rows.AddRange(pages(pi))
                Dim y As Single = area.Y
                Dim ys As New Dictionary(Of Integer, Single)
                For Each r In rows
                    ys(r) = y : y += RowH(r) * s
                Next
                Dim x As Single = area.X
                Dim xs As New Dictionary(Of Integer, Single)
                For Each c In cols
                    xs(c) = x : x += mCols(c).Width * s
                Next
                For Each r In rows
                    For Each c In cols
                        Dim m As Integer() = FindMerge(r, c)
                        Dim rr As Integer = r, cc As Integer = c
                        Dim w As Single = mCols(c).Width * s, h As Single = RowH(r) * s
                        If m IsNot Nothing Then
                            If (r <> m(0) AndAlso rows.Contains(m(0))) OrElse (c <> m(1) AndAlso cols.Contains(m(1))) Then Continue For
                            rr = m(0) : cc = m(1) : w = 0 : h = 0
                            For Each c2 In cols
                                If c2 >= c AndAlso c2 <= m(3) Then w += mCols(c2).Width * s
                            Next
                            For Each r2 In rows
                                If r2 >= r AndAlso r2 <= m(2) Then h += RowH(r2) * s
                            Next
                        End If
                        If h <= 0 Then Continue For
                        Dim left As Single = xs(c), top As Single = ys(r)
                        Dim d As FlexCellData = GetCD(rr, cc, False)
                        If d IsNot Nothing AndAlso (d.BL Or d.BT Or d.BR Or d.BB) <> 0 Then
                            If d.BL > 0 Then sb.Append(P(left) & " " & P(ph - top) & " m " & P(left) & " " & P(ph - top - h) & " l S" & vbLf)
                            If d.BT > 0 Then sb.Append(P(left) & " " & P(ph - top) & " m " & P(left + w) & " " & P(ph - top) & " l S" & vbLf)
                            If d.BR > 0 Then sb.Append(P(left + w) & " " & P(ph - top) & " m " & P(left + w) & " " & P(ph - top - h) & " l S" & vbLf)
                            If d.BB > 0 Then sb.Append(P(left) & " " & P(ph - top - h) & " m " & P(left + w) & " " & P(ph - top - h) & " l S" & vbLf)
                        End If
                        Dim t As String = DisplayText(rr, cc)
                        If t = "" Then Continue For
                        Dim fsz As Single = CellFont(rr, cc).SizeInPoints * s * 96.0F / 100.0F
                        Dim tw As Single = 0
                        For Each ch As Char In t
                            tw += If(AscW(ch) > 255, fsz, fsz * 0.5F)
                        Next
                        Dim al As AlignmentEnum = CellAlign(rr, cc)
                        Dim dv As Double
                        Dim hz As Integer = If(al = AlignmentEnum.General, If(rr < mFixedRows, 1, If(Double.TryParse(t, dv), 2, 0)), (al - 1) \ 3)
                        Dim tx As Single = left * 0.72F + 2
                        If hz = 1 Then tx = (left + w / 2) * 0.72F - tw / 2
                        If hz = 2 Then tx = (left + w) * 0.72F - tw - 2
                        Dim ty As Single = (ph - top - h / 2) * 0.72F - fsz * 0.35F
                        Dim hex As New System.Text.StringBuilder
                        For Each ch As Char In t
                            hex.Append(AscW(ch).ToString("X4"))
                        Next
                        sb.Append("BT /F1 " & fsz.ToString("0.##", inv) & " Tf " & tx.ToString("0.##", inv) & " " & ty.ToString("0.##", inv) & " Td <" & hex.ToString() & "> Tj ET" & vbLf)
                    Next
                Next
                contents.Add(sb.ToString())
            Next
            ' objects: 1 catalog, 2 pages, 3 font, 4 descendant font, 5 descriptor, then page/content pairs
            Dim objs As New List(Of String)
            Dim kids As New System.Text.StringBuilder
            For i = 0 To contents.Count - 1
                kids.Append((6 + i * 2).ToString() & " 0 R ")
            Next
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objs.Add("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & contents.Count & " >>")
            objs.Add("<< /Type /Font /Subtype /Type0 /BaseFont /STSong-Light /Encoding /UniGB-UCS2-H /DescendantFonts [4 0 R] >>")
            objs.Add("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /STSong-Light /CIDSystemInfo << /Registry (Adobe) /Ordering (GB1) /Supplement 2 >> /FontDescriptor 5 0 R /DW 1000 >>")
            objs.Add("<< /Type /FontDescriptor /FontName /STSong-Light /Flags 6 /FontBBox [-25 -254 1000 880] /ItalicAngle 0 /Ascent 880 /Descent -120 /CapHeight 880 /StemV 93 >>")
            For i = 0 To contents.Count - 1
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & P(pw) & " " & P(ph) & "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (7 + i * 2) & " 0 R >>")
                objs.Add("<< /Length " & System.Text.Encoding.ASCII.GetByteCount(contents(i)) & " >>" & vbLf & "stream" & vbLf & contents(i) & "endstream")
            Next
            Using ms As New Global.System.IO.MemoryStream
                Dim enc As System.Text.Encoding = System.Text.Encoding.ASCII
                Dim wr = Sub(str As String)
                             Dim b As Byte() = enc.GetBytes(str)
                             ms.Write(b, 0, b.Length)
                         End Sub
                wr("%PDF-1.4" & vbLf)
                Dim offs As New List(Of Long)
                For i = 0 To objs.Count - 1
                    offs.Add(ms.Position)
                    wr((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
                Next
                Dim xref As Long = ms.Position
                wr("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o In offs
                    wr(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                wr("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                Global.System.IO.File.WriteAllBytes(FileName, ms.ToArray())
            End Using
        End Sub
    End Class
End Namespace
