' Exports the rows of the FXMQD grid and the main form's project name to an indented XML file that
' the user picks, encoded as GB2312. DZBS_zbwj writes a root element with project attributes, then
' one list element holding one item element per grid row. Rows that pass Module1.DEMC on column 23
' also get a quota element, whose resource elements are built from column 31. Those resources are
' written in five passes over the same data, each keeping only the categories DM.gljfl assigns to
' it, so the output is grouped by category rather than by input order. The module-level fields are
' scratch state that this one method reuses across rows and passes.
Imports System.Xml

Module DZBS_OUT_PM
    ''' <summary>
    ''' Category that DM.gljfl returns for the current resource group; it decides which pass writes
    ''' the group, and for categories 21–23 and 31–33 it also picks which xtflsj entry is the price.
    ''' </summary>
    Private DSHFL As Integer
    ''' <summary>
    ''' First holds the raw product of fields 2 and 3, used only to test its sign, then is
    ''' overwritten with the scaled, rounded consumption that gets written.
    ''' </summary>
    Private DEXHL As Double
    ''' <summary>
    ''' Decimal places used when rounding consumption; the control's text is read once, when the
    ''' module's fields are first initialized, so later changes to the control in the same run are
    ''' not seen.
    ''' </summary>
    Private xsw As Integer = FrmMAIN.DomainUpDown1.Text
    Dim NetDog As Dog = New Dog()
    Dim AA() As String
    Dim BB() As String
    ''' <summary>
    ''' Column 26 split on commas; index 0 multiplies categories 10, 20/24/40 and 30/34, indices 1,
    ''' 2 and 3 belong to one category group each, and indices 4 and 5 are extra factors for 10 and
    ''' 30/34.
    ''' </summary>
    Private cell18() As String
    ''' <summary>
    ''' Column 27 split on commas and indexed by category: DSHFL+1 for 21–23 gives indices 22–24,
    ''' and DSHFL-6 for 31–33 gives 25–27.
    ''' </summary>
    Private xtflsj() As String
    Private jbdw As Double
    ''' <summary>
    ''' Nothing is written if the dialog is cancelled.
    ''' </summary>
    Public Sub DZBS_zbwj()
        Try
            Dim saveFileDialog As New SaveFileDialog()
            saveFileDialog.Title = "选定导出路径"
            saveFileDialog.Filter = "电子投标格式(*.xml)|*.xml|all files(*.*)|*.*"
            saveFileDialog.FilterIndex = 1
            saveFileDialog.OverwritePrompt = True
            saveFileDialog.DefaultExt = "xml"
            If saveFileDialog.ShowDialog() = DialogResult.OK Then
                Dim FFN As String = saveFileDialog.FileName
                ' The encoding passed here is also the one named in the XML declaration.
                Dim xmlw As New XmlTextWriter(FFN, System.Text.Encoding.GetEncoding("GB2312"))
                xmlw.Formatting = Formatting.Indented
                ' True makes the declaration carry standalone="yes".
                xmlw.WriteStartDocument(True)
                '写XML根节点
                xmlw.WriteStartElement("电子评标工程")

                '写提示行

                xmlw.WriteAttributeString("硬件信息", NetDog.CurrentNu.ToString)
                xmlw.WriteAttributeString("工程名称", FrmMAIN.Grid8.Cell(3, 2).Text)
                xmlw.WriteAttributeString("版本号", "1.0.0.0")
                xmlw.WriteAttributeString("类别", "电子评标工程")

                xmlw.WriteStartElement("分部工程列表")
                xmlw.WriteAttributeString("类别", "分部工程表")
                ' A fresh brace-wrapped upper-case GUID is made on every export, so two exports of
                ' identical data differ in these codes.
                xmlw.WriteAttributeString("唯一编码", "{" & Guid.NewGuid().ToString.ToUpper & "}")

                With FXMQD.GridM
                    ' The loop starts at 1, so grid row 0 is never exported.
                    For i = 1 To .Rows - 1
                        xmlw.WriteStartElement("清单")
                        xmlw.WriteAttributeString("类别", "分部工程")
                        xmlw.WriteAttributeString("唯一编码", "{" & Guid.NewGuid().ToString.ToUpper & "}")
                        xmlw.WriteAttributeString("项目名称", .Cell(i, 6).Text)
                        xmlw.WriteAttributeString("单位", .Cell(i, 10).Text)
                        xmlw.WriteAttributeString("工程量", .Cell(i, 12).Text)
                        xmlw.WriteAttributeString("建安单价", .Cell(i, 15).Text)
                        xmlw.WriteAttributeString("设备单价", .Cell(i, 16).Text)
                        xmlw.WriteAttributeString("建安合价", .Cell(i, 17).Text)
                        xmlw.WriteAttributeString("设备合价", .Cell(i, 18).Text)
                        xmlw.WriteAttributeString("技术条款编码", .Cell(i, 19).Text)
                        xmlw.WriteAttributeString("备注", .Cell(i, 20).Text)
                        ' Rows failing the DEMC test still get an item element, but it has no
                        ' children.
                        If Module1.DEMC(.Cell(i, 23).Text) = True Then
                            xmlw.WriteStartElement("定额")
                            xmlw.WriteAttributeString("类别", "定额")
                            cell18 = Split(.Cell(i, 26).Text, ",")
                            jbdw = .Cell(i, 28).DoubleValue
                            xtflsj = Split(.Cell(i, 27).Text, ",")
                            ' Column 31 is a flat comma list in groups of five: field 0 is the
                            ' resource code, and fields 2 and 3 are multiplied for the base
                            ' consumption.
                            Dim LEFTZ() As String = .Cell(i, 31).Text.Split(",")
                            ' The bound counts whole groups, for example 10 entries give 10/5-1 =
                            ' 1, so j is 0 and 1; 12 entries give 1.4, so a trailing partial group
                            ' is skipped; an empty column splits into one empty entry, giving -0.8
                            ' and no iterations.
                            For j = 0 To (LEFTZ.Length / 5 - 1)
                                DSHFL = DM.gljfl(LEFTZ(j * 5))
                                ' This first pass writes only category 10 resources, scaled by
                                ' cell18(4), TextBox19, cell18(0), cell18(1) and HBRG.
                                If DSHFL = 10 Then
                                    DEXHL = Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3))
                                    ' A zero or negative product skips the group, and so does a
                                    ' non-numeric field, since Val turns it into 0.
                                    If DEXHL > 0 Then
                                        ' Digit grouping is off so CSng can parse the text back.
                                        ' For example, with fields 2 and 0.5, all multipliers 1
                                        ' and xsw = 3: FormatNumber gives "1.000", CSng gives 1,
                                        ' "0.00#" gives "1.00", and DEXHL becomes 1.
                                        DEXHL = Format(CSng(FormatNumber(Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3)) * Val(cell18(4)) * Val(FrmMAIN.TextBox19.Text) * cell18(0) * cell18(1) * HBRG, xsw, TriState.True, TriState.False, TriState.False)), "0.00#")
                                        ' The lookup returns "┆"-separated fields: 0 and 1 are
                                        ' joined as name and spec, 2 is the unit and 3 the unit
                                        ' price.
                                        AA = CGCLCX(LEFTZ(j * 5)).Split("┆")
                                        xmlw.WriteStartElement("工料机")
                                        xmlw.WriteAttributeString("电算号", LEFTZ(j * 5))
                                        xmlw.WriteAttributeString("名称规格", AA(0) & AA(1))
                                        xmlw.WriteAttributeString("单位", AA(2))
                                        xmlw.WriteAttributeString("单价", AA(3))
                                        xmlw.WriteAttributeString("消耗量", DEXHL)
                                        ' The total is consumption times price rounded to two
                                        ' places, and "0.00##" keeps at least two decimals, e.g.
                                        ' 1.5 × 4 gives "6.00".
                                        xmlw.WriteAttributeString("合计", Format(CDbl(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00##"))
                                        xmlw.WriteEndElement()
                                    End If
                                End If

                            Next
                            For j = 0 To (LEFTZ.Length / 5 - 1)
                                DSHFL = DM.gljfl(LEFTZ(j * 5))
                                Select Case DSHFL
                                    ' Categories 20, 24 and 40 are scaled by TextBox20, cell18(0)
                                    ' and cell18(2); category 40 takes its fields from CGHNTCX
                                    ' instead of CGCLCX.
                                    Case 20, 24, 40
                                        DEXHL = Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3))
                                        If DEXHL > 0 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3)) * Val(FrmMAIN.TextBox20.Text) * cell18(0) * cell18(2), xsw, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            If DSHFL = 40 Then
                                                AA = CGHNTCX(LEFTZ(j * 5)).Split("┆")
                                            Else
                                                AA = CGCLCX(LEFTZ(j * 5)).Split("┆")
                                            End If
                                            xmlw.WriteStartElement("工料机")
                                            xmlw.WriteAttributeString("电算号", LEFTZ(j * 5))
                                            xmlw.WriteAttributeString("名称规格", AA(0) & AA(1))
                                            xmlw.WriteAttributeString("单位", AA(2))
                                            xmlw.WriteAttributeString("单价", AA(3))
                                            xmlw.WriteAttributeString("消耗量", DEXHL)
                                            xmlw.WriteAttributeString("合计", Format(CDbl(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00##"))
                                            xmlw.WriteEndElement()
                                        End If
                                End Select
                            Next
                            For j = 0 To (LEFTZ.Length / 5 - 1)
                                DSHFL = DM.gljfl(LEFTZ(j * 5))
                                Select Case DSHFL
                                    ' These categories get no multipliers, and their price comes
                                    ' from xtflsj rather than the lookup, e.g. category 22 reads
                                    ' index 23.
                                    Case 21, 22, 23
                                        DEXHL = Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3))
                                        If DEXHL > 0 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3)), xsw, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            AA = CGCLCX(LEFTZ(j * 5)).Split("┆")
                                            xmlw.WriteStartElement("工料机")
                                            xmlw.WriteAttributeString("电算号", LEFTZ(j * 5))
                                            xmlw.WriteAttributeString("名称规格", AA(0) & AA(1))
                                            xmlw.WriteAttributeString("单位", AA(2))
                                            xmlw.WriteAttributeString("单价", Val(xtflsj(DSHFL + 1)))
                                            xmlw.WriteAttributeString("消耗量", DEXHL)
                                            ' The total is divided by 100 here, e.g. consumption 3
                                            ' and price 50 give "1.50".
                                            xmlw.WriteAttributeString("合计", Format(CDbl(FormatNumber(DEXHL * Val(xtflsj(DSHFL + 1)) / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00##"))
                                            xmlw.WriteEndElement()
                                        End If
                                End Select
                            Next
                            For j = 0 To (LEFTZ.Length / 5 - 1)
                                DSHFL = DM.gljfl(LEFTZ(j * 5))
                                Select Case DSHFL
                                    ' Categories 30 and 34 are scaled by cell18(5), TextBox21,
                                    ' cell18(0), cell18(3) and HBJX, with fields from CGJXCX.
                                    Case 30, 34
                                        DEXHL = Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3))
                                        If DEXHL > 0 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3)) * Val(cell18(5)) * Val(FrmMAIN.TextBox21.Text) * cell18(0) * cell18(3) * HBJX, xsw, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            AA = CGJXCX(LEFTZ(j * 5)).Split("┆")
                                            xmlw.WriteStartElement("工料机")
                                            xmlw.WriteAttributeString("电算号", LEFTZ(j * 5))
                                            xmlw.WriteAttributeString("名称规格", AA(0) & AA(1))
                                            xmlw.WriteAttributeString("单位", AA(2))
                                            xmlw.WriteAttributeString("单价", AA(3))
                                            xmlw.WriteAttributeString("消耗量", DEXHL)
                                            xmlw.WriteAttributeString("合计", Format(CDbl(FormatNumber(DEXHL * Val(AA(3)), 2, TriState.True, TriState.False, TriState.False)), "0.00##"))
                                            xmlw.WriteEndElement()
                                        End If
                                End Select
                            Next
                            For j = 0 To (LEFTZ.Length / 5 - 1)
                                DSHFL = DM.gljfl(LEFTZ(j * 5))
                                Select Case DSHFL
                                    ' These categories are unscaled like 21–23; the price index is
                                    ' DSHFL-6, so category 33 reads index 27, and the total is
                                    ' again divided by 100.
                                    Case 31, 32, 33
                                        DEXHL = Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3))
                                        If DEXHL > 0 Then
                                            DEXHL = Format(CSng(FormatNumber(Val(LEFTZ(j * 5 + 2)) * Val(LEFTZ(j * 5 + 3)), xsw, TriState.True, TriState.False, TriState.False)), "0.00#")
                                            AA = CGJXCX(LEFTZ(j * 5)).Split("┆")
                                            xmlw.WriteStartElement("工料机")
                                            xmlw.WriteAttributeString("电算号", LEFTZ(j * 5))
                                            xmlw.WriteAttributeString("名称规格", AA(0) & AA(1))
                                            xmlw.WriteAttributeString("单位", AA(2))
                                            xmlw.WriteAttributeString("单价", Val(xtflsj(DSHFL - 6)))
                                            xmlw.WriteAttributeString("消耗量", DEXHL)
                                            xmlw.WriteAttributeString("合计", Format(CDbl(FormatNumber(DEXHL * Val(xtflsj(DSHFL - 6)) / 100, 2, TriState.True, TriState.False, TriState.False)), "0.00##"))
                                            xmlw.WriteEndElement()
                                        End If
                                End Select
                            Next


                            ' This closes the quota element, which exists only inside the DEMC
                            ' branch.
                            xmlw.WriteEndElement()
                        End If
                        ' This closes the item element, which every row gets.
                        xmlw.WriteEndElement()
                    Next

                End With
                ' This closes the list element, and the next line closes the root; Flush and Close
                ' then finish writing the file.
                xmlw.WriteEndElement()
                xmlw.WriteEndElement()
                xmlw.Flush()
                xmlw.Close()
            End If
        Catch ex As Exception
            ' ex.ToString shows the exception type, message and stack trace in the box.
            MsgBox(ex.ToString)
        End Try

    End Sub
End Module
