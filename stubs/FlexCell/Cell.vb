' Stand-in for the FlexCell grid control's objects (Cell, Range, Selection, Row, Column, combo lists, images, page breaks, page setup).
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic

Namespace Global.FlexCell
    Public Class Cell
        Private ReadOnly mGrid As Grid
        Private ReadOnly mRow, mCol As Integer

        Friend Sub New(ByVal g As Grid, ByVal r As Integer, ByVal c As Integer)
            mGrid = g : mRow = r : mCol = c
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return mRow
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return mCol
            End Get
        End Property

        Private Function CD() As FlexCellData
            Dim d As FlexCellData = mGrid.GetCD(mRow, mCol, True)
            If d Is Nothing Then d = New FlexCellData
            Return d
        End Function

        Public Property Text As String
            Get
                Return mGrid.GetText(mRow, mCol)
            End Get
            Set(ByVal value As String)
                mGrid.SetText(mRow, mCol, value, True)
            End Set
        End Property

        Public Property Tag As String
            Get
                Dim d As FlexCellData = mGrid.GetCD(mRow, mCol, False)
                If d Is Nothing Then Return ""
                Return d.Tag
            End Get
            Set(ByVal value As String)
                CD().Tag = If(value, "")
            End Set
        End Property

        Public ReadOnly Property DoubleValue As Double
            Get
                Dim v As Double
                Dim t As String = Text.Trim()
                If Double.TryParse(t, Global.System.Globalization.NumberStyles.Any, Global.System.Globalization.CultureInfo.InvariantCulture, v) Then Return v
                If Double.TryParse(t, v) Then Return v
                ' A rate the code writes with "%" (分年投资's 投资比例) reads as a fraction, as in a spreadsheet.
                If t.EndsWith("%") AndAlso Double.TryParse(t.TrimEnd("%"c), Global.System.Globalization.NumberStyles.Any, Global.System.Globalization.CultureInfo.InvariantCulture, v) Then Return v / 100
                Return 0
            End Get
        End Property

        Public ReadOnly Property IntegerValue As Integer
            Get
                Return CInt(Math.Round(DoubleValue))
            End Get
        End Property

        Public Property Locked As Boolean
            Get
                Return mGrid.IsLockedCell(mRow, mCol)
            End Get
            Set(ByVal value As Boolean)
                CD().Locked = If(value, 1, 0)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return mGrid.CellFont(mRow, mCol)
            End Get
            Set(ByVal value As Font)
                CD().Font = value : mGrid.Changed()
            End Set
        End Property

        Public Property FontBold As Boolean
            Get
                Return Font.Bold
            End Get
            Set(ByVal value As Boolean)
                Range.SetStyle(mGrid, mRow, mCol, FontStyle.Bold, value)
            End Set
        End Property

        Public Property FontName As String
            Get
                Return Font.Name
            End Get
            Set(ByVal value As String)
                Font = New Font(value, Font.Size, Font.Style)
            End Set
        End Property

        Public Property FontSize As Single
            Get
                Return Font.Size
            End Get
            Set(ByVal value As Single)
                If value > 0 Then Font = New Font(Font.FontFamily, value, Font.Style)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Dim d As FlexCellData = mGrid.GetCD(mRow, mCol, False)
                If d Is Nothing OrElse d.ForeColor.IsEmpty Then Return mGrid.ForeColor
                Return d.ForeColor
            End Get
            Set(ByVal value As Color)
                CD().ForeColor = value : mGrid.Changed()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Dim d As FlexCellData = mGrid.GetCD(mRow, mCol, False)
                If d Is Nothing OrElse d.BackColor.IsEmpty Then Return mGrid.BackColor
                Return d.BackColor
            End Get
            Set(ByVal value As Color)
                CD().BackColor = value : mGrid.Changed()
            End Set
        End Property

        Public Sub ClearBackColor()
            CD().BackColor = Color.Empty : mGrid.Changed()
        End Sub

        Public Property Alignment As AlignmentEnum
            Get
                Return mGrid.CellAlign(mRow, mCol)
            End Get
            Set(ByVal value As AlignmentEnum)
                CD().Align = value : mGrid.Changed()
            End Set
        End Property

        Public Property WrapText As Boolean
            Get
                Return mGrid.CellWrap(mRow, mCol)
            End Get
            Set(ByVal value As Boolean)
                CD().Wrap = If(value, 1, 0) : mGrid.Changed()
            End Set
        End Property

        Public Property CellType As CellTypeEnum
            Get
                Return mGrid.CellTypeOf(mRow, mCol)
            End Get
            Set(ByVal value As CellTypeEnum)
                CD().CellType = value : mGrid.Changed()
            End Set
        End Property

        Public ReadOnly Property Bounds As Rectangle
            Get
                Return mGrid.CellRect(mRow, mCol)
            End Get
        End Property

        Public Sub SetFocus()
            mGrid.MoveTo(mRow, mCol, False)
        End Sub

        Public Sub SetImage(ByVal ImageKey As String)
            CD().ImageKey = ImageKey : mGrid.Changed()
        End Sub

        Public Sub PasteData()
            mGrid.Range(mRow, mCol, mRow, mCol).PasteData()
        End Sub
    End Class

    Public Class Range
        Protected ReadOnly mGrid As Grid
        Protected r1, c1, r2, c2 As Integer
        Private Shared sCopy As FlexCellData(,)
        Private Shared sCopyText As String

        Friend Sub New(ByVal g As Grid, ByVal FirstRow As Integer, ByVal FirstCol As Integer, ByVal LastRow As Integer, ByVal LastCol As Integer)
            mGrid = g
            r1 = Math.Max(0, Math.Min(FirstRow, LastRow)) : r2 = Math.Min(g.Rows - 1, Math.Max(FirstRow, LastRow))
            c1 = Math.Max(0, Math.Min(FirstCol, LastCol)) : c2 = Math.Min(g.Cols - 1, Math.Max(FirstCol, LastCol))
        End Sub

        Public ReadOnly Property FirstRow As Integer
            Get
                Return r1
            End Get
        End Property
        Public ReadOnly Property LastRow As Integer
            Get
                Return r2
            End Get
        End Property
        Public ReadOnly Property FirstCol As Integer
            Get
                Return c1
            End Get
        End Property
        Public ReadOnly Property LastCol As Integer
            Get
                Return c2
            End Get
        End Property

        Private Sub Each1(ByVal a As Action(Of FlexCellData))
            For r = r1 To r2
                For c = c1 To c2
                    a(mGrid.GetCD(r, c, True))
                Next
            Next
            mGrid.Changed()
        End Sub

        Friend Shared Sub SetStyle(ByVal g As Grid, ByVal r As Integer, ByVal c As Integer, ByVal st As FontStyle, ByVal bOn As Boolean)
            Dim d As FlexCellData = g.GetCD(r, c, True)
            If d Is Nothing Then Return
            Dim f As Font = g.CellFont(r, c)
            Dim ns As FontStyle = If(bOn, f.Style Or st, f.Style And Not st)
            If ns <> f.Style OrElse d.Font Is Nothing Then d.Font = New Font(f, ns)
            g.Changed()
        End Sub

        Private Sub Style(ByVal st As FontStyle, ByVal bOn As Boolean)
            For r = r1 To r2
                For c = c1 To c2
                    SetStyle(mGrid, r, c, st, bOn)
                Next
            Next
        End Sub

        Public WriteOnly Property FontBold As Boolean
            Set(ByVal value As Boolean)
                Style(FontStyle.Bold, value)
            End Set
        End Property
        Public WriteOnly Property FontItalic As Boolean
            Set(ByVal value As Boolean)
                Style(FontStyle.Italic, value)
            End Set
        End Property
        Public WriteOnly Property FontUnderline As Boolean
            Set(ByVal value As Boolean)
                Style(FontStyle.Underline, value)
            End Set
        End Property
        Public WriteOnly Property FontSize As Single
            Set(ByVal value As Single)
                If value <= 0 Then Return
                For r = r1 To r2
                    For c = c1 To c2
                        Dim f As Font = mGrid.CellFont(r, c)
                        Dim d As FlexCellData = mGrid.GetCD(r, c, True)
                        If d IsNot Nothing Then d.Font = New Font(f.FontFamily, value, f.Style)
                    Next
                Next
                mGrid.Changed()
            End Set
        End Property
        Public WriteOnly Property FontName As String
            Set(ByVal value As String)
                For r = r1 To r2
                    For c = c1 To c2
                        Dim f As Font = mGrid.CellFont(r, c)
                        Dim d As FlexCellData = mGrid.GetCD(r, c, True)
                        If d IsNot Nothing Then d.Font = New Font(value, f.Size, f.Style)
                    Next
                Next
                mGrid.Changed()
            End Set
        End Property
        Public WriteOnly Property ForeColor As Color
            Set(ByVal value As Color)
                Each1(Sub(d) d.ForeColor = value)
            End Set
        End Property
        Public WriteOnly Property BackColor As Color
            Set(ByVal value As Color)
                Each1(Sub(d) d.BackColor = value)
            End Set
        End Property
        Public Sub ClearBackColor()
            Each1(Sub(d) d.BackColor = Color.Empty)
        End Sub
        Public WriteOnly Property Alignment As AlignmentEnum
            Set(ByVal value As AlignmentEnum)
                Each1(Sub(d) d.Align = value)
            End Set
        End Property
        Public WriteOnly Property WrapText As Boolean
            Set(ByVal value As Boolean)
                Each1(Sub(d) d.Wrap = If(value, 1, 0))
            End Set
        End Property
        Public WriteOnly Property Locked As Boolean
            Set(ByVal value As Boolean)
                Each1(Sub(d) d.Locked = If(value, 1, 0))
            End Set
        End Property

        ' Edge flags: 1 left, 2 right, 4 top, 8 bottom, 64 inner vertical, 128 inner horizontal.
        Public WriteOnly Property Borders(ByVal Edge As EdgeEnum) As LineStyleEnum
            Set(ByVal value As LineStyleEnum)
                Dim e As Integer = Edge
                For r = r1 To r2
                    For c = c1 To c2
                        Dim d As FlexCellData = mGrid.GetCD(r, c, True)
                        If d Is Nothing Then Continue For
                        If (e And 1) <> 0 AndAlso c = c1 Then d.BL = value
                        If (e And 2) <> 0 AndAlso c = c2 Then d.BR = value
                        If (e And 4) <> 0 AndAlso r = r1 Then d.BT = value
                        If (e And 8) <> 0 AndAlso r = r2 Then d.BB = value
                        If (e And 64) <> 0 AndAlso c < c2 Then d.BR = value
                        If (e And 128) <> 0 AndAlso r < r2 Then d.BB = value
                    Next
                Next
                mGrid.Changed()
            End Set
        End Property

        Public Sub Merge()
            mGrid.Merge(r1, c1, r2, c2, True)
        End Sub

        Public Property MergeCells As Boolean
            Get
                Dim m As Integer() = mGrid.FindMerge(r1, c1)
                Return m IsNot Nothing AndAlso m(0) = r1 AndAlso m(1) = c1 AndAlso m(2) = r2 AndAlso m(3) = c2
            End Get
            Set(ByVal value As Boolean)
                mGrid.Merge(r1, c1, r2, c2, value)
            End Set
        End Property

        Public Sub ClearText()
            For r = r1 To r2
                For c = c1 To c2
                    mGrid.SetText(r, c, "", False)
                Next
            Next
            mGrid.Changed()
        End Sub

        Public Sub ClearAll()
            For r = r1 To r2
                For c = c1 To c2
                    If r >= 0 AndAlso r < mGrid.Rows AndAlso mGrid.mRows(r).Cells IsNot Nothing AndAlso c < mGrid.mRows(r).Cells.Length Then mGrid.mRows(r).Cells(c) = Nothing
                Next
            Next
            mGrid.Merge(r1, c1, r2, c2, False)
        End Sub

        Public Sub SelectCells()
            ' A range in the fixed column alone (the row headers) selects its whole rows, as a click on them does.
            If c2 < mGrid.FixedCols AndAlso mGrid.Cols > mGrid.FixedCols Then mGrid.SetSel(r1, mGrid.FixedCols, r2, mGrid.Cols - 1, r1, mGrid.FixedCols) : mGrid.EnsureVisible(r1, mGrid.FixedCols) : Return
            mGrid.SetSel(r1, c1, r2, c2, r1, c1)
            mGrid.EnsureVisible(r1, c1)
        End Sub

        ' Copies the cells (text and format) to the grid clipboard and their text to the Windows clipboard.
        Public Sub CopyData()
            If r2 < r1 OrElse c2 < c1 Then Return
            Dim a(r2 - r1, c2 - c1) As FlexCellData
            Dim sb As New System.Text.StringBuilder
            For r = r1 To r2
                For c = c1 To c2
                    Dim d As FlexCellData = mGrid.GetCD(r, c, False)
                    If d IsNot Nothing Then a(r - r1, c - c1) = d.Clone()
                    If c > c1 Then sb.Append(ControlChars.Tab)
                    sb.Append(mGrid.GetText(r, c))
                Next
                If r < r2 Then sb.Append(ControlChars.CrLf)
            Next
            sCopy = a : sCopyText = sb.ToString()
            Try
                Clipboard.SetText(If(sCopyText = "", " ", sCopyText))
            Catch
            End Try
        End Sub

        ' Pastes the grid clipboard (or the Windows clipboard's text when something else was copied there) from the
        ' range's first cell, skipping locked cells.
        Public Sub PasteData()
            Dim t As String = Nothing
            Try
                If Clipboard.ContainsText() Then t = Clipboard.GetText()
            Catch
            End Try
            If sCopy IsNot Nothing AndAlso (t Is Nothing OrElse t = sCopyText OrElse (sCopyText = "" AndAlso t = " ")) Then
                For i = 0 To sCopy.GetLength(0) - 1
                    For j = 0 To sCopy.GetLength(1) - 1
                        Dim r As Integer = r1 + i, c As Integer = c1 + j
                        If r >= mGrid.Rows OrElse c >= mGrid.Cols Then Continue For
                        Dim d As FlexCellData = sCopy(i, j)
                        Dim old As String = mGrid.GetText(r, c)
                        Dim nd As FlexCellData = If(d Is Nothing, New FlexCellData, d.Clone())
                        If mGrid.mRows(r).Cells Is Nothing OrElse mGrid.mRows(r).Cells.Length <= c Then mGrid.GetCD(r, c, True)
                        mGrid.mRows(r).Cells(c) = nd
                        If nd.Text <> old Then
                            nd.Text = old
                            mGrid.SetText(r, c, If(d Is Nothing, "", d.Text), True)
                        End If
                    Next
                Next
            ElseIf t IsNot Nothing Then
                Dim lines() As String = t.Replace(ControlChars.CrLf, ControlChars.Lf).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
                For i = 0 To lines.Length - 1
                    Dim f() As String = lines(i).Split(ControlChars.Tab)
                    For j = 0 To f.Length - 1
                        Dim r As Integer = r1 + i, c As Integer = c1 + j
                        If r < mGrid.Rows AndAlso c < mGrid.Cols AndAlso Not mGrid.IsLockedCell(r, c) Then mGrid.SetText(r, c, f(j), True)
                    Next
                Next
            End If
            mGrid.Changed()
        End Sub

        Public Sub DeleteByRow()
            mGrid.RemoveRows(r1, r2 - r1 + 1)
        End Sub

        Public Sub DeleteByCol()
            mGrid.RemoveCols(c1, c2 - c1 + 1)
        End Sub

        Public Sub InsertRows()
            mGrid.InsertRow(r1, r2 - r1 + 1)
        End Sub

        Public Sub InsertCols()
            mGrid.InsertCol(c1, c2 - c1 + 1)
        End Sub
    End Class

    Public Class Selection
        Inherits Range
        Friend Sub New(ByVal g As Grid, ByVal FirstRow As Integer, ByVal FirstCol As Integer, ByVal LastRow As Integer, ByVal LastCol As Integer)
            MyBase.New(g, FirstRow, FirstCol, LastRow, LastCol)
        End Sub
    End Class

    Public Class Row
        Private ReadOnly mGrid As Grid
        Private ReadOnly mIndex As Integer
        Friend Sub New(ByVal g As Grid, ByVal i As Integer)
            mGrid = g : mIndex = i
        End Sub
        Private Function RD() As FlexRowData
            If mIndex < 0 OrElse mIndex >= mGrid.Rows Then Return New FlexRowData
            Return mGrid.mRows(mIndex)
        End Function
        Public Property Visible As Boolean
            Get
                Return Not RD().Hidden
            End Get
            Set(ByVal value As Boolean)
                RD().Hidden = Not value : mGrid.Changed()
            End Set
        End Property
        Public Property Height As Integer
            Get
                If mIndex < 0 OrElse mIndex >= mGrid.Rows Then Return 0
                Return If(RD().Height < 0, mGrid.DefaultRowHeight, RD().Height)
            End Get
            Set(ByVal value As Integer)
                RD().Height = Math.Max(0, value) : mGrid.Changed()
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return RD().Locked
            End Get
            Set(ByVal value As Boolean)
                RD().Locked = value
            End Set
        End Property
        Public Property Position As Integer
            Get
                Return mIndex
            End Get
            Set(ByVal value As Integer)
                mGrid.MoveRow(mIndex, value)
            End Set
        End Property
        Public Sub Delete()
            mGrid.RemoveRows(mIndex, 1)
        End Sub
        ' Sets the row's height to fit its tallest cell (wrapped text measured within the column width).
        Public Sub AutoFit()
            If mIndex < 0 OrElse mIndex >= mGrid.Rows Then Return
            Dim h As Integer = mGrid.DefaultRowHeight
            Using bm As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bm)
                For c = 0 To mGrid.Cols - 1
                    Dim t As String = mGrid.GetText(mIndex, c)
                    If t = "" OrElse mGrid.ColW(c) = 0 Then Continue For
                    Dim m As Integer() = mGrid.FindMerge(mIndex, c)
                    Dim w As Integer = mGrid.ColW(c)
                    If m IsNot Nothing Then
                        If m(0) <> m(2) OrElse m(1) <> c Then Continue For
                        w = 0
                        For j = m(1) To m(3)
                            w += mGrid.ColW(j)
                        Next
                    End If
                    Dim sz As SizeF
                    If mGrid.CellWrap(mIndex, c) Then
                        sz = g.MeasureString(t, mGrid.CellFont(mIndex, c), Math.Max(1, w - 4))
                    Else
                        sz = g.MeasureString(t, mGrid.CellFont(mIndex, c))
                    End If
                    h = Math.Max(h, CInt(Math.Ceiling(sz.Height)) + 4)
                Next
            End Using
            RD().Height = h
            mGrid.Changed()
        End Sub
    End Class

    Public Class Column
        Private ReadOnly mGrid As Grid
        Private ReadOnly mIndex As Integer
        Friend Sub New(ByVal g As Grid, ByVal i As Integer)
            mGrid = g : mIndex = i
        End Sub
        Private Function CD() As FlexColData
            If mIndex < 0 OrElse mIndex >= mGrid.Cols Then Return New FlexColData
            Return mGrid.mCols(mIndex)
        End Function
        Public Property Visible As Boolean
            Get
                Return Not CD().Hidden
            End Get
            Set(ByVal value As Boolean)
                CD().Hidden = Not value : mGrid.Changed()
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return CD().Width
            End Get
            Set(ByVal value As Integer)
                CD().Width = Math.Max(0, value) : mGrid.Changed()
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return CD().Locked
            End Get
            Set(ByVal value As Boolean)
                CD().Locked = value
            End Set
        End Property
        Public Property Alignment As AlignmentEnum
            Get
                Return If(CD().Align < 0, AlignmentEnum.General, CType(CD().Align, AlignmentEnum))
            End Get
            Set(ByVal value As AlignmentEnum)
                CD().Align = value : mGrid.Changed()
            End Set
        End Property
        Public Property CellType As CellTypeEnum
            Get
                Return If(CD().CellType < 0, CellTypeEnum.TextBox, CType(CD().CellType, CellTypeEnum))
            End Get
            Set(ByVal value As CellTypeEnum)
                CD().CellType = value : mGrid.Changed()
            End Set
        End Property
        Public Sub Delete()
            mGrid.RemoveCols(mIndex, 1)
        End Sub
        Public Sub Sort(Optional ByVal Order As SortEnum = SortEnum.Ascending)
            mGrid.SortCol(mIndex, Order)
        End Sub
    End Class

    ' A combo list of the grid: ComboBox(n) for column n's combo cells; ComboBox(0) is filled by the program's
    ' ComboDropDown handler for the cell being dropped down.
    Public Class GridCombo
        Public ReadOnly Items As New ArrayList
        Public Property DropDownWidth As Integer
        Public Property Locked As Boolean
    End Class

    Public Class GridImages
        Private ReadOnly mList As New Dictionary(Of String, Image)
        Public Sub Add(ByVal FileName As String, ByVal Key As String)
            Using fs As New Global.System.IO.FileStream(FileName, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
                mList(Key) = New Bitmap(Image.FromStream(fs))
            End Using
        End Sub
        Friend Function Find(ByVal Key As String) As Image
            Dim im As Image = Nothing
            mList.TryGetValue(Key, im)
            Return im
        End Function
    End Class

    Public Class HPageBreak
        Public ReadOnly Location As Integer
        Friend Sub New(ByVal r As Integer)
            Location = r
        End Sub
    End Class

    ' Manual page breaks: a break at row r starts a new printed page with row r.
    Public Class HPageBreaks
        Friend ReadOnly mList As New List(Of Integer)
        Public Sub Add(ByVal Row As Integer)
            If Not mList.Contains(Row) Then mList.Add(Row) : mList.Sort()
        End Sub
        Public Sub Remove(ByVal Row As Integer)
            mList.Remove(Row)
        End Sub
        Public Function Count() As Integer
            Return mList.Count
        End Function
        Public Function Item(ByVal Index As Integer) As HPageBreak
            Return New HPageBreak(mList(Index - 1))
        End Function
        Friend Sub Shift(ByVal From As Integer, ByVal By As Integer)
            For i = 0 To mList.Count - 1
                If mList(i) >= From Then mList(i) += By
            Next
        End Sub
    End Class

    ' Page setup of the grid's printout; margins are in centimetres.
    Public Class PageSetup
        Public Property LeftHeader As String = ""
        Public Property CenterHeader As String = ""
        Public Property RightHeader As String = ""
        Public Property LeftFooter As String = ""
        Public Property CenterFooter As String = ""
        Public Property RightFooter As String = ""
        Public Property TopMargin As Single = 2.5F
        Public Property BottomMargin As Single = 2.5F
        Public Property LeftMargin As Single = 2.0F
        Public Property RightMargin As Single = 2.0F
        Public Property HeaderMargin As Single = 1.3F
        Public Property FooterMargin As Single = 1.3F
        Public Property Landscape As Boolean
        Public Property CenterHorizontally As Boolean
        Public Property CenterVertically As Boolean
        Public Property FirstPageNumber As Integer = 1
        Public Property PrintTitleRows As Integer
        Public Property Zoom As Single = 1.0F
        Public Property PrinterName As String = ""
        Public Property PaperSize As Global.System.Drawing.Printing.PaperSize = New Global.System.Drawing.Printing.PaperSize("A4", 827, 1169)
    End Class
End Namespace
