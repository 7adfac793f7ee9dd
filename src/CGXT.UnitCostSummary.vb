' Expands a single placeholder template row in Grid1 into one output row per qualifying source row
' of FXMQD.GridM, writing labels and cost figures taken from a comma-separated value string stored
' in that grid. DJHZB first finds the template by its {XMMC} cell. For each qualifying source row
' it inserts a blank row above the template, copies the template into it and replaces each
' placeholder cell, such as {XH}, {DW} or {RGF}, with source text or a figure. The argument s
' decides which source rows qualify and which value column is read: column 25 as stored, or column
' 27 divided by column 28. XTGZMS decides how the split fields map onto placeholders. After all
' rows are written the template row is deleted, every cell is passed through CGXTR, and painting
' resumes.
Partial Public Class CGXT
    Inherits Form

    ''' <summary>
    ''' s = 1 writes figures for rows whose column 23 text DEMC rejects and reads column 25 values
    ''' unchanged. s = 2 writes a row for every source row with a non-empty column 3, reading column
    ''' 27 values and dividing them by column 28. For any other s, neither case runs and the method
    ''' ends with AutoRedraw still False, because the lines that turn painting back on sit inside
    ''' cases 1 and 2.
    ''' </summary>
    Public Sub DJHZB(ByVal s As Short)
        ' Errors do not end the method. A field index past the end of arrayM, a Tag that CDbl
        ' cannot read or a failed grid call sends execution to the next statement. A malformed
        ' source row can therefore leave placeholder text or missing figures in its output row
        ' instead of raising an error to the caller.
        On Error Resume Next
        Dim t As Integer = 0 'Tag的判断值
        ' Row index for the Tag lookup scans. As a Short it can count GridM rows only up to 32767.
        Dim j As Short
        ' Set once the template cell is found, so that the outer row scan can stop as well. The
        ' inner Exit For only leaves the column loop.
        Dim bl As Boolean = False
        ' Holds the template row's height, which is used as the minimum height of each generated
        ' row after AutoFit. If no {XMMC} cell is found it stays 0, and the minimum check then
        ' never raises a row.
        Dim MaxRowHeight As Short


        ' Counts the rows inserted so far. After each insert the template sits at row m + eD, and
        ' the next new row goes in at m + eD - 1, directly above the template.
        Dim eD As Double = 0


        ' Holds the Split result of the current source row's value string. Which index feeds which
        ' placeholder depends on both s and XTGZMS.
        Dim arrayM

        ' Painting is suspended while rows are inserted and filled one at a time. It is switched
        ' back on, and the grid refreshed, at the end of case 1 and case 2.
        Grid1.AutoRedraw = False
        Select Case s
            Case 1

                bl = False
                ' Scans row by row from row 1 and column 1 for a cell whose whole text is {XMMC}.
                ' When it is found, m stays on that row and becomes the template position that all
                ' inserts below are counted from. If no cell matches, the loop runs out with m
                ' equal to Rows, one past the last row, and MaxRowHeight stays 0.
                For m = 1 To FCGXT.Grid1.Rows - 1
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                            ' Records the template row's own height. Rows whose names fit on one
                            ' line are raised back to it after AutoFit, so they do not shrink
                            ' below the template's height.
                            MaxRowHeight = FCGXT.Grid1.Row(m).Height
                            bl = True
                            Exit For
                        End If
                    Next
                    If bl Then
                        Exit For
                    End If
                Next

                ' XTGZMS selects the field layout of the value string. Modes 1, 3 and 4 share one
                ' set of placeholders and indices that includes {CSF}, {XMBM}, {CLBC} and {RGBC}.
                ' Mode 2 uses a different set with {QTZJF} and {XCJF} and no {CSF}.
                Select Case XTGZMS
                    Case 1, 3, 4
                        ' With binds every leading-dot call to the source grid FXMQD.GridM,
                        ' including the .Cell(j, ...) reads in the Tag lookup further down.
                        With FXMQD.GridM
                            ' Source rows are read from row 2 onward; lower rows are not treated
                            ' as data in this loop.
                            For i = 2 To .Rows - 1
                                ' A row gets figures here when all three tests pass: DEMC rejects
                                ' its column 23 text, that text is not 引用单价, and columns 3 and 5
                                ' are not both empty. The last test checks the two texts joined
                                ' together, so either column alone being filled is enough. Rows
                                ' failing every test produce no output row in case 1.
                                If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text <> "引用单价" And .Cell(i, 3).Text & .Cell(i, 5).Text <> "" Then
                                    ' For modes 1, 3 and 4, column 25 is split on commas. Indices
                                    ' 0 to 5 feed {RGF}, {CLF}, {JXF}, {CSF}, {JJF} and {LR}.
                                    ' Indices 6 and 11 feed the {BC}, {CLBC} and {RGBC} fields,
                                    ' and indices 7 to 10 feed {SJ} and {ZDY1} to {ZDY3}.
                                    arrayM = Split(.Cell(i, 25).Text, ",")
                                    eD = eD + 1
                                    ' Worked example with the template at m = 5. The first source
                                    ' row gives eD = 1, inserts at row 5 and pushes the template
                                    ' to row 6. The second gives eD = 2, inserts at row 6 and
                                    ' pushes the template to row 7. Output rows therefore appear
                                    ' in source order above a template that moves down by one each
                                    ' time. Row m was found in FCGXT.Grid1 while these inserts
                                    ' address Grid1, so the positions line up only when both names
                                    ' reach the same grid.
                                    Grid1.InsertRow(m + eD - 1, 1)
                                    ' Copies the template row, now at m + eD, across columns 1 to
                                    ' Cols - 1. The new row thereby receives the template's layout
                                    ' and its placeholder texts.
                                    Grid1.Range(m + eD, 1, m + eD, Grid1.Cols - 1).CopyData()
                                    ' Pastes the copied template into the new row at m + eD - 1,
                                    ' twice in a row. The placeholder loop below runs only after
                                    ' both pastes, on a row that matches the template.
                                    For cf = 1 To 2
                                        Grid1.Range(m + eD - 1, 1, m + eD - 1, Grid1.Cols - 1).PasteData()
                                    Next
                                    ' Each cell of the new row is matched on its whole text. Only
                                    ' cells whose text is exactly one of the listed placeholders
                                    ' are replaced; any other text, including text that merely
                                    ' contains a placeholder, is left as it is in this loop.
                                    For n = 1 To FCGXT.Grid1.Cols - 1
                                        Select Case Grid1.Cell(m + eD - 1, n).Text
                                            Case "{XH}"
                                                ' {XH} takes column 3 of the source row. A lone * is
                                                ' turned into an empty cell, and any other text,
                                                ' including empty text, is copied unchanged.
                                                Dim XHstr As String = FXMQD.GridM.Cell(i, 3).Text
                                                Select Case XHstr
                                                    Case "*"
                                                        XHstr = ""
                                                    Case Else
                                                        XHstr = XHstr
                                                End Select
                                                Grid1.Cell(m + eD - 1, n).Text = XHstr
                                            Case "{XMBM}"
                                                Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 5).Text
                                            ' {XMMC} is the only placeholder that changes row
                                            ' height. It writes the column 6 text and then resizes
                                            ' the row to fit it.
                                            Case "{XMMC}"
                                                Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                ' AutoFit sizes the row to the written name. If that
                                                ' makes the row shorter than the template, the
                                                ' height is put back to MaxRowHeight, while names
                                                ' that wrap keep their taller fitted height.
                                                Grid1.Row(m + eD - 1).AutoFit()
                                                If Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                    Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                End If
                                            ' {DW} copies column 10 as text. Like the other label
                                            ' fields, it is not subject to the zero blanking used
                                            ' for figures.
                                            Case "{DW}"
                                                Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                            Case "{RGF}"
                                                ' {RGF} is left empty for the exact text 0.00 or
                                                ' 非数字. Because this is a string comparison, values
                                                ' such as 0, 0.0 or an empty field are copied as
                                                ' they stand rather than blanked.
                                                If arrayM(0) = "0.00" Or arrayM(0) = "非数字" Then
                                                    Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    Grid1.Cell(m + eD - 1, n).Text = arrayM(0)
                                                End If
                                            Case "{CLF}"
                                                ' The remaining stored figures follow the same rule
                                                ' on their own index: the exact text 0.00 gives an
                                                ' empty cell, and anything else is copied as text
                                                ' without reformatting.
                                                If arrayM(1) = "0.00" Then
                                                    Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    Grid1.Cell(m + eD - 1, n).Text = arrayM(1)
                                                End If
                                            Case "{JXF}"
                                                If arrayM(2) = "0.00" Then
                                                    Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    Grid1.Cell(m + eD - 1, n).Text = arrayM(2)
                                                End If
                                            Case "{CSF}"
                                                If arrayM(3) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(3)
                                                End If
                                            Case "{JJF}"
                                                If arrayM(4) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(4)
                                                End If
                                            Case "{LR}"
                                                If arrayM(5) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(5)
                                                End If
                                            Case "{BC}"
                                                ' {BC} adds fields 6 and 11 with Val, so a blank or
                                                ' non-numeric part counts as 0. Example: 12.50 and
                                                ' 3.00 give 15.5, which is written as 15.5 because
                                                ' the Double becomes text without fixed decimals. A
                                                ' sum of exactly 0 leaves the cell empty.
                                                If Val(arrayM(6)) + Val(arrayM(11)) = 0 Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = Val(arrayM(6)) + Val(arrayM(11))
                                                End If
                                            Case "{CLBC}"
                                                ' {CLBC} shows field 6 alone and {RGBC} shows field
                                                ' 11 alone, both through Val. Here 0.00, 0 and an
                                                ' empty field all count as zero and blank the cell,
                                                ' unlike the text test used for the other figures.
                                                If Val(arrayM(6)) = 0 Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = Val(arrayM(6))
                                                End If


                                            Case "{RGBC}"
                                                If Val(arrayM(11)) = 0 Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = Val(arrayM(11))
                                                End If
                                            Case "{SJ}"
                                                ' {SJ} reads index 7, and {ZDY1} to {ZDY3} read
                                                ' indices 8 to 10. Because {BC} and {RGBC} read
                                                ' index 11, a row needs at least 12 comma-separated
                                                ' fields for every placeholder in this branch to be
                                                ' filled.
                                                If arrayM(7) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(7)
                                                End If
                                            Case "{ZDY1}"
                                                If arrayM(8) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(8)
                                                End If
                                            Case "{ZDY2}"
                                                If arrayM(9) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(9)
                                                End If
                                            Case "{ZDY3}"
                                                If arrayM(10) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(10)
                                                End If
                                            Case "{DJ}"
                                                ' {DJ} and {JSTKBM} copy columns 15 and 19 as text,
                                                ' with no zero blanking.
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 15).Text
                                            Case "{JSTKBM}"
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 19).Text
                                        End Select

                                    Next
                                ElseIf DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text = "引用单价" Then

                                    ' A 引用单价 row takes its figures from a different source row.
                                    ' Its column 15 Tag is converted to Integer and used as the
                                    ' key to find that row.
                                    t = .Cell(i, 15).Tag
                                    ' The lookup scans the source rows starting at row 1, so row i
                                    ' itself and the row before the data range are candidates too.
                                    ' It uses the first row whose column 2 Tag equals t. If no row
                                    ' matches, row i produces no output row and eD is unchanged.
                                    For j = 1 To .Rows - 1
                                        ' CDbl turns each candidate Tag into a number before
                                        ' comparing it with t, so the comparison is numeric rather
                                        ' than textual.
                                        If CDbl(.Cell(j, 2).Tag) = t Then
                                            ' Figures come from the matched row j's column 25,
                                            ' while {XH}, {XMBM}, {XMMC}, {DW}, {DJ} and {JSTKBM}
                                            ' below still read row i. The output row keeps row i's
                                            ' own labels and uses row j's figures.
                                            arrayM = Split(.Cell(j, 25).Text, ",")
                                            eD = eD + 1
                                            ' The insert, copy and paste follow the same steps as
                                            ' in the direct branch and share the same eD counter.
                                            ' Referenced rows and direct rows therefore stay in
                                            ' source order in the output.
                                            FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                            FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                            For cf = 1 To 2
                                                FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                            Next

                                            ' The placeholder loop mirrors the direct branch.
                                            ' Number, code, name, unit and text columns come from
                                            ' row i, and every index into arrayM refers to row j's
                                            ' value string.
                                            For n = 1 To FCGXT.Grid1.Cols - 1
                                                Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                    Case "{XH}"
                                                        Dim XHstr As String = FXMQD.GridM.Cell(i, 3).Text
                                                        Select Case XHstr
                                                            Case "*"
                                                                XHstr = ""
                                                            Case Else
                                                                XHstr = XHstr
                                                        End Select
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = XHstr
                                                    Case "{XMBM}"
                                                        Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 5).Text
                                                    Case "{XMMC}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                        FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                        If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                            FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                        End If
                                                    Case "{DW}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                    Case "{RGF}"
                                                        If arrayM(0) = "0.00" Or arrayM(0) = "非数字" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(0)
                                                        End If
                                                    Case "{CLF}"
                                                        If arrayM(1) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(1)
                                                        End If
                                                    Case "{JXF}"
                                                        If arrayM(2) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(2)
                                                        End If
                                                    Case "{CSF}"
                                                        If arrayM(3) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(3)
                                                        End If
                                                    Case "{JJF}"
                                                        If arrayM(4) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(4)
                                                        End If
                                                    Case "{LR}"
                                                        If arrayM(5) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(5)
                                                        End If

                                                    ' {BC} again adds fields 6 and 11 with Val. This
                                                    ' branch has no {CLBC} or {RGBC} case, so those
                                                    ' placeholders keep their text through this loop in
                                                    ' rows built from a referenced row.
                                                    Case "{BC}"
                                                        If Val(arrayM(6)) + Val(arrayM(11)) = 0 Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = Val(arrayM(6)) + Val(arrayM(11))
                                                        End If

                                                    Case "{SJ}"
                                                        If arrayM(7) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(7)
                                                        End If
                                                    Case "{ZDY1}"
                                                        If arrayM(8) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(8)
                                                        End If
                                                    Case "{ZDY2}"
                                                        If arrayM(9) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(9)
                                                        End If
                                                    Case "{ZDY3}"
                                                        If arrayM(10) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(10)
                                                        End If

                                                    Case "{DJ}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 15).Text
                                                    Case "{JSTKBM}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 19).Text
                                                End Select
                                            Next
                                            ' Ends the j scan at the first match. A later row with
                                            ' the same Tag is never used, and exactly one output
                                            ' row is produced for row i.
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End With
                    ' Mode 2 keeps the same insert-and-fill flow but uses a different row test and
                    ' field layout.
                    Case 2
                        With FXMQD.GridM
                            For i = 2 To .Rows - 1
                                ' In this mode only column 3 must be non-empty, and column 5 is
                                ' not checked. The DEMC and 引用单价 tests are the same as in modes 1,
                                ' 3 and 4.
                                If DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text <> "引用单价" And .Cell(i, 3).Text <> "" Then
                                    ' Mode 2 layout of column 25: 0 {RGF}, 1 {CLF}, 2 {JXF}, 3
                                    ' {QTZJF}, 4 {XCJF}, 5 {JJF}, 6 {LR}, 7 {BC}, 8 {SJ}, and 9 to
                                    ' 11 for {ZDY1} to {ZDY3}. A full row therefore needs at least
                                    ' 12 fields.
                                    arrayM = Split(.Cell(i, 25).Text, ",")
                                    eD = eD + 1
                                    FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                    FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                    For cf = 1 To 2
                                        FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                    Next
                                    For n = 1 To FCGXT.Grid1.Cols - 1
                                        ' This mode has no {XMBM} case, so a template cell holding
                                        ' that placeholder is not filled here.
                                        Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                            ' {XH} copies column 3 unchanged, so a lone * is kept
                                            ' in this mode.
                                            Case "{XH}"
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                            Case "{XMMC}"
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                    FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                End If
                                            Case "{DW}"
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                            Case "{RGF}"
                                                ' In mode 2, {RGF} is blanked only for the exact
                                                ' text 0.00, so 非数字 is copied into the grid.
                                                If arrayM(0) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(0)
                                                End If
                                            Case "{CLF}"
                                                If arrayM(1) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(1)
                                                End If
                                            Case "{JXF}"
                                                If arrayM(2) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(2)
                                                End If
                                            Case "{QTZJF}"
                                                If arrayM(3) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(3)
                                                End If
                                            Case "{XCJF}"
                                                If arrayM(4) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(4)
                                                End If
                                            Case "{JJF}"
                                                If arrayM(5) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(5)
                                                End If
                                            Case "{LR}"
                                                If arrayM(6) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(6)
                                                End If
                                            ' {BC} here is one stored field, index 7, checked with
                                            ' the same text test as the other figures. It is not a
                                            ' Val sum.
                                            Case "{BC}"
                                                If arrayM(7) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(7)
                                                End If
                                            Case "{SJ}"
                                                If arrayM(8) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(8)
                                                End If
                                            Case "{ZDY1}"
                                                If arrayM(9) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(9)
                                                End If
                                            Case "{ZDY2}"
                                                If arrayM(10) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(10)
                                                End If
                                            Case "{ZDY3}"
                                                If arrayM(11) = "0.00" Then
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Else
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(11)
                                                End If
                                            Case "{DJ}"
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 15).Text
                                            Case "{JSTKBM}"
                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 19).Text
                                        End Select

                                    Next
                                ElseIf DEMC(.Cell(i, 23).Text) = False And .Cell(i, 23).Text = "引用单价" Then

                                    ' The Tag lookup works as in modes 1, 3 and 4. Figures come
                                    ' from row j's column 25 read with the mode 2 indices, and
                                    ' labels come from row i.
                                    t = .Cell(i, 15).Tag
                                    For j = 1 To .Rows - 1
                                        If CDbl(.Cell(j, 2).Tag) = t Then
                                            arrayM = Split(.Cell(j, 25).Text, ",")
                                            eD = eD + 1
                                            FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                            FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                            For cf = 1 To 2
                                                FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                            Next

                                            ' The placeholder set and indices match the direct
                                            ' mode 2 branch above. Only the row that arrayM was
                                            ' split from differs.
                                            For n = 1 To FCGXT.Grid1.Cols - 1
                                                Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                    Case "{XH}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                    Case "{XMMC}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                        FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                        If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                            FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                        End If
                                                    Case "{DW}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                    Case "{RGF}"
                                                        If arrayM(0) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(0)
                                                        End If
                                                    Case "{CLF}"
                                                        If arrayM(1) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(1)
                                                        End If
                                                    Case "{JXF}"
                                                        If arrayM(2) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(2)
                                                        End If
                                                    Case "{QTZJF}"
                                                        If arrayM(3) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(3)
                                                        End If
                                                    Case "{XCJF}"
                                                        If arrayM(4) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(4)
                                                        End If
                                                    Case "{JJF}"
                                                        If arrayM(5) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(5)
                                                        End If
                                                    Case "{LR}"
                                                        If arrayM(6) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(6)
                                                        End If
                                                    Case "{BC}"
                                                        If arrayM(7) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(7)
                                                        End If

                                                    Case "{SJ}"
                                                        If arrayM(8) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(8)
                                                        End If
                                                    Case "{ZDY1}"
                                                        If arrayM(9) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(9)
                                                        End If
                                                    Case "{ZDY2}"
                                                        If arrayM(10) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(10)
                                                        End If
                                                    Case "{ZDY3}"
                                                        If arrayM(11) = "0.00" Then
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                        Else
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = arrayM(11)
                                                        End If

                                                    Case "{DJ}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 15).Text
                                                    Case "{JSTKBM}"
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 19).Text
                                                End Select
                                            Next
                                            ' Stops at the first row whose Tag matches, so each
                                            ' referenced row adds at most one output row.
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End With
                End Select
                ' The inserts have pushed the template down to m + eD, and this deletes it,
                ' leaving only the generated rows. With no qualifying source rows, eD is 0 and the
                ' template at row m itself is deleted.
                FCGXT.Grid1.Row(m + eD).Delete()
                ' Every cell of the whole grid, not only the new rows, is passed through CGXTR and
                ' replaced by its result. m and n are reused as loop counters here, so the
                ' template position is lost after this point.
                For m = 1 To Grid1.Rows - 1
                    For n = 1 To Grid1.Cols - 1
                        Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
                    Next
                Next
                ' Painting resumes only after the last cell is rewritten, and Refresh then shows
                ' the finished grid in one redraw.
                Grid1.AutoRedraw = True
                Grid1.Refresh()


            Case 2

                bl = False
                ' Repeats the template search from case 1, so this case sets m and MaxRowHeight
                ' for itself. The same result applies if no cell holds {XMMC}: m ends at Rows and
                ' the height floor is 0.
                For m = 1 To FCGXT.Grid1.Rows - 1
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        If FCGXT.Grid1.Cell(m, n).Text = "{XMMC}" Then
                            MaxRowHeight = FCGXT.Grid1.Row(m).Height
                            bl = True
                            Exit For

                        End If
                    Next
                    If bl Then
                        Exit For
                    End If
                Next

                Select Case XTGZMS
                    ' Each source row in this case falls into one of three branches: DEMC accepts
                    ' column 23, column 23 is 引用单价, or neither. Each branch adds at most one
                    ' output row.
                    Case 1, 3, 4 '扩注方法1,3,4
                        With FXMQD.GridM
                            For i = 2 To .Rows - 1
                                ' Only rows with a non-empty column 3 take part; rows with an
                                ' empty column 3 produce nothing in case 2. Unlike case 1, column
                                ' 5 is never checked.
                                If .Cell(i, 3).Text <> "" Then
                                    ' This test is the opposite of case 1's. Rows whose column 23
                                    ' text DEMC accepts get figures here, and case 1 skips exactly
                                    ' those rows.
                                    If DEMC(.Cell(i, 23).Text) Then
                                        ' Figures come from column 27 instead of 25, and each one
                                        ' shown is that value divided by the same row's column 28.
                                        ' Layout for modes 1, 3 and 4: indices 0, 1, 2, 5, 7 and 9
                                        ' feed {RGF}, {CLF}, {JXF}, {CSF}, {JJF} and {LR}. Indices
                                        ' 10 and 29 feed {BC}, and 12, 14, 16 and 18 feed {SJ} and
                                        ' {ZDY1} to {ZDY3}.
                                        arrayM = Split(.Cell(i, 27).Text, ",")
                                        eD = eD + 1
                                        FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                        FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                        Next

                                        For n = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                ' {XH} copies column 3 as it stands; the *
                                                ' substitution from case 1 is not done here.
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                Case "{XMMC}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                    FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                    If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                        FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                    End If
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                Case "{RGF}"
                                                    ' The blank test runs on the stored text before any
                                                    ' division. The exact text 0.00 or 非数字 gives an
                                                    ' empty cell; any other value is converted with Val,
                                                    ' divided and formatted.
                                                    If arrayM(0) = "0.00" Or arrayM(0) = "非数字" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        ' Val of the field divided by column 28 is formatted
                                                        ' with two decimals and a leading zero, with a minus
                                                        ' sign instead of parentheses and without digit
                                                        ' grouping. Example: 1250.00 over 100 gives 12.50,
                                                        ' and 10 over 3 gives 3.33.
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(0)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{CLF}"
                                                    If arrayM(1) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(1)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{JXF}"
                                                    If arrayM(2) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(2)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{CSF}"
                                                    ' The indices here are not consecutive: {CSF} reads
                                                    ' 5, {JJF} reads 7 and {LR} reads 9, skipping 3, 4,
                                                    ' 6 and 8. Placeholders cannot be remapped by
                                                    ' counting positions from case 1.
                                                    If arrayM(5) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(5)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{JJF}"
                                                    If arrayM(7) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(7)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{LR}"
                                                    If arrayM(9) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(9)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{BC}"
                                                    ' {BC} adds fields 10 and 29 with Val before the
                                                    ' zero test and then divides the sum. Example: 8.00
                                                    ' and 2.00 with column 28 at 4 give 2.50. The string
                                                    ' needs at least 30 fields for index 29 to be read.
                                                    If Val(arrayM(10)) + Val(arrayM(29)) = 0 Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber((Val(arrayM(10)) + Val(arrayM(29))) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If

                                                Case "{SJ}"
                                                    If arrayM(12) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(12)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{ZDY1}"
                                                    If arrayM(14) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(14)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{ZDY2}"
                                                    If arrayM(16) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(16)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{ZDY3}"
                                                    If arrayM(18) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(18)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                ' {DJ} copies column 15 as text and is not divided
                                                ' by column 28. Case 2 has no {XMBM} or {JSTKBM}
                                                ' cases, so those placeholders stay unchanged in
                                                ' this loop.
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = .Cell(i, 15).Text
                                            End Select

                                        Next
                                    ' This ElseIf does not repeat the DEMC test, because it is
                                    ' reached only after DEMC has rejected column 23.
                                    ElseIf .Cell(i, 23).Text = "引用单价" Then

                                        ' The Tag lookup works as in case 1, but it reads the
                                        ' matched row's column 27 and divides by that row's column
                                        ' 28.
                                        t = .Cell(i, 15).Tag
                                        For j = 1 To .Rows - 1
                                            If CDbl(.Cell(j, 2).Tag) = t Then

                                                ' Row j's value string is read with the same index
                                                ' layout as the direct branch for modes 1, 3 and 4.
                                                arrayM = Split(.Cell(j, 27).Text, ",")
                                                eD = eD + 1
                                                FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                                FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                                For cf = 1 To 2
                                                    FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                                Next

                                                For n = 1 To FCGXT.Grid1.Cols - 1
                                                    Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                        Case "{XH}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                        Case "{XMMC}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                            FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                            If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                                FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                            End If
                                                        Case "{DW}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                        Case "{RGF}"
                                                            If arrayM(0) = "0.00" Or arrayM(0) = "非数字" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                ' The divisor is .Cell(j, 28), the matched row's own
                                                                ' value, not row i's. With row j at 1250.00 and 50
                                                                ' in its column 28, {RGF} shows 25.00 whatever row i
                                                                ' holds.
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(0)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{CLF}"
                                                            If arrayM(1) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(1)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{JXF}"
                                                            If arrayM(2) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(2)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{CSF}"
                                                            If arrayM(5) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(5)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{JJF}"
                                                            If arrayM(7) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(7)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{LR}"
                                                            If arrayM(9) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(9)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If

                                                        Case "{BC}"
                                                            ' In a referenced row, {BC} reads field 10 alone
                                                            ' with the 0.00 text test and does not add field 29,
                                                            ' unlike the direct branch.
                                                            If arrayM(10) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(10)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If

                                                        Case "{SJ}"
                                                            If arrayM(12) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(12)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{ZDY1}"
                                                            If arrayM(14) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(14)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{ZDY2}"
                                                            If arrayM(16) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(16)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{ZDY3}"
                                                            If arrayM(18) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(18)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If

                                                        Case "{DJ}"
                                                            ' {DJ} still reads column 15 of row i, not of the
                                                            ' matched row.
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = .Cell(i, 15).Text

                                                    End Select
                                                Next
                                                Exit For
                                            End If
                                        Next
                                    Else

                                        ' Rows whose column 23 is neither accepted by DEMC nor
                                        ' 引用单价 still get an output row. It keeps the number, name,
                                        ' unit and {DJ}, and every cost placeholder is cleared to
                                        ' empty text. No arrayM is read, so the split result from
                                        ' an earlier row is not used.
                                        eD = eD + 1
                                        FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                        FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                        Next

                                        ' Each cost placeholder listed in this loop is set to
                                        ' empty, so none of them carries over into the finished
                                        ' grid.
                                        For n = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                Case "{XMMC}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                    FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                    If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                        FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                    End If
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                Case "{RGF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{CLF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{JXF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{CSF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{JJF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{LR}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{BC}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""

                                                Case "{SJ}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{ZDY1}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{ZDY2}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{ZDY3}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""

                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = .Cell(i, 15).Text

                                            End Select
                                        Next

                                    End If
                                End If
                            Next
                        End With

                    ' Mode 2 of case 2 keeps the same three-way split and column 28 division,
                    ' using the mode 2 placeholders.
                    Case 2 '扩注方法2
                        With FXMQD.GridM
                            For i = 2 To .Rows - 1
                                If .Cell(i, 3).Text <> "" Then
                                    If DEMC(.Cell(i, 23).Text) Then
                                        ' Mode 2 layout of column 27: 0 {RGF}, 1 {CLF}, 2 {JXF}, 5
                                        ' {QTZJF}, 7 {XCJF}, 9 {JJF}, 11 {LR}, 12 {BC} and 14
                                        ' {SJ}, with 16, 18 and 20 for {ZDY1} to {ZDY3}. A full
                                        ' row therefore needs at least 21 fields.
                                        arrayM = Split(.Cell(i, 27).Text, ",")
                                        eD = eD + 1
                                        FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                        FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                        Next

                                        For n = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                Case "{XMMC}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                    FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                    If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                        FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                    End If
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                Case "{RGF}"
                                                    ' Only the exact text 0.00 blanks {RGF} in this
                                                    ' mode. A 非数字 value goes through Val, which yields 0
                                                    ' for it, so it is divided and shown as 0.00.
                                                    If arrayM(0) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(0)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{CLF}"
                                                    If arrayM(1) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(1)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{JXF}"
                                                    If arrayM(2) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(2)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{QTZJF}"
                                                    If arrayM(5) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(5)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{XCJF}"
                                                    If arrayM(7) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(7)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{JJF}"
                                                    If arrayM(9) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(9)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{LR}"
                                                    If arrayM(11) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(11)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{BC}"
                                                    ' {BC} is the single field 12 here, tested as text
                                                    ' and then divided. It is not a sum of two fields.
                                                    If arrayM(12) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(12)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{SJ}"
                                                    If arrayM(14) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(14)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{ZDY1}"
                                                    If arrayM(16) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(16)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{ZDY2}"
                                                    If arrayM(18) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(18)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{ZDY3}"
                                                    If arrayM(20) = "0.00" Then
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                    Else
                                                        FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(20)) / .Cell(i, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                    End If
                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = .Cell(i, 15).Text

                                            End Select

                                        Next
                                    ElseIf .Cell(i, 23).Text = "引用单价" Then

                                        ' Same Tag lookup as above. Figures are read from the
                                        ' matched row's column 27 with the mode 2 indices and
                                        ' divided by that row's column 28.
                                        t = .Cell(i, 15).Tag
                                        For j = 1 To .Rows - 1
                                            If CDbl(.Cell(j, 2).Tag) = t Then

                                                arrayM = Split(.Cell(j, 27).Text, ",")
                                                eD = eD + 1
                                                FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                                FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                                For cf = 1 To 2
                                                    FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                                Next

                                                For n = 1 To FCGXT.Grid1.Cols - 1
                                                    Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                        Case "{XH}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                        Case "{XMMC}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                            FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                            If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                                FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                            End If
                                                        Case "{DW}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                        Case "{RGF}"
                                                            If arrayM(0) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                ' As in the other lookups, each division uses the
                                                                ' matched row j's column 28, while label cells come
                                                                ' from row i.
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(0)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{CLF}"
                                                            If arrayM(1) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(1)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{JXF}"
                                                            If arrayM(2) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(2)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{QTZJF}"
                                                            If arrayM(5) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(5)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{XCJF}"
                                                            If arrayM(7) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(7)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{JJF}"
                                                            If arrayM(9) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(9)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{LR}"
                                                            If arrayM(11) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(11)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{BC}"
                                                            If arrayM(12) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(12)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If

                                                        Case "{SJ}"
                                                            If arrayM(14) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(14)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{ZDY1}"
                                                            If arrayM(16) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(16)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{ZDY2}"
                                                            If arrayM(18) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(18)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If
                                                        Case "{ZDY3}"
                                                            If arrayM(20) = "0.00" Then
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                            Else
                                                                FCGXT.Grid1.Cell(m + eD - 1, n).Text = FormatNumber(Val(arrayM(20)) / .Cell(j, 28).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                                                            End If

                                                        Case "{DJ}"
                                                            FCGXT.Grid1.Cell(m + eD - 1, n).Text = .Cell(i, 15).Text
                                                    End Select
                                                Next
                                                ' Leaves the lookup after the first matching Tag, so
                                                ' at most one output row is added per referenced
                                                ' row.
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' Fallback row for mode 2: labels and {DJ} come from row
                                        ' i, and every cost placeholder, including {QTZJF} and
                                        ' {XCJF}, is cleared.
                                        eD = eD + 1
                                        FCGXT.Grid1.InsertRow(m + eD - 1, 1)
                                        FCGXT.Grid1.Range(m + eD, 1, m + eD, FCGXT.Grid1.Cols - 1).CopyData()
                                        For cf = 1 To 2
                                            FCGXT.Grid1.Range(m + eD - 1, 1, m + eD - 1, FCGXT.Grid1.Cols - 1).PasteData()
                                        Next

                                        For n = 1 To FCGXT.Grid1.Cols - 1
                                            Select Case FCGXT.Grid1.Cell(m + eD - 1, n).Text
                                                Case "{XH}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 3).Text
                                                Case "{XMMC}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 6).Text
                                                    FCGXT.Grid1.Row(m + eD - 1).AutoFit()
                                                    If FCGXT.Grid1.Row(m + eD - 1).Height < MaxRowHeight Then
                                                        FCGXT.Grid1.Row(m + eD - 1).Height = MaxRowHeight
                                                    End If
                                                Case "{DW}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = FXMQD.GridM.Cell(i, 10).Text
                                                Case "{RGF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{CLF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{JXF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{QTZJF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{XCJF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{JJF}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{LR}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{BC}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""

                                                Case "{SJ}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{ZDY1}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{ZDY2}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""
                                                Case "{ZDY3}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = ""

                                                Case "{DJ}"
                                                    FCGXT.Grid1.Cell(m + eD - 1, n).Text = .Cell(i, 15).Text

                                            End Select
                                        Next

                                    End If
                                End If
                            Next
                        End With

                End Select
                ' Deletes the template that the inserts pushed to m + eD, by the same position
                ' rule as case 1. With no output rows, this removes the template at m itself.
                Grid1.Row(m + eD).Delete()
                ' Case 2's final pass first turns any cell whose text is exactly 非数字 into an empty
                ' cell, and passes every other cell of the whole grid through CGXTR. A cell
                ' holding only that marker is therefore never passed to CGXTR in this case.
                For m = 1 To Grid1.Rows - 1
                    For n = 1 To Grid1.Cols - 1
                        If Grid1.Cell(m, n).Text = "非数字" Then
                            Grid1.Cell(m, n).Text = ""
                        Else
                            Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
                        End If
                    Next
                Next
                ' Painting resumes only after the final pass, and Refresh then shows the rebuilt
                ' grid in one redraw.
                Grid1.AutoRedraw = True
                Grid1.Refresh()


        End Select


    End Sub

End Class
