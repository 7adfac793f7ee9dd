' Stand-in for the FlexCell grid control (FlexCell.Grid), which no package serves: a working WinForms grid
' with only the members the program calls.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic

Namespace Global.FlexCell
    Friend Class FlexCellData
        Public Text As String = ""
        Public Tag As String = ""
        Public Font As Font
        Public ForeColor As Color = Color.Empty
        Public BackColor As Color = Color.Empty
        Public Align As Integer = -1
        Public Wrap As Integer = -1
        Public Locked As Integer = -1
        Public CellType As Integer = -1
        Public ImageKey As String
        Public BL, BT, BR, BB As Integer
        Public Function Clone() As FlexCellData
            Return DirectCast(MemberwiseClone(), FlexCellData)
        End Function
    End Class

    Friend Class FlexRowData
        Public Cells As FlexCellData()
        Public Height As Integer = -1
        Public Hidden As Boolean
        Public Locked As Boolean
    End Class

    Friend Class FlexColData
        Public Width As Integer = 75
        Public Hidden As Boolean
        Public Locked As Boolean
        Public Align As Integer = -1
        Public CellType As Integer = -1
    End Class

    Partial Public Class Grid
        Inherits System.Windows.Forms.Control

        Public Class CellChangeEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r : Col = c
            End Sub
        End Class
        Public Class CellChangingEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r : Col = c
            End Sub
        End Class
        Public Class LeaveCellEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r : Col = c
            End Sub
        End Class
        Public Class SelChangeEventArgs
            Inherits System.EventArgs
        End Class
        Public Class SetCellTextEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r : Col = c
            End Sub
        End Class
        Public Class ComboClickEventArgs
            Inherits System.EventArgs
        End Class
        Public Class ComboDropDownEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r : Col = c
            End Sub
        End Class
        Public Class ButtonClickEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r : Col = c
            End Sub
        End Class
        Public Class OwnerDrawCellEventArgs
            Inherits System.EventArgs
            Public ReadOnly Row, Col As Integer
            Public ReadOnly Graphics As Graphics
            Public ReadOnly Bounds As Rectangle
            Public Handled As Boolean
            Public Sub New(ByVal g As Graphics, ByVal rc As Rectangle, ByVal r As Integer, ByVal c As Integer)
                Graphics = g : Bounds = rc : Row = r : Col = c
            End Sub
        End Class
        Public Class ColWidthChangeEventArgs
            Inherits System.EventArgs
            Public ReadOnly Col As Integer
            Public Sub New(ByVal c As Integer)
                Col = c
            End Sub
        End Class

        Public Event CellChange(ByVal Sender As Object, ByVal e As CellChangeEventArgs)
        Public Event CellChanging(ByVal Sender As Object, ByVal e As CellChangingEventArgs)
        Public Event LeaveCell(ByVal Sender As Object, ByVal e As LeaveCellEventArgs)
        Public Event SelChange(ByVal Sender As Object, ByVal e As SelChangeEventArgs)
        Public Event SetCellText(ByVal Sender As Object, ByVal e As SetCellTextEventArgs)
        Public Event ComboClick(ByVal Sender As Object, ByVal e As ComboClickEventArgs)
        Public Event ComboDropDown(ByVal Sender As Object, ByVal e As ComboDropDownEventArgs)
        Public Event ButtonClick(ByVal Sender As Object, ByVal e As ButtonClickEventArgs)
        Public Event OwnerDrawCell(ByVal Sender As Object, ByVal e As OwnerDrawCellEventArgs)
        Public Event ColWidthChange(ByVal Sender As Object, ByVal e As ColWidthChangeEventArgs)
        Public Event Load(ByVal Sender As Object, ByVal e As System.EventArgs)

        Friend mRows As New List(Of FlexRowData)
        Friend mCols As New List(Of FlexColData)
        Friend mMerges As New List(Of Integer())
        Private mFixedRows As Integer = 1
        Private mFixedCols As Integer = 1
        Private mDefRowH As Integer = 18
        Private mRedraw As Boolean = True
        Private mDirty As Boolean = True
        Friend mActR, mActC, mSelR1, mSelC1, mSelR2, mSelC2 As Integer
        Private mAncR, mAncC As Integer
        Private mTop As Integer = 1
        Private mLeft As Integer = 1
        Private mFrozen As Integer
        Private mDefFont As Font
        Private mInChange As Integer
        Private mInSel As Integer
        Private mCombos As New Dictionary(Of Integer, GridCombo)
        Friend mImages As New GridImages
        Private mBreaks As HPageBreaks
        Private mPage As New PageSetup
        Private mLoaded As Boolean
        Private WithEvents mVS As New VScrollBar
        Private WithEvents mHS As New HScrollBar
        Private WithEvents mEdit As New TextBox
        Private WithEvents mCombo As New Global.System.Windows.Forms.ComboBox
        Private mEditing As Boolean
        Private mEditCtl As Control
        Private mEditR As Integer = -1
        Private mEditC As Integer = -1
        Private mEditOrig As String
        Private mSuppress As Boolean
        Private mKeyHandled As Boolean
        Private mDragSel As Boolean
        Private mResizeCol As Integer = -1
        Private mResizeX As Integer
        Friend mView As System.Data.DataView

        Public Property GridColor As Color = Color.FromArgb(192, 192, 192)
        Public Property BackColor1 As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorFixedSel As Color = Color.Empty
        Public Property BackColorSel As Color = Color.FromArgb(210, 225, 250)
        Public Property SelectionBorderColor As Color = Color.Black
        Public Property FixedRowColStyle As FixedRowColStyleEnum
        Public Property SelectionMode As SelectionModeEnum
        Public Property ExtendLastCol As Boolean
        Public Property DisplayRowNumber As Boolean
        Public Property DisplayFocusRect As Boolean = True
        Public Property DisplayRowArrow As Boolean
        Public Property ShowResizeTip As Boolean
        Public Property AllowUserSort As Boolean
        Public Property AllowUserResizing As ResizeEnum = ResizeEnum.Both
        Public Property ScrollBars As ScrollBarsEnum = ScrollBarsEnum.Both
        Public Property EnterKeyMoveTo As MoveToEnum
        Public Property DrawMode As DrawModeEnum
        Public Property CheckedImage As Image
        Public Property UncheckedImage As Image
        Public Property Locked As Boolean
        Public Property NullText As String = ""

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            MyBase.BackColor = Color.White
            mVS.Visible = False : mHS.Visible = False
            mEdit.Visible = False : mEdit.BorderStyle = BorderStyle.None
            mCombo.Visible = False
            Controls.Add(mVS) : Controls.Add(mHS) : Controls.Add(mEdit) : Controls.Add(mCombo)
            Cols = 5
            Rows = 10
            mCols(0).Width = 30
            mActR = 1 : mActC = 1 : mSelR1 = 1 : mSelC1 = 1 : mSelR2 = 1 : mSelC2 = 1 : mAncR = 1 : mAncC = 1
        End Sub

        ' ---------- size and content ----------
        Public Property Rows As Integer
            Get
                Return mRows.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                EndEdit(True)
                If value < mRows.Count Then
                    mRows.RemoveRange(value, mRows.Count - value)
                    mMerges.RemoveAll(Function(m) m(0) >= value)
                    For Each m In mMerges
                        If m(2) >= value Then m(2) = value - 1
                    Next
                Else
                    For i = mRows.Count To value - 1
                        mRows.Add(New FlexRowData)
                    Next
                End If
                ClampSel()
                Changed()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return mCols.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                EndEdit(True)
                If value < mCols.Count Then
                    mCols.RemoveRange(value, mCols.Count - value)
                    For Each rd In mRows
                        If rd.Cells IsNot Nothing AndAlso rd.Cells.Length > value Then ReDim Preserve rd.Cells(value - 1)
                    Next
                    mMerges.RemoveAll(Function(m) m(1) >= value)
                    For Each m In mMerges
                        If m(3) >= value Then m(3) = value - 1
                    Next
                Else
                    For i = mCols.Count To value - 1
                        mCols.Add(New FlexColData)
                    Next
                End If
                ClampSel()
                Changed()
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return mFixedRows
            End Get
            Set(ByVal value As Integer)
                mFixedRows = value : ClampSel() : Changed()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return mFixedCols
            End Get
            Set(ByVal value As Integer)
                mFixedCols = value : ClampSel() : Changed()
            End Set
        End Property

        Public Property DefaultRowHeight As Integer
            Get
                Return mDefRowH
            End Get
            Set(ByVal value As Integer)
                mDefRowH = value : Changed()
            End Set
        End Property

        Public Shadows Property DefaultFont As Font
            Get
                If mDefFont Is Nothing Then Return Font
                Return mDefFont
            End Get
            Set(ByVal value As Font)
                mDefFont = value : Changed()
            End Set
        End Property

        Public Property AutoRedraw As Boolean
            Get
                Return mRedraw
            End Get
            Set(ByVal value As Boolean)
                mRedraw = value
                If value Then mDirty = True : Invalidate()
            End Set
        End Property

        Public Overrides Sub Refresh()
            If mRedraw Then mDirty = True : MyBase.Refresh()
        End Sub

        Public Property TopRow As Integer
            Get
                Return mTop
            End Get
            Set(ByVal value As Integer)
                mTop = Math.Max(mFixedRows, Math.Min(value, mRows.Count - 1))
                Changed()
            End Set
        End Property

        Public Property LeftCol As Integer
            Get
                Return mLeft
            End Get
            Set(ByVal value As Integer)
                mLeft = Math.Max(mFixedCols + mFrozen, Math.Min(value, mCols.Count - 1))
                Changed()
            End Set
        End Property

        Public Property FrozenCols As Integer
            Get
                Return mFrozen
            End Get
            Set(ByVal value As Integer)
                mFrozen = value
                If mLeft < mFixedCols + mFrozen Then mLeft = mFixedCols + mFrozen
                Changed()
            End Set
        End Property

        Public Function Cell(ByVal Row As Integer, ByVal Col As Integer) As Global.FlexCell.Cell
            Return New Global.FlexCell.Cell(Me, Row, Col)
        End Function

        Public Function Range(ByVal FirstRow As Integer, ByVal FirstCol As Integer, ByVal LastRow As Integer, ByVal LastCol As Integer) As Global.FlexCell.Range
            Return New Global.FlexCell.Range(Me, FirstRow, FirstCol, LastRow, LastCol)
        End Function

        Public Function Row(ByVal Index As Integer) As Global.FlexCell.Row
            Return New Global.FlexCell.Row(Me, Index)
        End Function

        Public Function Column(ByVal Index As Integer) As Global.FlexCell.Column
            Return New Global.FlexCell.Column(Me, Index)
        End Function

        Public ReadOnly Property ActiveCell As Global.FlexCell.Cell
            Get
                Return New Global.FlexCell.Cell(Me, mActR, mActC)
            End Get
        End Property

        Public ReadOnly Property Selection As Global.FlexCell.Selection
            Get
                Return New Global.FlexCell.Selection(Me, Math.Min(mSelR1, mSelR2), Math.Min(mSelC1, mSelC2), Math.Max(mSelR1, mSelR2), Math.Max(mSelC1, mSelC2))
            End Get
        End Property

        Public Function ComboBox(ByVal Index As Integer) As GridCombo
            Dim cb As GridCombo = Nothing
            If Not mCombos.TryGetValue(Index, cb) Then cb = New GridCombo : mCombos(Index) = cb
            Return cb
        End Function

        Public ReadOnly Property Images As GridImages
            Get
                Return mImages
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return mPage
            End Get
        End Property

        Public ReadOnly Property HPageBreaks As HPageBreaks
            Get
                If mBreaks Is Nothing Then mBreaks = New HPageBreaks
                Return mBreaks
            End Get
        End Property

        Public Sub AddItem(Optional ByVal ItemString As String = "", Optional ByVal Redraw As Boolean = True)
            EndEdit(True)
            Dim rd As New FlexRowData
            mRows.Add(rd)
            If ItemString <> "" Then
                Dim a() As String = ItemString.Split(ControlChars.Tab)
                Dim r As Integer = mRows.Count - 1
                For i = 0 To a.Length - 1
                    If i + 1 >= mCols.Count Then Exit For
                    GetCD(r, i + 1, True).Text = a(i)
                Next
            End If
            If Redraw Then Changed() Else mDirty = True
        End Sub

        Public Sub RemoveItem(ByVal Index As Integer)
            RemoveRows(Index, 1)
        End Sub

        Public Sub InsertRow(ByVal Index As Integer, ByVal Count As Integer)
            EndEdit(True)
            If Index > mRows.Count Then Index = mRows.Count
            If Index < 0 Then Index = 0
            For i = 1 To Count
                mRows.Insert(Index, New FlexRowData)
            Next
            For Each m In mMerges
                If m(0) >= Index Then
                    m(0) += Count : m(2) += Count
                ElseIf m(2) >= Index Then
                    m(2) += Count
                End If
            Next
            If mBreaks IsNot Nothing Then mBreaks.Shift(Index, Count)
            Changed()
        End Sub

        Friend Sub RemoveRows(ByVal Index As Integer, ByVal Count As Integer)
            EndEdit(True)
            If Index < 0 OrElse Index >= mRows.Count Then Return
            Count = Math.Min(Count, mRows.Count - Index)
            mRows.RemoveRange(Index, Count)
            Dim last As Integer = Index + Count - 1
            mMerges.RemoveAll(Function(m) m(0) >= Index AndAlso m(2) <= last)
            For Each m In mMerges
                If m(0) > last Then
                    m(0) -= Count : m(2) -= Count
                ElseIf m(2) >= Index Then
                    m(2) = Math.Max(m(0), m(2) - Math.Min(Count, m(2) - Index + 1))
                End If
            Next
            If mBreaks IsNot Nothing Then mBreaks.Shift(Index + Count, -Count)
            ClampSel()
            Changed()
        End Sub

        Public Sub InsertCol(ByVal Index As Integer, ByVal Count As Integer)
            EndEdit(True)
            If Index > mCols.Count Then Index = mCols.Count
            If Index < 0 Then Index = 0
            For i = 1 To Count
                mCols.Insert(Index, New FlexColData)
            Next
            For Each rd In mRows
                If rd.Cells IsNot Nothing AndAlso rd.Cells.Length > Index Then
                    Dim l As New List(Of FlexCellData)(rd.Cells)
                    l.InsertRange(Index, New FlexCellData(Count - 1) {})
                    rd.Cells = l.ToArray()
                End If
            Next
            For Each m In mMerges
                If m(1) >= Index Then
                    m(1) += Count : m(3) += Count
                ElseIf m(3) >= Index Then
                    m(3) += Count
                End If
            Next
            Changed()
        End Sub

        Friend Sub RemoveCols(ByVal Index As Integer, ByVal Count As Integer)
            EndEdit(True)
            If Index < 0 OrElse Index >= mCols.Count Then Return
            Count = Math.Min(Count, mCols.Count - Index)
            mCols.RemoveRange(Index, Count)
            For Each rd In mRows
                If rd.Cells IsNot Nothing AndAlso rd.Cells.Length > Index Then
                    Dim l As New List(Of FlexCellData)(rd.Cells)
                    l.RemoveRange(Index, Math.Min(Count, l.Count - Index))
                    rd.Cells = l.ToArray()
                End If
            Next
            Dim last As Integer = Index + Count - 1
            mMerges.RemoveAll(Function(m) m(1) >= Index AndAlso m(3) <= last)
            For Each m In mMerges
                If m(1) > last Then
                    m(1) -= Count : m(3) -= Count
                ElseIf m(3) >= Index Then
                    m(3) = Math.Max(m(1), m(3) - Math.Min(Count, m(3) - Index + 1))
                End If
            Next
            ClampSel()
            Changed()
        End Sub

        Friend Sub MoveRow(ByVal Index As Integer, ByVal NewIndex As Integer)
            If Index < 0 OrElse Index >= mRows.Count OrElse NewIndex < 0 OrElse NewIndex >= mRows.Count Then Return
            EndEdit(True)
            Dim rd As FlexRowData = mRows(Index)
            mRows.RemoveAt(Index)
            mRows.Insert(NewIndex, rd)
            Changed()
        End Sub

        Friend Sub SortCol(ByVal c As Integer, ByVal order As SortEnum)
            EndEdit(True)
            If mRows.Count <= mFixedRows + 1 Then Return
            Dim data As List(Of FlexRowData) = mRows.GetRange(mFixedRows, mRows.Count - mFixedRows)
            Dim key = Function(rd As FlexRowData) As String
                          If rd.Cells Is Nothing OrElse rd.Cells.Length <= c OrElse rd.Cells(c) Is Nothing Then Return ""
                          Return rd.Cells(c).Text
                      End Function
            Dim cmp As Comparison(Of FlexRowData) = Function(a, b)
                                                       Dim x As String = key(a), y As String = key(b), dx, dy As Double
                                                       If Double.TryParse(x, dx) AndAlso Double.TryParse(y, dy) Then Return dx.CompareTo(dy)
                                                       Return String.Compare(x, y, StringComparison.CurrentCulture)
                                                   End Function
            Dim sorted As New List(Of FlexRowData)
            If order = SortEnum.Descending Then
                sorted.AddRange(Global.System.Linq.Enumerable.OrderByDescending(data, Function(x) x, Comparer(Of FlexRowData).Create(cmp)))
            Else
                sorted.AddRange(Global.System.Linq.Enumerable.OrderBy(data, Function(x) x, Comparer(Of FlexRowData).Create(cmp)))
            End If
            mRows.RemoveRange(mFixedRows, data.Count)
            mRows.AddRange(sorted)
            Changed()
        End Sub

        Public Function HitTest(ByVal X As Integer, ByVal Y As Integer) As Global.FlexCell.Cell
            Dim r, c As Integer
            If Not HitRC(X, Y, r, c) Then Return Nothing
            Return New Global.FlexCell.Cell(Me, r, c)
        End Function

        ' ---------- cell storage ----------
        Friend Function GetCD(ByVal r As Integer, ByVal c As Integer, ByVal create As Boolean) As FlexCellData
            If r < 0 OrElse r >= mRows.Count OrElse c < 0 OrElse c >= mCols.Count Then Return Nothing
            Dim rd As FlexRowData = mRows(r)
            If rd.Cells Is Nothing OrElse rd.Cells.Length <= c Then
                If Not create Then Return Nothing
                ReDim Preserve rd.Cells(mCols.Count - 1)
            End If
            Dim cd As FlexCellData = rd.Cells(c)
            If cd Is Nothing AndAlso create Then
                cd = New FlexCellData
                rd.Cells(c) = cd
            End If
            Return cd
        End Function

        Friend Function GetText(ByVal r As Integer, ByVal c As Integer) As String
            Dim cd As FlexCellData = GetCD(r, c, False)
            If cd Is Nothing Then Return ""
            Return cd.Text
        End Function

        Friend Sub SetText(ByVal r As Integer, ByVal c As Integer, ByVal v As String, ByVal raise As Boolean)
            If r < 0 OrElse r >= mRows.Count OrElse c < 0 OrElse c >= mCols.Count Then Return
            If v Is Nothing Then v = ""
            If mEditing AndAlso r = mEditR AndAlso c = mEditC Then HideEditor()
            Dim cd As FlexCellData = GetCD(r, c, True)
            If cd.Text = v Then Return
            cd.Text = v
            If mView IsNot Nothing Then WriteBack(r, c, v)
            If mRedraw Then Invalidate()
            If raise Then RaiseCellChange(r, c)
        End Sub

        Friend Sub RaiseCellChange(ByVal r As Integer, ByVal c As Integer)
            If mInChange > 0 Then Return
            mInChange += 1
            Try
                RaiseEvent CellChange(Me, New CellChangeEventArgs(r, c))
            Finally
                mInChange -= 1
            End Try
        End Sub

        Friend Function CellFont(ByVal r As Integer, ByVal c As Integer) As Font
            Dim cd As FlexCellData = GetCD(r, c, False)
            If cd IsNot Nothing AndAlso cd.Font IsNot Nothing Then Return cd.Font
            Return DefaultFont
        End Function

        Friend Function IsLockedCell(ByVal r As Integer, ByVal c As Integer) As Boolean
            If Locked OrElse r < mFixedRows OrElse c < mFixedCols OrElse r >= mRows.Count OrElse c >= mCols.Count Then Return True
            Dim cd As FlexCellData = GetCD(r, c, False)
            If cd IsNot Nothing AndAlso cd.Locked >= 0 Then Return cd.Locked = 1
            Return mRows(r).Locked OrElse mCols(c).Locked
        End Function

        Friend Function CellTypeOf(ByVal r As Integer, ByVal c As Integer) As CellTypeEnum
            Dim cd As FlexCellData = GetCD(r, c, False)
            If cd IsNot Nothing AndAlso cd.CellType >= 0 Then Return cd.CellType
            If c >= 0 AndAlso c < mCols.Count AndAlso mCols(c).CellType >= 0 Then Return mCols(c).CellType
            Return CellTypeEnum.TextBox
        End Function

        Friend Function CellAlign(ByVal r As Integer, ByVal c As Integer) As AlignmentEnum
            Dim cd As FlexCellData = GetCD(r, c, False)
            If cd IsNot Nothing AndAlso cd.Align >= 0 Then Return cd.Align
            If r >= mFixedRows AndAlso c < mCols.Count AndAlso mCols(c).Align >= 0 Then Return mCols(c).Align
            Return AlignmentEnum.General
        End Function

        Friend Function FindMerge(ByVal r As Integer, ByVal c As Integer) As Integer()
            For Each m In mMerges
                If r >= m(0) AndAlso r <= m(2) AndAlso c >= m(1) AndAlso c <= m(3) Then Return m
            Next
            Return Nothing
        End Function

        Friend Sub Merge(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal mrg As Boolean)
            mMerges.RemoveAll(Function(m) Not (m(2) < r1 OrElse m(0) > r2 OrElse m(3) < c1 OrElse m(1) > c2))
            If mrg AndAlso (r2 > r1 OrElse c2 > c1) Then mMerges.Add(New Integer() {r1, c1, r2, c2})
            Changed()
        End Sub

        Friend Sub Changed()
            mDirty = True
            If mRedraw Then Invalidate()
        End Sub

        Private Sub ClampSel()
            Dim maxR As Integer = Math.Max(0, mRows.Count - 1), maxC As Integer = Math.Max(0, mCols.Count - 1)
            mActR = Math.Min(mActR, maxR) : mActC = Math.Min(mActC, maxC)
            mSelR1 = Math.Min(mSelR1, maxR) : mSelR2 = Math.Min(mSelR2, maxR)
            mSelC1 = Math.Min(mSelC1, maxC) : mSelC2 = Math.Min(mSelC2, maxC)
            mAncR = Math.Min(mAncR, maxR) : mAncC = Math.Min(mAncC, maxC)
            If mTop > maxR OrElse mTop < mFixedRows Then mTop = Math.Max(mFixedRows, Math.Min(mTop, maxR))
            If mLeft > maxC OrElse mLeft < mFixedCols + mFrozen Then mLeft = Math.Max(mFixedCols + mFrozen, Math.Min(mLeft, maxC))
        End Sub

        ' ---------- geometry ----------
        Friend Function RowH(ByVal r As Integer) As Integer
            Dim rd As FlexRowData = mRows(r)
            If rd.Hidden Then Return 0
            If rd.Height < 0 Then Return mDefRowH
            Return rd.Height
        End Function

        Friend Function ColW(ByVal c As Integer) As Integer
            Dim cd As FlexColData = mCols(c)
            If cd.Hidden Then Return 0
            Return cd.Width
        End Function

        Private Function Area() As Rectangle
            Dim w As Integer = ClientSize.Width, h As Integer = ClientSize.Height
            If mVS.Visible Then w -= mVS.Width
            If mHS.Visible Then h -= mHS.Height
            Return New Rectangle(0, 0, Math.Max(0, w), Math.Max(0, h))
        End Function

        Private Function FixedH() As Integer
            Dim h As Integer = 0
            For r = 0 To Math.Min(mFixedRows, mRows.Count) - 1
                h += RowH(r)
            Next
            Return h
        End Function

        Private Function FixedW() As Integer
            Dim w As Integer = 0
            For c = 0 To Math.Min(mFixedCols + mFrozen, mCols.Count) - 1
                w += ColW(c)
            Next
            Return w
        End Function

        Friend Function RowTop(ByVal r As Integer) As Integer
            If r < mFixedRows Then
                Dim y As Integer = 0
                For i = 0 To r - 1
                    y += RowH(i)
                Next
                Return y
            End If
            Dim t As Integer = FixedH()
            If r >= mTop Then
                For i = mTop To r - 1
                    t += RowH(i)
                Next
            Else
                For i = r To mTop - 1
                    t -= RowH(i)
                Next
            End If
            Return t
        End Function

        Friend Function ColLeft(ByVal c As Integer) As Integer
            Dim fc As Integer = mFixedCols + mFrozen
            If c < fc Then
                Dim x As Integer = 0
                For i = 0 To c - 1
                    x += ColW(i)
                Next
                Return x
            End If
            Dim t As Integer = FixedW()
            If c >= mLeft Then
                For i = mLeft To c - 1
                    t += ColW(i)
                Next
            Else
                For i = c To mLeft - 1
                    t -= ColW(i)
                Next
            End If
            Return t
        End Function

        Private Function ColWX(ByVal c As Integer) As Integer
            Dim w As Integer = ColW(c)
            If ExtendLastCol AndAlso c = mCols.Count - 1 Then
                Dim x As Integer = ColLeft(c)
                If x + w < Area.Right Then w = Area.Right - x
            End If
            Return w
        End Function

        Friend Function CellRect(ByVal r As Integer, ByVal c As Integer) As Rectangle
            If r < 0 OrElse r >= mRows.Count OrElse c < 0 OrElse c >= mCols.Count Then Return Rectangle.Empty
            Dim m As Integer() = FindMerge(r, c)
            If m IsNot Nothing Then
                Dim x1 As Integer = ColLeft(m(1)), y1 As Integer = RowTop(m(0))
                Return New Rectangle(x1, y1, ColLeft(m(3)) + ColWX(m(3)) - x1, RowTop(m(2)) + RowH(m(2)) - y1)
            End If
            Return New Rectangle(ColLeft(c), RowTop(r), ColWX(c), RowH(r))
        End Function

        Private Function VisRows(ByVal h As Integer) As List(Of Integer)
            Dim l As New List(Of Integer)
            Dim y As Integer = 0
            For r = 0 To Math.Min(mFixedRows, mRows.Count) - 1
                l.Add(r) : y += RowH(r)
            Next
            Dim i As Integer = mTop
            While i < mRows.Count AndAlso y < h
                l.Add(i) : y += RowH(i) : i += 1
            End While
            Return l
        End Function

        Private Function VisCols(ByVal w As Integer) As List(Of Integer)
            Dim l As New List(Of Integer)
            Dim x As Integer = 0
            For c = 0 To Math.Min(mFixedCols + mFrozen, mCols.Count) - 1
                l.Add(c) : x += ColW(c)
            Next
            Dim i As Integer = mLeft
            While i < mCols.Count AndAlso x < w
                l.Add(i) : x += ColW(i) : i += 1
            End While
            Return l
        End Function

        Private Function HitRC(ByVal x As Integer, ByVal y As Integer, ByRef r As Integer, ByRef c As Integer) As Boolean
            Dim a As Rectangle = Area()
            If x < 0 OrElse y < 0 OrElse x >= a.Width OrElse y >= a.Height Then Return False
            r = -1 : c = -1
            For Each i In VisRows(a.Height)
                Dim t As Integer = RowTop(i)
                If y >= t AndAlso y < t + RowH(i) Then r = i : Exit For
            Next
            For Each j In VisCols(a.Width)
                Dim l As Integer = ColLeft(j)
                If x >= l AndAlso x < l + ColWX(j) Then c = j : Exit For
            Next
            Return r >= 0 AndAlso c >= 0
        End Function

        Private Sub UpdateScroll()
            If Not mDirty Then Return
            mDirty = False
            ClampSel()
            Dim fh As Integer = FixedH(), fw As Integer = FixedW()
            Dim th As Integer = fh, tw As Integer = fw
            For r = mFixedRows To mRows.Count - 1
                th += RowH(r)
            Next
            For c = mFixedCols + mFrozen To mCols.Count - 1
                tw += ColW(c)
            Next
            Dim W As Integer = ClientSize.Width, H As Integer = ClientSize.Height
            Dim sbw As Integer = SystemInformation.VerticalScrollBarWidth, sbh As Integer = SystemInformation.HorizontalScrollBarHeight
            Dim needV As Boolean = (ScrollBars And ScrollBarsEnum.Vertical) <> 0 AndAlso th > H
            Dim needH As Boolean = (ScrollBars And ScrollBarsEnum.Horizontal) <> 0 AndAlso tw > W - If(needV, sbw, 0)
            If needH AndAlso Not needV Then needV = (ScrollBars And ScrollBarsEnum.Vertical) <> 0 AndAlso th > H - sbh
            Dim aw As Integer = W - If(needV, sbw, 0), ah As Integer = H - If(needH, sbh, 0)
            mSuppress = True
            If needV Then
                Dim lastTop As Integer = mRows.Count - 1, acc As Integer = fh
                While lastTop > mFixedRows AndAlso acc + RowH(lastTop) + RowH(lastTop - 1) <= ah
                    acc += RowH(lastTop) : lastTop -= 1
                End While
                If mTop > lastTop Then mTop = lastTop
                mVS.Bounds = New Rectangle(W - sbw, 0, sbw, ah)
                mVS.Minimum = mFixedRows
                mVS.LargeChange = Math.Max(1, Math.Min(20, (ah - fh) \ Math.Max(1, mDefRowH)))
                mVS.Maximum = lastTop + mVS.LargeChange - 1
                mVS.Value = Math.Max(mVS.Minimum, Math.Min(mTop, lastTop))
            Else
                mTop = mFixedRows
            End If
            If needH Then
                Dim lastLeft As Integer = mCols.Count - 1, acc As Integer = fw
                While lastLeft > mFixedCols + mFrozen AndAlso acc + ColW(lastLeft) + ColW(lastLeft - 1) <= aw
                    acc += ColW(lastLeft) : lastLeft -= 1
                End While
                If mLeft > lastLeft Then mLeft = lastLeft
                mHS.Bounds = New Rectangle(0, H - sbh, aw, sbh)
                mHS.Minimum = mFixedCols + mFrozen
                mHS.LargeChange = 1
                mHS.Maximum = Math.Max(mHS.Minimum, lastLeft)
                mHS.Value = Math.Max(mHS.Minimum, Math.Min(mLeft, lastLeft))
            Else
                mLeft = mFixedCols + mFrozen
            End If
            mVS.Visible = needV : mHS.Visible = needH
            mSuppress = False
        End Sub

        Private Sub mVS_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mVS.ValueChanged
            If mSuppress Then Return
            EndEdit(True)
            mTop = mVS.Value : Invalidate()
        End Sub

        Private Sub mHS_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mHS.ValueChanged
            If mSuppress Then Return
            EndEdit(True)
            mLeft = mHS.Value : Invalidate()
        End Sub

        Friend Sub EnsureVisible(ByVal r As Integer, ByVal c As Integer)
            UpdateScroll()
            Dim a As Rectangle = Area()
            If r >= mFixedRows AndAlso r < mRows.Count Then
                If r < mTop Then
                    mTop = r : mDirty = True
                Else
                    While mTop < r AndAlso RowTop(r) + RowH(r) > a.Height
                        mTop += 1 : mDirty = True
                    End While
                End If
            End If
            If c >= mFixedCols + mFrozen AndAlso c < mCols.Count Then
                If c < mLeft Then
                    mLeft = c : mDirty = True
                Else
                    While mLeft < c AndAlso ColLeft(c) + ColW(c) > a.Width
                        mLeft += 1 : mDirty = True
                    End While
                End If
            End If
            If mRedraw Then Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            mDirty = True
            MyBase.OnResize(e)
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If Not mLoaded Then
                mLoaded = True
                RaiseEvent Load(Me, EventArgs.Empty)
            End If
        End Sub

        ' ---------- painting ----------
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not mRedraw Then e.Graphics.Clear(BackColor) : Return
            UpdateScroll()
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim a As Rectangle = Area()
            Dim vr As List(Of Integer) = VisRows(a.Height), vc As List(Of Integer) = VisCols(a.Width)
            Dim fr As New List(Of Integer), sr As New List(Of Integer), fc As New List(Of Integer), sc As New List(Of Integer)
            For Each r In vr
                If r < mFixedRows Then fr.Add(r) Else sr.Add(r)
            Next
            For Each c In vc
                If c < mFixedCols + mFrozen Then fc.Add(c) Else sc.Add(c)
            Next
            Dim fh As Integer = FixedH(), fw As Integer = FixedW()
            Dim done As New HashSet(Of Integer())
            DrawBlock(g, sr, sc, New Rectangle(fw, fh, a.Width - fw, a.Height - fh), done)
            DrawBlock(g, sr, fc, New Rectangle(0, fh, fw, a.Height - fh), done)
            DrawBlock(g, fr, sc, New Rectangle(fw, 0, a.Width - fw, fh), done)
            DrawBlock(g, fr, fc, New Rectangle(0, 0, fw, fh), done)
            g.ResetClip()
            ' selection outline
            If mRows.Count > mFixedRows AndAlso mCols.Count > mFixedCols Then
                Dim r1 As Integer = Math.Min(mSelR1, mSelR2), r2 As Integer = Math.Max(mSelR1, mSelR2)
                Dim c1 As Integer = Math.Min(mSelC1, mSelC2), c2 As Integer = Math.Max(mSelC1, mSelC2)
                Dim x1 As Integer = ColLeft(c1), y1 As Integer = RowTop(r1)
                Dim rc As New Rectangle(x1, y1, ColLeft(c2) + ColWX(c2) - x1, RowTop(r2) + RowH(r2) - y1)
                g.SetClip(New Rectangle(fw, fh, a.Width - fw, a.Height - fh))
                Using p As New Pen(SelectionBorderColor, 2)
                    g.DrawRectangle(p, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                End Using
                g.ResetClip()
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawBlock(ByVal g As Graphics, ByVal rs As List(Of Integer), ByVal cs As List(Of Integer), ByVal clip As Rectangle, ByVal done As HashSet(Of Integer()))
            If rs.Count = 0 OrElse cs.Count = 0 OrElse clip.Width <= 0 OrElse clip.Height <= 0 Then Return
            g.SetClip(clip)
            Dim ys(rs.Count - 1) As Integer, xs(cs.Count - 1) As Integer
            For i = 0 To rs.Count - 1
                ys(i) = RowTop(rs(i))
            Next
            For j = 0 To cs.Count - 1
                xs(j) = ColLeft(cs(j))
            Next
            For i = 0 To rs.Count - 1
                Dim r As Integer = rs(i)
                Dim h As Integer = RowH(r)
                If h = 0 Then Continue For
                For j = 0 To cs.Count - 1
                    Dim c As Integer = cs(j)
                    Dim w As Integer = ColWX(c)
                    If w = 0 Then Continue For
                    Dim rc As New Rectangle(xs(j), ys(i), w, h)
                    Dim rr As Integer = r, cc As Integer = c
                    If mMerges.Count > 0 Then
                        Dim m As Integer() = FindMerge(r, c)
                        If m IsNot Nothing Then
                            If done.Contains(m) Then Continue For
                            done.Add(m)
                            rc = CellRect(r, c) : rr = m(0) : cc = m(1)
                        End If
                    End If
                    DrawCell(g, rr, cc, rc)
                Next
            Next
        End Sub

        Private Shared Function MakeFormat(ByVal al As AlignmentEnum, ByVal wrap As Boolean, ByVal numeric As Boolean, ByVal fixed As Boolean) As StringFormat
            Dim sf As New StringFormat
            If Not wrap Then sf.FormatFlags = StringFormatFlags.NoWrap
            sf.Trimming = StringTrimming.None
            Dim h As Integer, v As Integer
            If al = AlignmentEnum.General Then
                h = If(fixed, 1, If(numeric, 2, 0)) : v = 1
            Else
                h = (al - 1) \ 3 : v = (al - 1) Mod 3
            End If
            sf.Alignment = If(h = 0, StringAlignment.Near, If(h = 1, StringAlignment.Center, StringAlignment.Far))
            sf.LineAlignment = If(v = 0, StringAlignment.Near, If(v = 1, StringAlignment.Center, StringAlignment.Far))
            Return sf
        End Function

        Friend Function CellWrap(ByVal r As Integer, ByVal c As Integer) As Boolean
            Dim cd As FlexCellData = GetCD(r, c, False)
            Return cd IsNot Nothing AndAlso cd.Wrap = 1
        End Function

        Friend Function DisplayText(ByVal r As Integer, ByVal c As Integer) As String
            Dim t As String = GetText(r, c)
            If t = "" AndAlso c = 0 AndAlso r >= mFixedRows AndAlso DisplayRowNumber Then t = r.ToString()
            Return t
        End Function

        Private Function InSel(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return r >= Math.Min(mSelR1, mSelR2) AndAlso r <= Math.Max(mSelR1, mSelR2) AndAlso c >= Math.Min(mSelC1, mSelC2) AndAlso c <= Math.Max(mSelC1, mSelC2)
        End Function

        Private Sub DrawCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal rc As Rectangle)
            Dim cd As FlexCellData = GetCD(r, c, False)
            Dim fixed As Boolean = r < mFixedRows OrElse c < mFixedCols
            Dim back As Color
            If cd IsNot Nothing AndAlso Not cd.BackColor.IsEmpty Then
                back = cd.BackColor
            ElseIf fixed Then
                back = SystemColors.Control
                If Not BackColorFixedSel.IsEmpty AndAlso ((r < mFixedRows AndAlso c >= Math.Min(mSelC1, mSelC2) AndAlso c <= Math.Max(mSelC1, mSelC2)) OrElse (c < mFixedCols AndAlso r >= Math.Min(mSelR1, mSelR2) AndAlso r <= Math.Max(mSelR1, mSelR2))) Then back = BackColorFixedSel
            ElseIf Not BackColor1.IsEmpty AndAlso r Mod 2 = 1 Then
                back = BackColor1
            ElseIf Not BackColor2.IsEmpty AndAlso r Mod 2 = 0 Then
                back = BackColor2
            Else
                back = BackColor
            End If
            If Not fixed AndAlso InSel(r, c) AndAlso Not (r = mActR AndAlso c = mActC AndAlso mSelR1 = mSelR2 AndAlso mSelC1 = mSelC2) Then back = BackColorSel
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rc)
            End Using
            Dim handled As Boolean = False
            If DrawMode = DrawModeEnum.OwnerDraw Then
                Dim oe As New OwnerDrawCellEventArgs(g, rc, r, c)
                RaiseEvent OwnerDrawCell(Me, oe)
                handled = oe.Handled
            End If
            If Not handled Then
                Dim ct As CellTypeEnum = If(fixed, CellTypeEnum.TextBox, CellTypeOf(r, c))
                Dim tr As Rectangle = Rectangle.Inflate(rc, -2, -1)
                If ct = CellTypeEnum.CheckBox Then
                    Dim bx As New Rectangle(rc.X + (rc.Width - 13) \ 2, rc.Y + (rc.Height - 13) \ 2, 13, 13)
                    ControlPaint.DrawCheckBox(g, bx, If(GetText(r, c) = "1", ButtonState.Checked Or ButtonState.Flat, ButtonState.Normal Or ButtonState.Flat))
                Else
                    If ct = CellTypeEnum.Button Then
                        Dim bx As New Rectangle(rc.Right - 17, rc.Y + 1, 16, rc.Height - 2)
                        ControlPaint.DrawButton(g, bx, ButtonState.Normal)
                        TextRenderer.DrawText(g, "…", Font, bx, Color.Black)
                        tr.Width -= 17
                    ElseIf (ct = CellTypeEnum.ComboBox OrElse ct = CellTypeEnum.ComboList) AndAlso r = mActR AndAlso c = mActC Then
                        Dim bx As New Rectangle(rc.Right - 17, rc.Y + 1, 16, rc.Height - 2)
                        ControlPaint.DrawComboButton(g, bx, ButtonState.Flat)
                        tr.Width -= 17
                    End If
                    If cd IsNot Nothing AndAlso cd.ImageKey IsNot Nothing Then
                        Dim im As Image = mImages.Find(cd.ImageKey)
                        If im IsNot Nothing Then
                            Dim ih As Integer = Math.Min(im.Height, rc.Height - 2), iw As Integer = CInt(im.Width * ih / Math.Max(1, im.Height))
                            g.DrawImage(im, rc.X + 2, rc.Y + (rc.Height - ih) \ 2, iw, ih)
                            tr.X += iw + 2 : tr.Width -= iw + 2
                        End If
                    End If
                    Dim t As String = DisplayText(r, c)
                    If t <> "" Then
                        Dim dv As Double
                        Dim sf As StringFormat = MakeFormat(CellAlign(r, c), cd IsNot Nothing AndAlso cd.Wrap = 1, Double.TryParse(t, dv), fixed)
                        Dim fore As Color = If(cd IsNot Nothing AndAlso Not cd.ForeColor.IsEmpty, cd.ForeColor, ForeColor)
                        Using b As New SolidBrush(fore)
                            g.DrawString(t, CellFont(r, c), b, tr, sf)
                        End Using
                        sf.Dispose()
                    End If
                End If
            End If
            Using p As New Pen(If(fixed, SystemColors.ControlDark, GridColor))
                g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End Using
            If cd IsNot Nothing AndAlso (cd.BL Or cd.BT Or cd.BR Or cd.BB) <> 0 Then
                DrawEdge(g, cd.BL, rc.Left, rc.Top, rc.Left, rc.Bottom - 1)
                DrawEdge(g, cd.BT, rc.Left, rc.Top, rc.Right - 1, rc.Top)
                DrawEdge(g, cd.BR, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                DrawEdge(g, cd.BB, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End If
        End Sub

        Private Shared Sub DrawEdge(ByVal g As Graphics, ByVal st As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
            If st <= 0 Then Return
            Using p As New Pen(Color.Black, If(st >= 2, 2, 1))
                g.DrawLine(p, x1, y1, x2, y2)
            End Using
        End Sub

        ' ---------- selection ----------
        Friend Sub SetSel(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal ar As Integer, ByVal ac As Integer)
            If mRows.Count = 0 OrElse mCols.Count = 0 Then Return
            ar = Math.Max(0, Math.Min(ar, mRows.Count - 1)) : ac = Math.Max(0, Math.Min(ac, mCols.Count - 1))
            If ar <> mActR OrElse ac <> mActC Then
                EndEdit(True)
                RaiseEvent LeaveCell(Me, New LeaveCellEventArgs(mActR, mActC))
            End If
            If SelectionMode = SelectionModeEnum.ByRow OrElse SelectionMode = SelectionModeEnum.MultiRowSelection Then
                c1 = mFixedCols : c2 = mCols.Count - 1
            End If
            Dim changed As Boolean = r1 <> mSelR1 OrElse c1 <> mSelC1 OrElse r2 <> mSelR2 OrElse c2 <> mSelC2 OrElse ar <> mActR OrElse ac <> mActC
            mSelR1 = r1 : mSelC1 = c1 : mSelR2 = r2 : mSelC2 = c2 : mActR = ar : mActC = ac
            If mRedraw Then Invalidate()
            If changed AndAlso mInSel = 0 Then
                mInSel += 1
                Try
                    RaiseEvent SelChange(Me, New SelChangeEventArgs)
                Finally
                    mInSel -= 1
                End Try
            End If
        End Sub

        Friend Sub MoveTo(ByVal r As Integer, ByVal c As Integer, ByVal extend As Boolean)
            r = Math.Max(mFixedRows, Math.Min(r, mRows.Count - 1))
            c = Math.Max(mFixedCols, Math.Min(c, mCols.Count - 1))
            If r < 0 OrElse c < 0 Then Return
            If extend Then
                SetSel(mAncR, mAncC, r, c, mActR, mActC)
                EnsureVisible(r, c)
            Else
                mAncR = r : mAncC = c
                SetSel(r, c, r, c, r, c)
                EnsureVisible(r, c)
            End If
        End Sub

        ' ---------- editing ----------
        Friend Sub BeginEdit(ByVal initial As String)
            Dim r As Integer = mActR, c As Integer = mActC
            If IsLockedCell(r, c) Then Return
            Dim t As CellTypeEnum = CellTypeOf(r, c)
            If t = CellTypeEnum.CheckBox Then Return
            EnsureVisible(r, c)
            UpdateScroll()
            Dim rc As Rectangle = CellRect(r, c)
            mEditR = r : mEditC = c : mEditOrig = GetText(r, c)
            If t = CellTypeEnum.ComboBox OrElse t = CellTypeEnum.ComboList Then
                ComboBox(0).Items.Clear()
                RaiseEvent ComboDropDown(Me, New ComboDropDownEventArgs(r, c))
                Dim src As GridCombo = ComboBox(0)
                If src.Items.Count = 0 Then src = ComboBox(c)
                mSuppress = True
                mCombo.Items.Clear()
                For Each it In src.Items
                    mCombo.Items.Add(it)
                Next
                mCombo.DropDownStyle = If(src.Locked OrElse t = CellTypeEnum.ComboList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
                mCombo.Font = CellFont(r, c)
                mCombo.Bounds = rc
                mCombo.DropDownWidth = Math.Max(Math.Max(1, rc.Width), Math.Max(ComboBox(0).DropDownWidth, src.DropDownWidth))
                Dim ix As Integer = mCombo.Items.IndexOf(mEditOrig)
                If mCombo.DropDownStyle = ComboBoxStyle.DropDownList Then mCombo.SelectedIndex = ix Else mCombo.Text = If(initial, mEditOrig)
                mSuppress = False
                mEditCtl = mCombo : mEditing = True
                mCombo.Visible = True
                mCombo.Focus()
                If initial Is Nothing Then mCombo.DroppedDown = True
            Else
                mSuppress = True
                mEdit.Font = CellFont(r, c)
                mEdit.Bounds = New Rectangle(rc.X + 1, rc.Y + 1, Math.Max(4, rc.Width - 2 - If(t = CellTypeEnum.Button, 17, 0)), Math.Max(4, rc.Height - 2))
                mEdit.Text = If(initial, mEditOrig)
                mSuppress = False
                mEditCtl = mEdit : mEditing = True
                mEdit.Visible = True
                mEdit.Focus()
                mEdit.SelectionStart = mEdit.Text.Length
                If initial IsNot Nothing Then mEdit_TextChanged(Nothing, EventArgs.Empty)
            End If
        End Sub

        Private Sub HideEditor()
            mEditing = False
            If mEditCtl IsNot Nothing Then mEditCtl.Visible = False
            mEditCtl = Nothing
            mEditR = -1 : mEditC = -1
        End Sub

        Friend Sub EndEdit(ByVal commit As Boolean)
            If Not mEditing Then Return
            Dim r As Integer = mEditR, c As Integer = mEditC
            Dim v As String = mEditCtl.Text
            Dim hadFocus As Boolean = mEditCtl.Focused
            HideEditor()
            If hadFocus Then Focus()
            Dim cd As FlexCellData = GetCD(r, c, True)
            If cd Is Nothing Then Return
            If Not commit Then v = mEditOrig
            cd.Text = v
            If mView IsNot Nothing Then WriteBack(r, c, v)
            Invalidate()
            If commit AndAlso v <> mEditOrig Then
                RaiseEvent SetCellText(Me, New SetCellTextEventArgs(r, c))
                RaiseCellChange(r, c)
            End If
        End Sub

        Private Sub mEdit_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mEdit.TextChanged, mCombo.TextChanged
            If mSuppress OrElse Not mEditing Then Return
            Dim cd As FlexCellData = GetCD(mEditR, mEditC, True)
            If cd Is Nothing Then Return
            cd.Text = mEditCtl.Text
            RaiseEvent CellChanging(Me, New CellChangingEventArgs(mEditR, mEditC))
        End Sub

        Private Sub mCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles mCombo.SelectionChangeCommitted
            If mSuppress OrElse Not mEditing Then Return
            If mCombo.SelectedItem IsNot Nothing Then mCombo.Text = mCombo.SelectedItem.ToString()
            EndEdit(True)
            RaiseEvent ComboClick(Me, New ComboClickEventArgs)
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mEdit.KeyDown, mCombo.KeyDown
            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True : e.SuppressKeyPress = True
                    EndEdit(True) : MoveAfterEnter()
                Case Keys.Escape
                    e.Handled = True : e.SuppressKeyPress = True
                    EndEdit(False)
                Case Keys.Tab
                    e.Handled = True : e.SuppressKeyPress = True
                    EndEdit(True) : MoveTo(mActR, mActC + 1, False)
                Case Keys.Up, Keys.Down
                    If sender Is mEdit Then
                        e.Handled = True
                        EndEdit(True) : MoveTo(mActR + If(e.KeyCode = Keys.Up, -1, 1), mActC, False)
                    End If
            End Select
        End Sub

        Private Sub MoveAfterEnter()
            If EnterKeyMoveTo = MoveToEnum.NextCol Then
                If mActC < mCols.Count - 1 Then MoveTo(mActR, mActC + 1, False) Else MoveTo(mActR + 1, mFixedCols, False)
            Else
                MoveTo(mActR + 1, mActC, False)
            End If
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If mEditing AndAlso mEditCtl IsNot mCombo Then EndEdit(True)
            MyBase.OnLeave(e)
        End Sub

        Friend Sub ToggleCheck(ByVal r As Integer, ByVal c As Integer)
            If IsLockedCell(r, c) Then Return
            Dim cd As FlexCellData = GetCD(r, c, True)
            cd.Text = If(cd.Text = "1", "0", "1")
            If mView IsNot Nothing Then WriteBack(r, c, cd.Text)
            Invalidate()
            RaiseEvent CellChanging(Me, New CellChangingEventArgs(r, c))
            RaiseCellChange(r, c)
        End Sub

        ' ---------- input ----------
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            mKeyHandled = e.Handled
            If e.Handled Then Return
            Dim sh As Boolean = e.Shift
            Dim pageRows As Integer = Math.Max(1, (Area.Height - FixedH()) \ Math.Max(1, mDefRowH) - 1)
            Select Case e.KeyCode
                Case Keys.Up : MoveTo(If(sh, mSelR2, mActR) - 1, If(sh, mSelC2, mActC), sh)
                Case Keys.Down : MoveTo(If(sh, mSelR2, mActR) + 1, If(sh, mSelC2, mActC), sh)
                Case Keys.Left : MoveTo(If(sh, mSelR2, mActR), If(sh, mSelC2, mActC) - 1, sh)
                Case Keys.Right : MoveTo(If(sh, mSelR2, mActR), If(sh, mSelC2, mActC) + 1, sh)
                Case Keys.PageUp : MoveTo(mActR - pageRows, mActC, sh)
                Case Keys.PageDown : MoveTo(mActR + pageRows, mActC, sh)
                Case Keys.Home : MoveTo(If(e.Control, mFixedRows, mActR), mFixedCols, sh)
                Case Keys.End : MoveTo(If(e.Control, mRows.Count - 1, mActR), mCols.Count - 1, sh)
                Case Keys.Enter : MoveAfterEnter()
                Case Keys.F2 : BeginEdit(Nothing)
                Case Keys.Delete
                    Dim s As Global.FlexCell.Selection = Selection
                    For r = s.FirstRow To s.LastRow
                        For c = s.FirstCol To s.LastCol
                            If Not IsLockedCell(r, c) AndAlso CellTypeOf(r, c) <> CellTypeEnum.CheckBox Then SetText(r, c, "", True)
                        Next
                    Next
                Case Keys.C
                    If e.Control Then Selection.CopyData()
                Case Keys.V
                    If e.Control Then Selection.PasteData()
                Case Else
                    Return
            End Select
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse mKeyHandled Then mKeyHandled = False : Return
            If e.KeyChar = " "c AndAlso CellTypeOf(mActR, mActC) = CellTypeEnum.CheckBox Then
                ToggleCheck(mActR, mActC) : e.Handled = True : Return
            End If
            If Char.IsControl(e.KeyChar) OrElse mEditing Then Return
            BeginEdit(e.KeyChar.ToString())
            e.Handled = True
        End Sub

        Private Function ResizeColAt(ByVal x As Integer, ByVal y As Integer) As Integer
            If (AllowUserResizing And ResizeEnum.Columns) = 0 OrElse y >= FixedH() Then Return -1
            For Each c In VisCols(Area.Width)
                Dim rgt As Integer = ColLeft(c) + ColW(c)
                If ColW(c) > 0 AndAlso Math.Abs(x - rgt) <= 3 Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If Not Focused Then Focus()
            If e.Button = MouseButtons.Left Then
                If mEditing Then EndEdit(True)
                mResizeCol = ResizeColAt(e.X, e.Y)
                If mResizeCol >= 0 Then
                    mResizeX = e.X - ColW(mResizeCol)
                Else
                    Dim r, c As Integer
                    If HitRC(e.X, e.Y, r, c) Then
                        If r < mFixedRows AndAlso c >= mFixedCols Then
                            If mRows.Count > mFixedRows Then SetSel(mFixedRows, c, mRows.Count - 1, c, mFixedRows, c) : mAncR = mFixedRows : mAncC = c
                        ElseIf c < mFixedCols AndAlso r >= mFixedRows Then
                            If mCols.Count > mFixedCols Then SetSel(r, mFixedCols, r, mCols.Count - 1, r, mFixedCols) : mAncR = r : mAncC = mFixedCols
                        ElseIf r >= mFixedRows AndAlso c >= mFixedCols Then
                            Dim m As Integer() = FindMerge(r, c)
                            If m IsNot Nothing Then r = m(0) : c = m(1)
                            Dim wasActive As Boolean = (r = mActR AndAlso c = mActC)
                            MoveTo(r, c, (ModifierKeys And Keys.Shift) <> 0)
                            mDragSel = True
                            Dim ct As CellTypeEnum = CellTypeOf(r, c)
                            Dim rc As Rectangle = CellRect(r, c)
                            If ct = CellTypeEnum.CheckBox Then
                                ToggleCheck(r, c)
                            ElseIf ct = CellTypeEnum.Button AndAlso e.X >= rc.Right - 17 Then
                                RaiseEvent ButtonClick(Me, New ButtonClickEventArgs(r, c))
                            ElseIf (ct = CellTypeEnum.ComboBox OrElse ct = CellTypeEnum.ComboList) AndAlso (wasActive OrElse e.X >= rc.Right - 17) Then
                                BeginEdit(Nothing)
                            End If
                        End If
                    End If
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If mResizeCol >= 0 AndAlso e.Button = MouseButtons.Left Then
                mCols(mResizeCol).Width = Math.Max(2, e.X - mResizeX) : Changed()
            ElseIf mDragSel AndAlso e.Button = MouseButtons.Left Then
                Dim r, c As Integer
                If HitRC(e.X, e.Y, r, c) AndAlso r >= mFixedRows AndAlso c >= mFixedCols AndAlso (r <> mSelR2 OrElse c <> mSelC2) Then SetSel(mAncR, mAncC, r, c, mActR, mActC)
            Else
                Cursor = If(ResizeColAt(e.X, e.Y) >= 0, Cursors.VSplit, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            mDragSel = False
            If mResizeCol >= 0 Then
                Dim c As Integer = mResizeCol
                mResizeCol = -1
                RaiseEvent ColWidthChange(Me, New ColWidthChangeEventArgs(c))
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If IsDisposed Then Return
            Dim p As Point = PointToClient(Cursor.Position)
            Dim r, c As Integer
            If HitRC(p.X, p.Y, r, c) AndAlso r >= mFixedRows AndAlso c >= mFixedCols AndAlso Not mEditing Then
                Dim ct As CellTypeEnum = CellTypeOf(mActR, mActC)
                If ct = CellTypeEnum.TextBox OrElse ct = CellTypeEnum.Numeric OrElse ct = CellTypeEnum.Button Then BeginEdit(Nothing)
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If mEditing Then EndEdit(True)
            TopRow = mTop - Math.Sign(e.Delta) * 3
        End Sub

        ' ---------- data binding ----------
        Public Property DataSource As Object
            Get
                Return mView
            End Get
            Set(ByVal value As Object)
                SetDataBinding(value)
            End Set
        End Property

        Public Sub SetDataBinding(ByVal Source As Object)
            Dim v As System.Data.DataView = TryCast(Source, System.Data.DataView)
            If v Is Nothing AndAlso TypeOf Source Is System.Data.DataTable Then v = DirectCast(Source, System.Data.DataTable).DefaultView
            mView = Nothing
            If v Is Nothing Then Return
            Cols = v.Table.Columns.Count + 1
            Rows = 1
            For j = 0 To v.Table.Columns.Count - 1
                GetCD(0, j + 1, True).Text = v.Table.Columns(j).ColumnName
            Next
            For i = 0 To v.Count - 1
                mRows.Add(New FlexRowData)
                FillRow(v, i)
            Next
            mView = v
            Changed()
        End Sub

        Private Sub FillRow(ByVal v As System.Data.DataView, ByVal i As Integer)
            For j = 0 To v.Table.Columns.Count - 1
                Dim o As Object = v(i)(j)
                GetCD(i + 1, j + 1, True).Text = If(o Is DBNull.Value OrElse o Is Nothing, NullText, o.ToString())
            Next
        End Sub

        Private Sub WriteBack(ByVal r As Integer, ByVal c As Integer, ByVal v As String)
            If r < 1 OrElse c < 1 OrElse r - 1 >= mView.Count OrElse c - 1 >= mView.Table.Columns.Count Then Return
            Try
                If v = "" Then mView(r - 1)(c - 1) = DBNull.Value Else mView(r - 1)(c - 1) = v
            Catch
            End Try
        End Sub

        Public ReadOnly Property ListManager As GridListManager
            Get
                Return New GridListManager(Me)
            End Get
        End Property

        Friend Sub AddNewBound()
            If mView Is Nothing Then Return
            mView.AddNew()
            mRows.Add(New FlexRowData)
            Changed()
        End Sub

        Public Sub EndCurrentEdit()
            EndEdit(True)
            If mView Is Nothing Then Return
            For i = 0 To mView.Count - 1
                Try
                    mView(i).EndEdit()
                Catch
                End Try
            Next
        End Sub
    End Class

    ' The grid's ListManager: AddNew adds a row to the bound view and to the grid.
    Public Class GridListManager
        Private ReadOnly mGrid As Grid
        Friend Sub New(ByVal g As Grid)
            mGrid = g
        End Sub
        Public Sub AddNew()
            mGrid.AddNewBound()
        End Sub
    End Class
End Namespace
