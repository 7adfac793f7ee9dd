' Fills printable FlexGrid reports from data held on other forms. One routine lays out a 13-row
' block for each mix-proportion row, pasting a copied template block below each filled one and
' adding a page break after every second block. The other two replace brace-delimited placeholder
' texts in FCGXT.Grid1 with values from FDJK.BG_DJJS, or from FFJK.BG_FJJS and FFJK's controls,
' and pass cells through CGXTR. Each turns AutoRedraw off while writing and back on with a Refresh
' at the end. Under On Error Resume Next any failing statement is skipped and the routine carries
' on.
Option Strict Off
Option Explicit On

Imports ADODB.DataTypeEnum
Imports ADODB.FieldAttributeEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.ParameterAttributesEnum
Imports ADODB.CommandTypeEnum
Imports ADODB.ParameterDirectionEnum
Imports ADODB.CursorOptionEnum
Imports ADODB.ObjectStateEnum
Imports ADODB.EventReasonEnum
Imports ADODB.EventStatusEnum
Imports ADODB.ConnectPromptEnum
Imports System.Math
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the mix detail report: each row of FHNTK.BG_HNT whose column 1 is not empty becomes
    ''' one 13-row block, block f starting at row 1 + f*13, so the third entry (f = 2) starts at row
    ''' 27.
    ''' </summary>
    Sub Hntsjjp()
        On Error Resume Next
        
        With Grid1
        
        .OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\混凝土表格\混凝土砂浆级配明细表.flx")
        
        .AutoRedraw = False
        
        .Refresh()
        ' Rows 1 to 13, columns 1 to 7 of the freshly loaded template are copied so that the same
        ' blank block can be pasted below each filled one.
        .Range(1, 1, 13, 7).SelectCells()
        .Selection.CopyData()
        .Cell(0, 0).SetFocus() : End With
        
        Dim clxx() As String, k As Short, jpsj() As Object
        
        With FrmMAIN.BG_SJCL
            Dim f As Short
            For j = 1 To FHNTK.BG_HNT.Rows - 1
                If FHNTK.BG_HNT.Cell(j, 1).Text <> "" Then
                    Grid1.Cell(3 + f * 13, 1).Text = "级配名称：" & FHNTK.BG_HNT.Cell(j, 3).Text & FHNTK.BG_HNT.Cell(j, 4).Text
                    Grid1.Cell(3 + f * 13, 7).Text = FHNTK.BG_HNT.Cell(j, 11).Text & "元/m3"
                    ' Column 12 holds a comma-separated list read in threes: material name, then
                    ' two numbers whose product, rounded to 3 places, becomes the quantity in
                    ' column 3; for example "x,0.5,400" gives 200.
                    jpsj = Split(FHNTK.BG_HNT.Cell(j, 12).Text, ",")
                    ' The bound Length / 3 - 1 is a Double, so 9 items give t = 0 to 2 and 8 items
                    ' give t = 0 to 1, dropping an incomplete trailing group; material t goes to
                    ' row 5 + t of the block.
                    For t = 0 To jpsj.Length / 3 - 1
                        Grid1.Cell(5 + t + f * 13, 1).Text = jpsj(t * 3)
                        Grid1.Cell(5 + t + f * 13, 3).Text = Round(Val(jpsj(t * 3 + 1)) * Val(jpsj(t * 3 + 2)), 3)
                        ' The lookup and writes below repeat once per data row of FCLK.GRID1 with
                        ' the same result; only the column 7 test depends on k, so column 7 is
                        ' filled when at least one of those rows has a positive column 5. With no
                        ' data rows there, columns 2 and 4 to 7 stay as in the template.
                        For k = 1 To FCLK.GRID1.Rows - 1
                            ' CGCLCX returns fields joined by ┆: fields 0 and 1 make column 2,
                            ' fields 3 and 4 go to columns 4 and 5, and each of those times the
                            ' quantity, rounded to 2 places, gives columns 6 and 7.
                            clxx = CGCLCX(Grid1.Cell(5 + t + f * 13, 1).Text).Split("┆"c)
                            Grid1.Cell(5 + t + f * 13, 2).Text = clxx(0) & clxx(1)
                            Grid1.Cell(5 + t + f * 13, 4).Text = clxx(3)
                            Grid1.Cell(5 + t + f * 13, 5).Text = clxx(4)
                            Grid1.Cell(5 + t + f * 13, 6).Text = Round(Grid1.Cell(5 + t + f * 13, 3).DoubleValue * Grid1.Cell(5 + t + f * 13, 4).DoubleValue, 2)
                            If FCLK.GRID1.Cell(k, 5).DoubleValue > 0 Then Grid1.Cell(5 + t + f * 13, 7).Text = Round(Grid1.Cell(5 + t + f * 13, 3).DoubleValue * Grid1.Cell(5 + t + f * 13, 5).DoubleValue, 2)
                        Next
                        ' Row 12 of the block takes columns 9 and 10 of the source row; a zero or
                        ' non-numeric column 10 leaves its cell blank.
                        Grid1.Cell(12 + f * 13, 6).Text = FHNTK.BG_HNT.Cell(j, 9).Text
                        Grid1.Cell(12 + f * 13, 7).Text = FHNTK.BG_HNT.Cell(j, 10).Text
                        If Val(Grid1.Cell(12 + f * 13, 7).Text) = 0 Then Grid1.Cell(12 + f * 13, 7).Text = ""
                    Next
                    ' The fixed break rows 26, 52 … 156 all equal f*13, the same as the general
                    ' rule used past 12, so each even f adds a break at the last row of the block
                    ' just filled.
                    f = f + 1
                    ' Two blocks are 26 rows, so a page break follows every second block.
                    If f = 2 Then Grid1.HPageBreaks.Add(26)
                    If f = 4 Then Grid1.HPageBreaks.Add(52)
                    If f = 6 Then Grid1.HPageBreaks.Add(78)
                    If f = 8 Then Grid1.HPageBreaks.Add(104)
                    If f = 10 Then Grid1.HPageBreaks.Add(130)
                    If f = 12 Then Grid1.HPageBreaks.Add(156)
                    If f > 12 And f Mod 2 = 0 Then Grid1.HPageBreaks.Add(f * 13)
                    ' The grid grows by 13 and the copied template is pasted at the start of the
                    ' next block, so one empty block always follows the last filled one.
                    Grid1.Rows = Grid1.Rows + 13
                    Grid1.Range(1 + f * 13, 1, 1 + f * 13, 1).SelectCells()
                    Grid1.Selection.PasteData()
                    Grid1.Cell(0, 0).SetFocus()

                End If
            Next
        End With
        With Grid1
        ' Removes that trailing empty block.
        .Rows = .Rows - 13
        .DefaultRowHeight = 30
        .Locked = False
        .AutoRedraw = True
        .Refresh()
        End With
    End Sub


    ''' <summary>
    ''' Fills the unit price sheet: each placeholder cell in FCGXT.Grid1 is replaced from
    ''' FDJK.BG_DJJS, where column 3 holds values and column 4 percentage weights.
    ''' </summary>
    Sub Djjs()
        On Error Resume Next
        Grid1.AutoRedraw = False
        With FDJK.BG_DJJS
            Dim dj1xj As Double, dj2xj As Double
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{DJ1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(2, 3).Text
                        ' Weighted amount = value × weight / 100 rounded to 3 places, e.g. 1.25
                        ' and 40 give 0.5; it is kept in dj1xj for the total.
                        Case "{DJ10}" : dj1xj = Round(.Cell(2, 3).DoubleValue * .Cell(2, 4).DoubleValue / 100, 3) : FCGXT.Grid1.Cell(m, n).Text = dj1xj
                        Case "{DWDJ}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(3, 3).Text
                        Case "{GYSH}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(4, 3).Text
                        Case "{CNSH}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(5, 3).Text
                        Case "{CNWHF}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(6, 3).Text
                        Case "{DWJSGS}"
                            ' Writes the calculation as text, not a number: rows 3 to 6 holding 1,
                            ' 5, 2 and 0.1 give "1/((1- 5%)*(1-2%))+0.1".
                            FCGXT.Grid1.Cell(m, n).Text = .Cell(3, 3).Text & "/((1- " & .Cell(4, 3).Text & "%)*(1-" & .Cell(5, 3).Text & "%))+" & .Cell(6, 3).Text
                        Case "{DJ2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(8, 3).Text
                        Case "{DJ20}" : dj2xj = Round(.Cell(8, 3).DoubleValue * .Cell(8, 4).DoubleValue / 100, 3) : FCGXT.Grid1.Cell(m, n).Text = dj2xj
                        Case "{FDJXH1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(9, 3).Text
                        Case "{FDJTBF1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(10, 3).Text
                        Case "{FDJLQSFY1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(11, 3).Text
                        Case "{FDJRL1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(12, 3).Text
                        Case "{FDJTBSJ1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(13, 3).Text
                        Case "{SJLYXS1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(14, 3).Text
                        Case "{CLXS1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(15, 3).Text
                        Case "{CYDL1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(16, 3).Text
                        Case "{FDJSHL1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(17, 3).Text
                        Case "{FDJWHF1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(18, 3).Text
                        Case "{FDJJSGS}"
                            ' The second formula text is built the same way from rows 10 to 18.
                            FCGXT.Grid1.Cell(m, n).Text = .Cell(10, 3).Text & "/(" & .Cell(12, 3).Text & "*" & .Cell(13, 3).Text & "*" & .Cell(15, 3).Text & "*(1-" & .Cell(16, 3).Text & "%)*(1-" & .Cell(17, 3).Text & "%))+" & .Cell(18, 3).Text & "+" & .Cell(11, 3).Text
                        Case "{DJ3}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(20, 3).Text
                        Case "{FDJXH2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(21, 3).Text
                        Case "{FDJTBF2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(22, 3).Text
                        Case "{FDJLQSFY2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(23, 3).Text
                        Case "{FDJRL2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(24, 3).Text
                        Case "{FDJTBSJ2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(25, 3).Text
                        Case "{SJLYXS2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(26, 3).Text
                        Case "{CLXS2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(27, 3).Text
                        Case "{CYDL2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(28, 3).Text
                        Case "{FDJSHL2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(29, 3).Text
                        Case "{FDJWHF2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(30, 3).Text
                        Case "{ZHDJ}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(31, 3).Text
                        Case "{QZ1}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(2, 4).Text
                        ' The weight as a fraction, e.g. 40 becomes 0.4.
                        Case "{QZ11}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(2, 4).DoubleValue / 100
                        Case "{QZ2}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(8, 4).Text
                        Case "{QZ22}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(8, 4).DoubleValue / 100
                        Case "{QZ3}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(20, 4).Text
                        Case "{QZ33}" : FCGXT.Grid1.Cell(m, n).Text = .Cell(20, 4).DoubleValue / 100
                    End Select
                Next
            Next
            ' {SGDJ} is handled in a second pass so that dj1xj and dj2xj are set wherever their
            ' placeholders sit; if {DJ10} or {DJ20} is absent they stay 0 and drop out. The third
            ' term comes straight from row 20, e.g. 0.5 + 0.3 + 0.25 = 1.05.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{SGDJ}" : FCGXT.Grid1.Cell(m, n).Text = Round(dj1xj + dj2xj + Round(.Cell(20, 3).DoubleValue * .Cell(20, 4).DoubleValue / 100, 3), 2)
                    End Select
                Next
            Next
        End With
        ' CGXTR runs over every cell of Grid1 after all replacements, skipping row 0 and column 0
        ' as the loops above do.
        For m = 1 To Grid1.Rows - 1
            For n = 1 To Grid1.Cols - 1
                Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
            Next
        Next
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub


    ''' <summary>
    ''' Turns one template row of FCGXT.Grid1 into one row per data row of FFJK.BG_FJJS, then fills
    ''' summary placeholders.
    ''' </summary>
    Sub Fjjs()
        On Error Resume Next
        FCGXT.Grid1.AutoRedraw = False
        pd = False
        ' The template row is the first row, scanning top to bottom and left to right, with a
        ' {KYJXH} cell; m keeps that row after Exit For. If none is found, m ends at Rows and pd
        ' stays False.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{KYJXH}" Then
                    pd = True : Exit For
                End If
            Next
            If pd = True Then Exit For
        Next
        LSH = 0
        With FFJK.BG_FJJS
            For i = 1 To .Rows - 1
                LSH = LSH + 1
                ' Inserting at m + LSH - 1 pushes the template down to m + LSH, which is copied
                ' into the new row before its placeholders are filled; with the template at row 8
                ' the first entry lands on row 8, the second on row 9, and the template moves to
                ' 10.
                FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text
                        ' The running number LSH starts at 1 for the first data row.
                        Case "{XH}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = LSH
                        Case "{FQMC}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 1).Text
                        ' An empty column 2 blanks the {KYJXH}, {DJ} and {XJ} cells; otherwise
                        ' this cell joins column 2 and column 6 with a carriage return and fixed
                        ' label text.
                        Case "{KYJXH}" : If .Cell(i, 2).Text <> "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 2).Text & vbCr & "台班费" & .Cell(i, 6).Text & "元" Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                        Case "{TS}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 3).Text
                        Case "{DJ}" : If .Cell(i, 2).Text <> "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 4).Text Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                        Case "{QZ}" : FCGXT.Grid1.Cell(m + LSH - 1, n).Text = .Cell(i, 5).Text
                        ' Value × weight / 100 shown with 3 decimals, e.g. 250 and 20 give 50.000.
                        Case "{XJ}" : If .Cell(i, 2).Text <> "" Then FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FormatNumber(.Cell(i, 4).DoubleValue * .Cell(i, 5).DoubleValue / 100, 3) Else FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                    End Select
                Next
            Next
            ' Deletes the template, now directly below the last filled row; with no data rows LSH
            ' is 0 and row m itself is removed.
            FCGXT.Grid1.Row(m + LSH).Delete()
            ' CGXTR runs before the summary placeholders below are filled, so the values taken
            ' from FFJK's controls are written without passing through it.
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
                Next
            Next
            For m = 1 To FCGXT.Grid1.Rows - 1
                For n = 1 To FCGXT.Grid1.Cols - 1
                    Select Case FCGXT.Grid1.Cell(m, n).Text
                        Case "{SSL}" : FCGXT.Grid1.Cell(m, n).Text = FFJK.DomainUpDown2.Text
                        Case "{SJXS}" : FCGXT.Grid1.Cell(m, n).Text = FFJK.TextBox10.Text
                        Case "{NLXS}" : FCGXT.Grid1.Cell(m, n).Text = FFJK.TextBox18.Text
                        Case "{TXF}" : FCGXT.Grid1.Cell(m, n).Text = FFJK.TextBox22.Text
                        Case "{FJHJ}" : FCGXT.Grid1.Cell(m, n).Text = FFJK.Label41.Text
                    End Select
                Next
            Next

            FCGXT.Grid1.AutoRedraw = True
            FCGXT.Grid1.Refresh()
        End With
    End Sub

End Class
