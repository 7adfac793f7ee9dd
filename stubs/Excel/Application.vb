' Stand-in for the Excel host program reached through CreateObject("Excel.Application"): a plain class that opens,
' sets up and saves workbook files through NPOI (Workbooks.Open, Worksheets, PageSetup, Rows(n).PageBreak, ActiveWindow, SaveAs, Quit).
Imports NPOI.SS.UserModel

Namespace Global.Excel
    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As Workbooks
        Friend ActiveWorkbook As Workbook

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        ''' <summary>The window of the workbook opened last; its View and Zoom go to that workbook's first sheet.</summary>
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return New Window(ActiveWorkbook)
            End Get
        End Property

        Public Sub Quit()
            Workbooks.Clear()
            ActiveWorkbook = Nothing
        End Sub

        ''' <summary>Paths may be written with backslashes, as on Windows.</summary>
        Friend Shared Function LJ(ByVal path As String) As String
            Return path.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
        End Function
    End Class

    Public Class Workbooks
        Inherits System.Collections.Generic.List(Of Workbook)
        Private ReadOnly mApp As Application

        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub

        Public Function Open(ByVal Filename As String) As Workbook
            Dim wb As IWorkbook
            Using fs As New System.IO.FileStream(Application.LJ(Filename), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                wb = WorkbookFactory.Create(fs)
            End Using
            Dim bk As New Workbook(wb)
            Add(bk)
            mApp.ActiveWorkbook = bk
            Return bk
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Book As IWorkbook

        Friend Sub New(ByVal wb As IWorkbook)
            Book = wb
        End Sub

        ''' <summary>A sheet by its 1-based number or by its name.</summary>
        Public Function Worksheets(ByVal Index As Object) As Worksheet
            If TypeOf Index Is String Then Return New Worksheet(Book, Book.GetSheetIndex(CStr(Index)))
            Return New Worksheet(Book, CInt(Index) - 1)
        End Function

        ''' <summary>Writes the workbook to Filename, in the format it was read in (.xls stays BIFF8).</summary>
        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
            Using fs As New System.IO.FileStream(Application.LJ(Filename), System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Book.Write(fs, False)
            End Using
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Book As IWorkbook
        Friend ReadOnly SheetIndex As Integer
        Friend ReadOnly Sheet As ISheet

        Friend Sub New(ByVal wb As IWorkbook, ByVal index As Integer)
            Book = wb
            SheetIndex = index
            Sheet = wb.GetSheetAt(index)
        End Sub

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return New PageSetup(Me)
            End Get
        End Property

        ''' <summary>Row RowIndex, counted from 1.</summary>
        Public Function Rows(ByVal RowIndex As Integer) As Range
            Return New Range(Sheet, RowIndex)
        End Function
    End Class

    ''' <summary>A whole row of a sheet.</summary>
    Public Class Range
        Private ReadOnly mSheet As ISheet
        Private ReadOnly mRow As Integer

        Friend Sub New(ByVal sheet As ISheet, ByVal row As Integer)
            mSheet = sheet
            mRow = row
        End Sub

        ''' <summary>A manual break above this row (Excel's xlPageBreakNone, -4142, or 0 removes it).</summary>
        Public Property PageBreak As Integer
            Get
                Return If(mSheet.IsRowBroken(mRow - 2), -4135, -4142)
            End Get
            Set(ByVal value As Integer)
                If mRow < 2 Then Return
                If value = -4142 OrElse value = 0 Then
                    mSheet.RemoveRowBreak(mRow - 2)
                Else
                    mSheet.SetRowBreak(mRow - 2)
                End If
            End Set
        End Property
    End Class

    ''' <summary>The page setup of a sheet: margins in points, Orientation 1 portrait / 2 landscape, Excel's paper numbers.</summary>
    Public Class PageSetup
        Private ReadOnly mWs As Worksheet

        Friend Sub New(ByVal ws As Worksheet)
            mWs = ws
        End Sub

        Private ReadOnly Property Sheet As ISheet
            Get
                Return mWs.Sheet
            End Get
        End Property

        Public Property LeftHeader As String
            Get
                Return Sheet.Header.Left
            End Get
            Set(ByVal value As String)
                Sheet.Header.Left = value
            End Set
        End Property
        Public Property CenterHeader As String
            Get
                Return Sheet.Header.Center
            End Get
            Set(ByVal value As String)
                Sheet.Header.Center = value
            End Set
        End Property
        Public Property RightHeader As String
            Get
                Return Sheet.Header.Right
            End Get
            Set(ByVal value As String)
                Sheet.Header.Right = value
            End Set
        End Property
        Public Property LeftFooter As String
            Get
                Return Sheet.Footer.Left
            End Get
            Set(ByVal value As String)
                Sheet.Footer.Left = value
            End Set
        End Property
        Public Property CenterFooter As String
            Get
                Return Sheet.Footer.Center
            End Get
            Set(ByVal value As String)
                Sheet.Footer.Center = value
            End Set
        End Property
        Public Property RightFooter As String
            Get
                Return Sheet.Footer.Right
            End Get
            Set(ByVal value As String)
                Sheet.Footer.Right = value
            End Set
        End Property

        ' Excel gives margins in points; the file keeps inches.
        Public Property TopMargin As Double
            Get
                Return Sheet.GetMargin(MarginType.TopMargin) * 72
            End Get
            Set(ByVal value As Double)
                Sheet.SetMargin(MarginType.TopMargin, value / 72)
            End Set
        End Property
        Public Property BottomMargin As Double
            Get
                Return Sheet.GetMargin(MarginType.BottomMargin) * 72
            End Get
            Set(ByVal value As Double)
                Sheet.SetMargin(MarginType.BottomMargin, value / 72)
            End Set
        End Property
        Public Property LeftMargin As Double
            Get
                Return Sheet.GetMargin(MarginType.LeftMargin) * 72
            End Get
            Set(ByVal value As Double)
                Sheet.SetMargin(MarginType.LeftMargin, value / 72)
            End Set
        End Property
        Public Property RightMargin As Double
            Get
                Return Sheet.GetMargin(MarginType.RightMargin) * 72
            End Get
            Set(ByVal value As Double)
                Sheet.SetMargin(MarginType.RightMargin, value / 72)
            End Set
        End Property
        Public Property HeaderMargin As Double
            Get
                Return Sheet.GetMargin(MarginType.HeaderMargin) * 72
            End Get
            Set(ByVal value As Double)
                Sheet.SetMargin(MarginType.HeaderMargin, value / 72)
            End Set
        End Property
        Public Property FooterMargin As Double
            Get
                Return Sheet.GetMargin(MarginType.FooterMargin) * 72
            End Get
            Set(ByVal value As Double)
                Sheet.SetMargin(MarginType.FooterMargin, value / 72)
            End Set
        End Property

        Public Property Orientation As Integer
            Get
                Return If(Sheet.PrintSetup.Landscape, 2, 1)
            End Get
            Set(ByVal value As Integer)
                Sheet.PrintSetup.Landscape = (value = 2)
            End Set
        End Property
        Public Property CenterHorizontally As Boolean
            Get
                Return Sheet.HorizontallyCenter
            End Get
            Set(ByVal value As Boolean)
                Sheet.HorizontallyCenter = value
            End Set
        End Property
        Public Property CenterVertically As Boolean
            Get
                Return Sheet.VerticallyCenter
            End Get
            Set(ByVal value As Boolean)
                Sheet.VerticallyCenter = value
            End Set
        End Property
        ''' <summary>The number of the first page; below 1 (Excel's xlAutomatic) numbers pages from 1.</summary>
        Public Property FirstPageNumber As Integer
            Get
                Return If(Sheet.PrintSetup.UsePage, Sheet.PrintSetup.PageStart, -4105)
            End Get
            Set(ByVal value As Integer)
                Sheet.PrintSetup.UsePage = value > 0
                If value > 0 Then Sheet.PrintSetup.PageStart = CShort(value)
            End Set
        End Property
        Public Property PaperSize As Integer
            Get
                Return Sheet.PrintSetup.PaperSize
            End Get
            Set(ByVal value As Integer)
                Sheet.PrintSetup.PaperSize = CShort(value)
            End Set
        End Property
        ''' <summary>The print scale in percent; False leaves the scale as it is.</summary>
        Public Property Zoom As Object
            Get
                Return CInt(Sheet.PrintSetup.Scale)
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is Boolean Then Return
                Sheet.PrintSetup.Scale = CShort(value)
            End Set
        End Property
        ''' <summary>An A1 range such as "A1:G40"; "" clears it.</summary>
        Public Property PrintArea As String
            Get
                Return mWs.Book.GetPrintArea(mWs.SheetIndex)
            End Get
            Set(ByVal value As String)
                If value = "" Then
                    mWs.Book.RemovePrintArea(mWs.SheetIndex)
                Else
                    mWs.Book.SetPrintArea(mWs.SheetIndex, value.Replace("$", ""))
                End If
            End Set
        End Property
        ''' <summary>Rows repeated on each page, as "$1:$3"; "" clears them.</summary>
        Public Property PrintTitleRows As String
            Get
                Dim hs As NPOI.SS.Util.CellRangeAddress = Sheet.RepeatingRows
                If hs Is Nothing Then Return ""
                Return "$" & (hs.FirstRow + 1) & ":$" & (hs.LastRow + 1)
            End Get
            Set(ByVal value As String)
                If value = "" Then
                    Sheet.RepeatingRows = Nothing
                Else
                    Dim hs() As String = value.Replace("$", "").Split(":"c)
                    Sheet.RepeatingRows = New NPOI.SS.Util.CellRangeAddress(CInt(hs(0)) - 1, CInt(hs(hs.Length - 1)) - 1, -1, -1)
                End If
            End Set
        End Property
    End Class

    ''' <summary>The window of a workbook: View 2 is the page-break preview, 1 the normal view; Zoom in percent.</summary>
    Public Class Window
        Private ReadOnly mBook As Workbook

        Friend Sub New(ByVal bk As Workbook)
            mBook = bk
        End Sub

        Private ReadOnly Property Sheet As ISheet
            Get
                Return mBook.Book.GetSheetAt(mBook.Book.ActiveSheetIndex)
            End Get
        End Property

        Public Property View As Integer
            Get
                If TypeOf Sheet Is NPOI.HSSF.UserModel.HSSFSheet Then Return If(CType(Sheet, NPOI.HSSF.UserModel.HSSFSheet).Sheet.WindowTwo.SavedInPageBreakPreview, 2, 1)
                Return If(CType(Sheet, NPOI.XSSF.UserModel.XSSFSheet).GetCTWorksheet().sheetViews.GetSheetViewArray(0).view = NPOI.OpenXmlFormats.Spreadsheet.ST_SheetViewType.pageBreakPreview, 2, 1)
            End Get
            Set(ByVal value As Integer)
                If TypeOf Sheet Is NPOI.HSSF.UserModel.HSSFSheet Then
                    CType(Sheet, NPOI.HSSF.UserModel.HSSFSheet).Sheet.WindowTwo.SavedInPageBreakPreview = (value = 2)
                Else
                    CType(Sheet, NPOI.XSSF.UserModel.XSSFSheet).GetCTWorksheet().sheetViews.GetSheetViewArray(0).view = If(value = 2, NPOI.OpenXmlFormats.Spreadsheet.ST_SheetViewType.pageBreakPreview, NPOI.OpenXmlFormats.Spreadsheet.ST_SheetViewType.normal)
                End If
            End Set
        End Property

        Public WriteOnly Property Zoom As Integer
            Set(ByVal value As Integer)
                Sheet.SetZoom(value)
            End Set
        End Property
    End Class
End Namespace
