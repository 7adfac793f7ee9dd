' Exports a bid from the application's grids to an XML file in two passes. out streams the header,
' the summary tables, the Rcjhz resource summary and the Jyxx trailer through an XmlTextWriter,
' and writes the Qdxm, Csxm and Qtxm sections empty. After the writer closes, adddata runs
' ExportDBQD, CSXM and QTXM; each reloads the file into the shared xmldoc, fills one section from
' the FXMQD.GridM tree, and saves it. PUBRCJID must run before writing: it numbers the included
' resource rows, and that number, held in each row's column 1 Tag, becomes RcjId and is the ID
' that GetBasicPrice returns for cross-references. zjqd and zjfb build one element into the shared
' elem field, which the caller must append before the next build overwrites it.
Imports FlexCell
Imports System.Xml
Imports System.Web.HttpUtility
Imports System.Security.SecurityElement
Public Class hzajBid
    ''' <summary>
    ''' Shared DOM for the second pass. Every section method reloads it from the output path, so it
    ''' holds only what the last Load read plus the elements appended since.
    ''' </summary>
    Public xmldoc As New XmlDocument
    ''' <summary>
    ''' Section element (Qdxm, Csxm or Qtxm) that the current section method appends its top-level
    ''' rows to.
    ''' </summary>
    Public nd As XmlNode
    Public nd1 As XmlNode
    Public nd2 As XmlNode
    Public nd3 As XmlNode
    Public nd4 As XmlNode
    ''' <summary>
    ''' Element most recently built by zjqd, zjfb, ExportQdBasiclist or ExportDE. Callers append it
    ''' right after the build, because the next build replaces it.
    ''' </summary>
    Dim elem As XmlElement
    Dim elem1 As XmlElement
    Dim elem2 As XmlElement
    Public xh As String = ""
    ''' <summary>
    ''' Writes the bid file at path LJ, then runs the second pass, the schema check and the user
    ''' prompt. The writer is created before the Try. If anything throws inside the Try, Finally
    ''' closes the file and the exception propagates, so adddata and the check never run.
    ''' </summary>
    Public Sub out(ByVal LJ As String)

        Dim str As XmlTextWriter
        str = New XmlTextWriter(LJ, System.Text.Encoding.GetEncoding("UTF-8")) '生成XML文档说明信息(编码集为"UTF-8")
        Try
        ' These calls run before the numbering, and every value written below reads the grids as
        ' they leave them.
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        ' Numbers the resource rows now, so the Rcjhz section and every PbZc reference written
        ' later see the same IDs.
        PUBRCJID()
        Tenderfrm.ProgressBar1.Value = 0
        str.Formatting = 1    '设置XML文档元素的缩进方式，在此为自动索引
        str.WriteStartDocument()  '生成XML文件头信息
        str.WriteStartElement("JingJiBiao") '生成一个根标记(不带属性)
        str.WriteAttributeString("Gcbh", "")  '生成元素属性(工程编号)
        ' Header values come from Grid8: GetPRowbyCode finds the row for a code, and column 2
        ' holds the value.
        str.WriteAttributeString("Gcmc", FrmMAIN.Grid8.Cell(GetPRowbyCode("GCMC"), 2).Text)  '生成元素属性(工程名称)
        str.WriteAttributeString("Htbh", FrmMAIN.Grid8.Cell(GetPRowbyCode("HTBH"), 2).Text)  '生成元素属性(合同编号)
        str.WriteAttributeString("Version", "1.0")  '生成元素属性（版本号）
        str.WriteStartElement("TouBiaoXx") '生成标记
        str.WriteAttributeString("Tbr", FrmMAIN.Grid8.Cell(GetPRowbyCode("TBRMC"), 2).Text)  '生成元素属性(投标人)
        ' The bid total is row 1 column 17 plus column 18, formatted with no decimals, a leading
        ' zero, a plain minus sign and no digit grouping, so 1234567.6 is written as 1234568.
        str.WriteAttributeString("Tbzj", FormatNumber(FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue, 0, TriState.True, TriState.False, TriState.False))  '生成元素属性(投标造价)
        str.WriteAttributeString("TbrDb", FrmMAIN.Grid8.Cell(GetPRowbyCode("FRDB"), 2).Text) '投标人代表
        str.WriteAttributeString("Bzr", FrmMAIN.Grid8.Cell(GetPRowbyCode("BZRY"), 2).Text) '编制
        str.WriteAttributeString("BzSj", FrmMAIN.Grid8.Cell(GetPRowbyCode("BZSJ"), 2).Text) '编制时间
        str.WriteEndElement() '结束标记
        Tenderfrm.ProgressBar1.Value = 10
        Dim Dog_Val As String
        Dim myrow As Short
        Dim myXMQD As Grid
        myXMQD = FXMQD.GridM
        str.WriteStartElement("Gcxx") '生成工程信息标记
        str.WriteStartElement("Gczjhzb")
        str.WriteStartElement("GczjhzbMx")
        str.WriteAttributeString("Xh", "1")  '生成元素属性(序号)
        str.WriteAttributeString("Mc", FrmMAIN.Grid8.Cell(GetPRowbyCode("GCMC"), 2).Text)  '生成元素属性(名称)
        str.WriteAttributeString("Je", FormatNumber(myXMQD.Cell(1, 17).DoubleValue + myXMQD.Cell(1, 18).DoubleValue, 0, TriState.True, TriState.False, TriState.False))  '生成元素属性(金额)
        str.WriteAttributeString("Bz", "")  '生成元素属性(备注)
        str.WriteAttributeString("Xmlb", "0")  '生成元素属性(项目类别)
        str.WriteEndElement() '结束标记 GczjhzbMx
        str.WriteEndElement() '结束标记
        Tenderfrm.ProgressBar1.Value = 20
        str.WriteStartElement("Gclqdhzb") '生成工程量清单汇总表
        ' Only rows whose column 21 Tag is exactly one character long are listed. Their Je is the
        ' raw double sum of columns 17 and 18, not formatted like the totals.
        For i = 1 To myXMQD.Rows - 1
            If myXMQD.Cell(i, 21).Tag.ToString.Length = 1 Then
                str.WriteStartElement("GclqdhzbMx")
                str.WriteAttributeString("Xh", myXMQD.Cell(i, 3).Text)  '生成元素属性(序号)
                str.WriteAttributeString("Mc", myXMQD.Cell(i, 6).Text)  '生成元素属性(名称)
                str.WriteAttributeString("Je", myXMQD.Cell(i, 17).DoubleValue + myXMQD.Cell(i, 18).DoubleValue)  '生成元素属性(金额)
                str.WriteAttributeString("Xmlb", myXMQD.Cell(i, 21).Tag)  '生成元素属性(项目类别)
                str.WriteEndElement() '结束标记 GclqdhzbMx
            End If
        Next
        Tenderfrm.ProgressBar1.Value = 30
        ' A closing total row with fixed Xh and Xmlb 6 repeats the row 1 total.
        str.WriteStartElement("GclqdhzbMx")
        str.WriteAttributeString("Xh", "6")  '生成元素属性(序号)
        str.WriteAttributeString("Mc", "合计")  '生成元素属性(名称)
        str.WriteAttributeString("Je", FormatNumber(myXMQD.Cell(1, 17).DoubleValue + myXMQD.Cell(1, 18).DoubleValue, 0, TriState.True, TriState.False, TriState.False))  '生成元素属性(金额)
        str.WriteAttributeString("Xmlb", 6)  '生成元素属性(项目类别)
        str.WriteEndElement() '结束标记 GclqdhzbMx
        str.WriteEndElement() '结束标记 Gclqdhzb
        Tenderfrm.ProgressBar1.Value = 40
        ' These sections are written empty. The second pass finds Qdxm, Csxm and Qtxm under Gcxx
        ' by these exact names and fills them.
        str.WriteStartElement("Qdxm") '生成项目清单
        str.WriteEndElement() '结束标记
        str.WriteStartElement("Csxm") '生成措施项目
        str.WriteEndElement() '结束标记
        str.WriteStartElement("Qtxm") '生成其它项目
        str.WriteEndElement() '结束标记
        str.WriteStartElement("Lxgz") '生成工程类型
        str.WriteEndElement() '结束标记
        Tenderfrm.ProgressBar1.Value = 50
        str.WriteStartElement("Zbgycl") '生成指标工程名称
        str.WriteEndElement() '结束标记
        str.WriteStartElement("Zbgyss") '生成指标工程名称
        str.WriteEndElement() '结束标记
        Tenderfrm.ProgressBar1.Value = 60
        str.WriteStartElement("Rcjhz") '人材机汇总
        ' Renumbers just before the resource loops; with unchanged grids this gives the same IDs
        ' as the earlier call.
        PUBRCJID()
        With FCLK.GRID1 '人工
            For i = 1 To .Rows - 1
                ' A labour/material row is exported when its 用量 quantity is non-zero, its code is
                ' one of the listed fixed codes, or it is marked as a provisional-price material.
                ' This test must stay identical to the one in PUBRCJID, or rows would be written
                ' with a Tag that PUBRCJID did not set.
                If (.Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or
                    .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or
                    .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料") Then
                    str.WriteStartElement("RcjhzMx")
                    str.WriteAttributeString("RcjId", .Cell(i, 1).Tag) 'Guid
                    str.WriteAttributeString("RcjBm", .Cell(i, 1).Text) '编号
                    str.WriteAttributeString("Mc", .Cell(i, 2).Text) '名称
                    str.WriteAttributeString("Ggxh", .Cell(i, 3).Text) '规格型号
                    str.WriteAttributeString("Dw", .Cell(i, 4).Text) '单位
                    str.WriteAttributeString("Ysj", .Cell(i, 5).Text) '预算价
                    str.WriteAttributeString("Dj", .Cell(i, 8).Text) '单价(不含税)
                    ' Rows included only by code or by provisional marking have zero quantity.
                    ' They are written with Sl 1, but Hj still multiplies by the real quantity, so
                    ' their Hj is 0.
                    If (.Cell(i, GRID_COL("用量")).DoubleValue = 0) Then
                        str.WriteAttributeString("Sl", 1) '数量
                    Else
                        str.WriteAttributeString("Sl", .Cell(i, GRID_COL("用量")).Text) '数量
                    End If
                    ' Hj is the column 8 unit price times the quantity, rounded to two places; for
                    ' example, 12.35 × 3 gives 37.05.
                    str.WriteAttributeString("Hj", Math.Round(.Cell(i, 8).DoubleValue * .Cell(i, GRID_COL("用量")).DoubleValue, 2)) '合计
                    str.WriteAttributeString("Bz", .Cell(i, GRID_COL("备注")).Text) '备注
                    str.WriteAttributeString("Rcjlb", GetBasictypeByCode(.Cell(i, 1).Text)) '人材机类别(默认0人材机 、1 材料、2、施工机械、 3 占用资源、4、安拆费及场外运输费、5 置处理费、 9、 其他)
                    str.WriteAttributeString("Pblb", "0") '判别类别
                    str.WriteAttributeString("Hntdj", "") '混凝土等级
                    str.WriteAttributeString("Sndj", "") '坍落度
                    str.WriteAttributeString("Jp", "") '级配
                    str.WriteAttributeString("Shb", "") '石灰土
                    ' These two columns are found by header through GRID_COL and are written as
                    ' numbers.
                    str.WriteAttributeString("sclb", .Cell(i, GRID_COL("安吉SCLB")).DoubleValue) '生产人员
                    str.WriteAttributeString("dfsslb", .Cell(i, GRID_COL("dfsslb")).DoubleValue) '地方材料税率
                    str.WriteAttributeString("Zbclbz", "false") '材料标志
                    str.WriteAttributeString("Zbssbz", "false") '施工机械标志
                    str.WriteAttributeString("Sbbz", "false") '设备标志
                    ' Any non-empty 主材 cell marks the row as a main material.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        str.WriteAttributeString("Zycl", "true") '主要材料
                    Else
                        str.WriteAttributeString("Zycl", "false") '主要材料
                    End If

                    '配比节点
                    If GetBasicType(.Cell(i, 1).Text) <> "1" Then
                        str.WriteStartElement("PbZc")
                        str.WriteEndElement()
                    End If
                    str.WriteEndElement() '结束标记 
                End If
            Next
        End With
        With FHNTK.BG_HNT '混凝土砂浆
            For i = 1 To .Rows - 1
                ' Concrete rows need a quantity and a mix string. PUBRCJID numbers them on
                ' the same test.
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    Dim pbs As String() '配比
                    Dim pdlb As Short '安吉的材料的类别
                    ' Pblb is 1 when column 6 (级配) is empty and 2 when it has a value.
                    If .Cell(i, 6).Text = "" Then pdlb = 1 Else pdlb = 2
                    str.WriteStartElement("RcjhzMx")
                    str.WriteAttributeString("RcjId", .Cell(i, 1).Tag) 'Guid
                    str.WriteAttributeString("RcjBm", .Cell(i, 1).Text) '编号
                    ' The name joins columns 3, 4 and 5 with single spaces, so an empty column
                    ' still leaves its spaces.
                    str.WriteAttributeString("Mc", .Cell(i, 3).Text & " " & .Cell(i, 4).Text & " " & .Cell(i, 5).Text) '名称
                    str.WriteAttributeString("Ggxh", "") '规格型号
                    str.WriteAttributeString("Dw", .Cell(i, 8).Text) '单位
                    str.WriteAttributeString("Ysj", .Cell(i, 9).Text) '预算价
                    str.WriteAttributeString("Dj", .Cell(i, 11).Text) '单价(不含税)
                    str.WriteAttributeString("Sl", .Cell(i, 15).Text) '数量
                    str.WriteAttributeString("Hj", Math.Round(.Cell(i, 11).DoubleValue * .Cell(i, 15).DoubleValue, 2)) '合计
                    str.WriteAttributeString("Bz", .Cell(i, 13).Text) '备注
                    str.WriteAttributeString("Rcjlb", GetBasictypeByCode(.Cell(i, 1).Text)) '人材机类别(默认0人材机 、1 材料、2、施工机械、 3 占用资源、4、安拆费及场外运输费、5 置处理费、 9、 其他)
                    str.WriteAttributeString("Pblb", pdlb) '判别类别
                    str.WriteAttributeString("Hntdj", .Cell(i, 3).Text & " " & .Cell(i, 4).Text) '混凝土等级
                    str.WriteAttributeString("Sndj", .Cell(i, 5).Text) '坍落度
                    str.WriteAttributeString("Jp", .Cell(i, 6).Text) '级配
                    str.WriteAttributeString("Shb", .Cell(i, 7).Text) '石灰土
                    str.WriteAttributeString("sclb", "0") '生产人员
                    str.WriteAttributeString("dfsslb", "0") '地方材料税率
                    str.WriteAttributeString("Zbclbz", "false") '材料标志
                    str.WriteAttributeString("Zbssbz", "false") '施工机械标志
                    str.WriteAttributeString("Sbbz", "false") '设备标志
                    str.WriteAttributeString("Zycl", "false") '主要材料
                    '配比节点
                    str.WriteStartElement("PbZc")
                    If .Cell(i, 12).Text <> "" Then
                        ' Column 12 is a flat comma list read in triples of code, a and b. Each
                        ' component's Sl is a × b rounded to three places, so "X1,0.5,2.4" gives
                        ' one PbZcMx with Sl 1.2 and the RcjId of X1.
                        pbs = Split(.Cell(i, 12).Text, ",")
                        For j = 0 To pbs.Length / 3 - 1
                            str.WriteStartElement("PbZcMx")
                            ' GetBasicPrice returns "ID,price"; only the ID part is written here.
                            str.WriteAttributeString("RcjId", GetBasicPrice(pbs(j * 3)).Split(",").GetValue(0))
                            str.WriteAttributeString("Sl", Math.Round(Val(pbs(j * 3 + 1)) * Val(pbs(j * 3 + 2)), 3))
                            str.WriteEndElement()
                        Next
                    End If
                    str.WriteEndElement()
                    str.WriteEndElement() '结束标记 
                End If
            Next
        End With
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' Same inclusion test as the machine loop in PUBRCJID. J0005 and J0000 rows are
                ' written even with zero quantity, and then their Sl and Hj are 0.
                If (.Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "") Or .Cell(i, 1).Text = "J0005" Or
                    .Cell(i, 1).Text = "J0000" Then
                    Dim pbs As String()
                    str.WriteStartElement("RcjhzMx")
                    str.WriteAttributeString("RcjId", .Cell(i, 1).Tag) 'Guid
                    str.WriteAttributeString("RcjBm", .Cell(i, 1).Text) '编号
                    str.WriteAttributeString("Mc", .Cell(i, 2).Text) '名称
                    str.WriteAttributeString("Ggxh", .Cell(i, 3).Text) '规格型号
                    str.WriteAttributeString("Dw", .Cell(i, 4).Text) '单位
                    str.WriteAttributeString("Ysj", .Cell(i, 5).Text) '预算价
                    str.WriteAttributeString("Dj", .Cell(i, 8).Text) '单价(不含税)
                    ' Unlike the other grids, Sl here is written from the numeric value, not the
                    ' cell text.
                    str.WriteAttributeString("Sl", .Cell(i, 15).DoubleValue) '数量
                    str.WriteAttributeString("Hj", Math.Round(.Cell(i, 8).DoubleValue * .Cell(i, 15).DoubleValue, 2)) '合计
                    str.WriteAttributeString("Bz", "") '备注
                    str.WriteAttributeString("Rcjlb", GetBasictypeByCode(.Cell(i, 1).Text)) '人材机类别(默认0人材机 、1 材料、2、施工机械、 3 占用资源、4、安拆费及场外运输费、5 工程费、6 措施费、 9、 其他)
                    str.WriteAttributeString("Pblb", "3") '判别类别
                    str.WriteAttributeString("Hntdj", "") '混凝土等级
                    str.WriteAttributeString("Sndj", "") '坍落度
                    str.WriteAttributeString("Jp", "") '级配
                    str.WriteAttributeString("Shb", "") '石灰土
                    str.WriteAttributeString("sclb", "0") '生产人员
                    str.WriteAttributeString("dfsslb", "0") '地方材料税率
                    str.WriteAttributeString("Zbclbz", "false") '材料标志
                    str.WriteAttributeString("Zbssbz", "false") '施工机械标志
                    str.WriteAttributeString("Sbbz", "false") '设备标志
                    str.WriteAttributeString("Zycl", "false") '主要材料
                    '配比节点
                    str.WriteStartElement("PbZc")
                    ' A non-empty column 11 adds a component that points at the J0000 row, with
                    ' column 9 as its amount. The forced inclusion of J0000 above keeps that row
                    ' numbered.
                    If .Cell(i, 11).Text <> "" Then
                        str.WriteStartElement("PbZcMx")
                        str.WriteAttributeString("RcjId", GetBasicPrice("J0000").Split(",").GetValue(0))
                        str.WriteAttributeString("Sl", .Cell(i, 9).Text)
                        str.WriteEndElement()
                    End If
                    If .Cell(i, 12).Text <> "" Then
                        ' Column 12 here is read in pairs of code and amount, and a pair with an
                        ' empty amount is skipped. Sl is Val(amount) rounded to three places, so
                        ' "X1,,X2,0.12345" yields only X2, with Sl 0.123.
                        pbs = Split(.Cell(i, 12).Text, ",")
                        For j = 0 To pbs.Length / 2 - 1
                            If pbs(j * 2 + 1) <> "" Then
                                str.WriteStartElement("PbZcMx")
                                str.WriteAttributeString("RcjId", GetBasicPrice(pbs(j * 2)).Split(",").GetValue(0))
                                str.WriteAttributeString("Sl", Math.Round(Val(pbs(j * 2 + 1)), 3))
                                str.WriteEndElement()
                            End If
                        Next
                    End If
                    str.WriteEndElement()
                    str.WriteEndElement() '结束标记 
                End If
            Next
        End With
        ' Closes Rcjhz. The next end closes Gcxx, so Jyxx becomes a sibling of Gcxx under the
        ' root.
        str.WriteEndElement() '结束标记 人材机汇总
        Tenderfrm.ProgressBar1.Value = 70
        str.WriteEndElement() '结束标记
        ' DogNum takes the first eight characters of whatever Dog.ReadData leaves in Dog_Val; Left
        ' returns the whole string if it is shorter.
        Dog.ReadData(4, Dog_Val)
        str.WriteStartElement("Jyxx")
        str.WriteAttributeString("SoftName", "示例科技")
        str.WriteAttributeString("SoftNum", "11")
        str.WriteAttributeString("MacAdress", "11")    '生成元素属性
        str.WriteAttributeString("DogNum", Left(Dog_Val.ToString(), 8))
        str.WriteEndElement() '结束标记
        Tenderfrm.ProgressBar1.Value = 80
        myXMQD = Nothing
        str.WriteEndElement() '结束标记

        str.Flush() '将XML缓冲中内容写入XML文件
        Finally
            ' Closing here releases the file even when writing throws. adddata opens the same path
            ' afterwards, so it must come after the close.
            str.Close() '刷新后，关闭XML生成流
        End Try

        ' Second pass: fills the bill, measure and other-item sections in the closed file.
        adddata(LJ)
        Tenderfrm.ProgressBar1.Value = 100
        ' The result of XMLCHECK.XMLDSX, run against DZJK\hzaj.xsd under the startup folder, is
        ' appended to the log text box.
        Tenderfrm.TextBox2.AppendText("文件：" & LJ & vbCrLf & vbLf & vbCr & XMLCHECK.XMLDSX(LJ, Application.StartupPath & "\DZJK\hzaj.xsd"))
        ' CHECKXML is read here but not set in this class. False is treated as a successful export
        ' and opens the ANCHECK dialog.
        If CHECKXML = False Then
            MsgBox("投标XML生成完成,请进入招标清单检查！")
            Dim checknum As New ANCHECK
            checknum.ShowDialog()
        Else
            MsgBox("投标文件错误，请检查！")
        End If
    End Sub
    ''' <summary>
    ''' Gives each exported resource row a sequence ID in its column 1 Tag. Numbering counts from 1
    ''' across the labour/material, concrete and machine grids in that order, which is also the
    ''' order out writes them. ID is a Short, so numbering past 32767 rows raises an overflow.
    ''' </summary>
    Public Sub PUBRCJID()
        Dim ID As Short = 1
        With FCLK.GRID1 '人工
            For i = 1 To .Rows - 1
                If (.Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or
                    .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or
                    .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料") Then
                    ' Rows that are not included keep whatever Tag they had before.
                    .Cell(i, 1).Tag = ID
                    ID += 1
                End If
            Next
        End With
        With FHNTK.BG_HNT '混凝土砂浆
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    .Cell(i, 1).Tag = ID
                    ID += 1
                End If
            Next
        End With
        With FJXK.GRID1 '机械
            For i = 1 To .Rows - 1
                ' Machine rows are numbered when they have a non-zero quantity and a col 12 mix
                ' string, or when the code is J0005 or J0000, matching the export test.
                If (.Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "") Or .Cell(i, 1).Text = "J0005" Or
                    .Cell(i, 1).Text = "J0000" Then
                    .Cell(i, 1).Tag = ID
                    ID += 1
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Runs the three section writers in order. Each one loads the file saved by the one before, so
    ''' reordering them drops sections. The final Save writes the document once more.
    ''' </summary>
    Public Sub adddata(ByVal LJ As String)
        ExportDBQD(LJ)
        CSXM(LJ)
        QTXM(LJ)
        xmldoc.Save(LJ) '保存文档
    End Sub

    ''' <summary>
    ''' Fills Qdxm from chapters 1 to 3 of the bill tree. For each chapter, GetPositionBySign gives
    ''' its grid row, and m_Root.FindNode(row + 1) gives its tree node, because tree indexes run one
    ''' above grid rows (AbsIndex - 1 converts back). Only direct children at level m + 1 are
    ''' visited. A row with empty column 12 and non-empty column 3 becomes a heading through zjfb
    ''' and recurses; a row that GridQD accepts becomes an item through zjqd. Rows matching neither
    ''' are skipped along with their subtree.
    ''' </summary>
    Public Sub ExportDBQD(ByVal LJ As String) '导出
        Dim myXMQD As Grid
        Dim myrow As Short
        Dim i As Integer, m As Integer
        Dim myNode As Node, mynode2 As Node
        Dim ParentNode As XmlNode
        myXMQD = FXMQD.GridM
        ' With no resolver, Load does not fetch external DTDs or entities referenced by the file.
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(LJ)
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qdxm") '
        i = 1
        Do
            myrow = GetPositionBySign(i)                    '获取章的位置
            mynode2 = m_Root.FindNode(myrow + 1)
            m = mynode2.Level
            For k = 1 To mynode2.ChildrenCount
                myNode = mynode2.Nodes(k)
                If myNode Is Nothing Then
                    Continue For
                Else
                    If myNode.Level = m + 1 Then
                        myrow = myNode.AbsIndex - 1
                        ' The heading test is checked first, so a row that is both a heading and a
                        ' GridQD item is exported as a heading.
                        If ((myXMQD.Cell(myrow, 12).Text = "" And myXMQD.Cell(myrow, 3).Text <> "") Or GridQD(myrow) = True) Then
                            If (myXMQD.Cell(myrow, 12).Text = "" And myXMQD.Cell(myrow, 3).Text <> "") Then
                                zjfb(myrow, i)
                                ' elem holds the element zjfb just built; appending it now, before
                                ' any further build, is what keeps it.
                                ParentNode = nd.AppendChild(elem)
                                If myNode.HasChildren = True Then
                                    AddChildNode(ParentNode, myNode, m + 1, i)
                                End If
                            Else
                                zjqd(myrow, i)
                                ParentNode = nd.AppendChild(elem)
                                ' DE and resource lists are added only for items that have child
                                ' nodes.
                                If myNode.ChildrenCount > 0 Then 'DE下挂人材机
                                    ExportDE(myNode, ParentNode, 0)
                                    ExportQdBasiclist(myNode, ParentNode, myrow) 'de下含人材机
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' i is both the chapter sign and the Xmlb written on every element of that chapter, so
            ' chapter 2 rows get Xmlb 2.
            i = i + 1
        Loop Until i > 3
        xmldoc.Save(LJ)
        myXMQD = Nothing
    End Sub
    ''' <summary>
    ''' Recursive walk below a heading. ALevel is the heading's level, so children must sit at
    ''' ALevel + 1, and headings recurse with their own level. Items get zjqd, then DE and resource
    ''' lists for Xmlb 1 to 3 when they have children, or the two empty measure containers for Xmlb
    ''' 4. For Xmlb 5, items get only the zjqd element, and headings are chosen by the column
    ''' 12/column 3 test rather than QTXM's column 21 Tag test.
    ''' </summary>
    Public Sub AddChildNode(ByVal AParentNode As XmlNode, ByVal ANode As Node, ByVal ALevel As Integer, ByVal AXmlb As Integer)
        Dim Cld As Boolean = False
        Dim myXMQD As Grid
        Dim i As Integer, m As Integer, myRow As Integer
        Dim mynode As Node
        Dim ParentNode As XmlNode
        m = ALevel + 1
        myXMQD = FXMQD.GridM
        For i = 1 To ANode.ChildrenCount
            mynode = ANode.Nodes(i)
            If mynode Is Nothing Then
                Continue For
            Else
                If mynode.Level = m Then
                    myRow = mynode.AbsIndex - 1
                    If ((myXMQD.Cell(myRow, 12).Text = "" And myXMQD.Cell(myRow, 3).Text <> "") Or GridQD(myRow) = True) Then
                        If (myXMQD.Cell(myRow, 12).Text = "" And myXMQD.Cell(myRow, 3).Text <> "") Then
                            zjfb(myRow, AXmlb)
                            ParentNode = AParentNode.AppendChild(elem)
                            If mynode.HasChildren = True Then
                                AddChildNode(ParentNode, mynode, m, AXmlb)
                            End If
                        Else
                            zjqd(myRow, AXmlb)
                            ParentNode = AParentNode.AppendChild(elem)
                            Select Case AXmlb
                                Case 1, 2, 3
                                    If mynode.ChildrenCount > 0 Then 'DE下挂人材机
                                        ExportDE(mynode, ParentNode, 0)
                                        ExportQdBasiclist(mynode, ParentNode, myRow) 'de下含人材机
                                    End If
                                Case 4
                                    CSDE(mynode, ParentNode, 1)
                                    CSBasiclist(mynode, ParentNode, myRow) 'de下含人材机
                            End Select
                        End If
                    End If
                End If
            End If
        Next
        myXMQD = Nothing

    End Sub

    ''' <summary>
    ''' Scans AGridTemp for rows whose columns 1, 2 and 4 equal AMGuid, ABGuid and ABCode. The loop
    ''' does not stop at a match, so it returns the last matching row, or -1 when nothing matches or
    ''' the grid has only its header row.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim myRow As Integer = -1
        Dim i As Integer
        Dim myFIND As Boolean
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    myRow = i
                End If
            Next
        End With
        Return myRow
    End Function
    ''' <summary>
    ''' Appends a Qdxrcjhl list to a bill item from column 37 of grid row row, read as comma pairs
    ''' of resource code and amount. Each entry's RcjId is the ID part of GetBasicPrice, and Rcjhj
    ''' is its price part times the amount, rounded to two places: price 12.5 and amount 2 give 25.
    ''' The list element is appended even when column 37 is empty.
    ''' </summary>
    Public Sub ExportQdBasiclist(ByVal AQdNode As Node, ByVal AQdXmlNode As XmlNode, ByVal row As Short)
        Dim myTempDwmxgrid As Grid
        Dim mycolTemp As Short
        Dim AInt As Integer
        Dim myCol As Short
        Dim myQdRow As Integer
        Dim mybasics As String()
        myTempDwmxgrid = New Grid
        myQdRow = AQdNode.AbsIndex - 1
        elem = xmldoc.CreateElement("Qdxrcjhl")
        Dim ParentNode As XmlNode
        ParentNode = AQdXmlNode.AppendChild(elem) '
        With FXMQD.GridM
            If .Cell(row, 37).Text <> "" Then
                mybasics = .Cell(row, 37).Text.Split(",")
                For i As Integer = 0 To mybasics.Length / 2 - 1
                    elem = xmldoc.CreateElement("QdxrcjhlMx")
                    elem.SetAttribute("RcjId", GetBasicPrice(mybasics(i * 2)).Split(",").GetValue(0))
                    elem.SetAttribute("Rcjhl", Val(mybasics(i * 2 + 1)))
                    elem.SetAttribute("Rcjhj", Math.Round(GetBasicPrice(mybasics(i * 2)).Split(",").GetValue(1) * Val(mybasics(i * 2 + 1)), 2)) '金额
                    elem.SetAttribute("Sbbz", "false")
                    elem.SetAttribute("Jgbz", "false")
                    ParentNode.AppendChild(elem)
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes the DE rows under an item into a Qdxdezj container when lx is 0, or Csxdezj
    ''' otherwise. It reads grid rows myrow + 1 to myrow + Nodes.Count, so the item's children must
    ''' occupy the rows directly after it. Rows whose column 23 fails DEMC, or whose column 41 Tag
    ''' is empty, are skipped.
    ''' </summary>
    Public Sub ExportDE(ByVal AQdNode As Node, ByVal AQdXmlNode As XmlNode, ByVal lx As Short) '输出DE
        Dim ChildQdNode As XmlNode
        Dim ChildRcjNode As XmlNode
        Dim ChildRcjDeNode As XmlNode
        Dim ParentNode As XmlNode
        Dim myrow, i As Integer
        Dim myMdx(), deb() As String
        Dim cld As Boolean = False
        Dim basics() As String, index As Double
        Dim myXMQD As Grid
        If lx = 0 Then elem = xmldoc.CreateElement("Qdxdezj") Else elem = xmldoc.CreateElement("Csxdezj")
        ChildQdNode = AQdXmlNode.AppendChild(elem) 'de下挂人材机
        myXMQD = FXMQD.GridM

        myrow = AQdNode.AbsIndex - 1
        For j = 1 To AQdNode.Nodes.Count
            If DEMC(myXMQD.Cell(myrow + j, 23).Text) <> True Then GoTo TOmyNext
            If myXMQD.Cell(myrow + j, 41).Tag = "" Then GoTo TOmyNext
            If lx = 0 Then elem = xmldoc.CreateElement("QdxdezjMx") Else elem = xmldoc.CreateElement("CsxdezjMx")
            ' Debm and Dw each join two columns with no separator.
            elem.SetAttribute("Debm", myXMQD.Cell(myrow + j, 23).Text + myXMQD.Cell(myrow + j, 5).Text)
            elem.SetAttribute("Mc", Getwz(myXMQD.Cell(myrow + j, 6).Text))
            elem.SetAttribute("Dw", myXMQD.Cell(myrow + j, 28).Text + myXMQD.Cell(myrow + j, 10).Text)
            elem.SetAttribute("Sl", myXMQD.Cell(myrow + j, 12).Text)
            elem.SetAttribute("Dj", myXMQD.Cell(myrow + j, 15).Text)
            elem.SetAttribute("Hj", myXMQD.Cell(myrow + j, 17).Text)
            elem.SetAttribute("Sgcs", myXMQD.Cell(myrow + j, 30).Text)
            ' Column 27 is a comma list read by position: 0 Rgf, 1 Clf, 2 Jxf, 4 Zjf, 5 Csf, 7
            ' Jjf, 9 Lr, 10 Clbc, 12 Sj and 29 Rgbc, so it needs at least 30 fields. Column 25
            ' supplies Csfl, Jjfl, Lrfl and Sjfl at positions 0 to 3.
            deb = myXMQD.Cell(myrow + j, 27).Text.Split(",")
            myMdx = myXMQD.Cell(myrow + j, 25).Text.Split(",")
            elem.SetAttribute("Zjf", deb(4))
            elem.SetAttribute("Rgf", deb(0))
            elem.SetAttribute("Clf", deb(1))
            elem.SetAttribute("Jxf", deb(2))
            elem.SetAttribute("Csf", deb(5))
            elem.SetAttribute("Jjf", deb(7))
            elem.SetAttribute("Lr", deb(9))
            elem.SetAttribute("Lrfl", myMdx(2))
            elem.SetAttribute("Sj", deb(12))
            elem.SetAttribute("Sjfl", myMdx(3))
            elem.SetAttribute("Clbc", deb(10))
            elem.SetAttribute("Rgbc", deb(29))
            ' Bc is the numeric sum of positions 10 and 29; for example, "1.5" and "2" give 3.5.
            elem.SetAttribute("Bc", Val(deb(10)) + Val(deb(29)))
            elem.SetAttribute("Csfl", myMdx(0))
            elem.SetAttribute("Jjfl", myMdx(1))

            ChildRcjDeNode = ChildQdNode.AppendChild(elem)

            If lx = 0 Then elem1 = xmldoc.CreateElement("Qdxdercjhl") Else elem1 = xmldoc.CreateElement("Csxrcjhl")
            ChildRcjNode = ChildRcjDeNode.AppendChild(elem1)
            ' The column 41 Tag holds triples of code, amount and a third field not read here.
            ' Zero amounts are skipped, Rcjhl keeps the amount text, and Rcjhj is price × amount
            ' rounded to two places.
            basics = myXMQD.Cell(myrow + j, 41).Tag.Split(",")
            For index = 0 To basics.Length / 3 - 1
                If Val(basics(index * 3 + 1)) <> 0 Then
                    If lx = 0 Then elem2 = xmldoc.CreateElement("QdxdercjhlMx") Else elem2 = xmldoc.CreateElement("CsxrcjhlMx")

                    elem2.SetAttribute("RcjId", GetBasicPrice(basics(index * 3)).Split(",").GetValue(0))
                    elem2.SetAttribute("Rcjhl", basics(index * 3 + 1))
                    elem2.SetAttribute("Rcjhj", Math.Round(GetBasicPrice(basics(index * 3)).Split(",").GetValue(1) * Val(basics(index * 3 + 1)), 2)) '金额
                    elem2.SetAttribute("Sbbz", "false")
                    elem2.SetAttribute("Jgbz", "false")
                    ChildRcjNode.AppendChild(elem2)
                End If
            Next
TOmyNext:
        Next
        myXMQD = Nothing

    End Sub
    ''' <summary>
    ''' Builds the element for the item at grid row r into elem without appending it: Qdmx for Xmlb
    ''' 1 to 3, CsxmMx for 4 and QtxmMx for 5. The later Select blocks then add the attributes each
    ''' group shares.
    ''' </summary>
    Public Sub zjqd(ByVal r As Short, ByVal Xmlb As Integer) '1 分部分项工程量清单 2  措施项目清单费 3其他项
        Dim myArray() As String
        Dim myXMQD As Grid
        myXMQD = FXMQD.GridM
        Select Case Xmlb
            Case 1, 2, 3
                elem = xmldoc.CreateElement("Qdmx")
                If myXMQD.Cell(r, 25).Text <> "" Then
                    ' Column 25 is read by position. Zjf is the sum of Val of the first three
                    ' fields ("10,20,5,..." gives 35), and Bc is positions 6 plus 11, so at least
                    ' 12 fields are needed. The rate attributes are written as "0" whatever the
                    ' column holds.
                    myArray = myXMQD.Cell(r, 25).Text.Split(",")
                    elem.SetAttribute("Zjf", Val(myArray(0)) + Val(myArray(1)) + Val(myArray(2)))
                    elem.SetAttribute("Rgf", myArray(0))
                    elem.SetAttribute("Clf", myArray(1))
                    elem.SetAttribute("Jxf", myArray(2))
                    elem.SetAttribute("Csf", myArray(3))
                    elem.SetAttribute("Jjf", myArray(4))
                    elem.SetAttribute("Lr", myArray(5))
                    elem.SetAttribute("Lrfl", "0")
                    elem.SetAttribute("Sj", myArray(7))
                    elem.SetAttribute("Sjfl", "0")
                    elem.SetAttribute("Clbc", myArray(6))
                    elem.SetAttribute("Rgbc", myArray(11))
                    elem.SetAttribute("Bc", Val(myArray(6)) + Val(myArray(11)))
                    elem.SetAttribute("Csfl", "0")
                    elem.SetAttribute("Jjfl", "0")

                Else
                    ' With no cost breakdown in column 25, every amount is written as 0.
                    elem.SetAttribute("Zjf", "0")
                    elem.SetAttribute("Rgf", "0")
                    elem.SetAttribute("Clf", "0")
                    elem.SetAttribute("Jxf", "0")
                    elem.SetAttribute("Csf", "0")
                    elem.SetAttribute("Jjf", "0")
                    elem.SetAttribute("Lr", "0")
                    elem.SetAttribute("Lrfl", "0")
                    elem.SetAttribute("Sj", "0")
                    elem.SetAttribute("Sjfl", "0")
                    elem.SetAttribute("Clbc", "0")
                    elem.SetAttribute("Rgbc", "0")
                    elem.SetAttribute("Bc", "0")
                    elem.SetAttribute("Csfl", "0")
                    elem.SetAttribute("Jjfl", "0")
                End If
                elem.SetAttribute("Zyjstk", myXMQD.Cell(r, 19).Text)
                elem.SetAttribute("Xmlb", Xmlb)

            Case 4
                elem = xmldoc.CreateElement("CsxmMx")
                elem.SetAttribute("Xmlb", "0")
                elem.SetAttribute("Zjf", "0")
                elem.SetAttribute("Rgf", "0")
                elem.SetAttribute("Clf", "0")
                elem.SetAttribute("Jxf", "0")
                elem.SetAttribute("Lr", "0")
                elem.SetAttribute("Lrfl", "0")
                elem.SetAttribute("Jsjc", "0")
                elem.SetAttribute("Fl", "0")
                elem.SetAttribute("Cslb", "0")

            Case 5
                elem = xmldoc.CreateElement("QtxmMx")
                elem.SetAttribute("Je", myXMQD.Cell(r, 17).DoubleValue)
                ' Xmlb is the last two characters of the column 21 Tag divided by ten, so a Tag
                ' ending in "52" gives 5.2.
                elem.SetAttribute("Xmlb", Val(Right(myXMQD.Cell(r, 21).Tag, 2)) / 10)

        End Select

        Select Case Xmlb
            Case 1, 2, 3, 4
                elem.SetAttribute("Xmbm", myXMQD.Cell(r, 5).Text)
                elem.SetAttribute("Xmtz", myXMQD.Cell(r, 7).Text)
                elem.SetAttribute("Sl", myXMQD.Cell(r, 12).Text)
        End Select

        Select Case Xmlb
            Case 1, 2, 3
                ' Djzh falls back to the fixed text 估价 when column 33 has no Tag.
                If myXMQD.Cell(r, 33).Tag <> "" Then
                    elem.SetAttribute("Djzh", myXMQD.Cell(r, 33).Tag)
                Else
                    elem.SetAttribute("Djzh", "估价")
                End If
            Case 4, 5
                elem.SetAttribute("Djzh", "")
        End Select


        Select Case Xmlb
            Case 1
                elem.SetAttribute("Zhdj", myXMQD.Cell(r, 15).DoubleValue)
                elem.SetAttribute("Zhhj", myXMQD.Cell(r, 17).DoubleValue)
                elem.SetAttribute("Azdj", "0")
                elem.SetAttribute("Azhj", "0")
                elem.SetAttribute("Sbdj", "0")
                elem.SetAttribute("Sbhj", "0")
            Case 2, 3
                ' Items in groups 2 and 3 read price from columns 15/17 and 16/18 and write the
                ' sums as Zhdj and Zhhj; for example, 100 and 40 give Zhdj 140.
                elem.SetAttribute("Azdj", myXMQD.Cell(r, 15).DoubleValue)
                elem.SetAttribute("Azhj", myXMQD.Cell(r, 17).DoubleValue)
                elem.SetAttribute("Sbdj", myXMQD.Cell(r, 16).DoubleValue)
                elem.SetAttribute("Sbhj", myXMQD.Cell(r, 18).DoubleValue)
                elem.SetAttribute("Zhdj", myXMQD.Cell(r, 15).DoubleValue + myXMQD.Cell(r, 16).DoubleValue)
                elem.SetAttribute("Zhhj", myXMQD.Cell(r, 17).DoubleValue + myXMQD.Cell(r, 18).DoubleValue)

            Case 4
                elem.SetAttribute("Zhdj", myXMQD.Cell(r, 15).DoubleValue)
                elem.SetAttribute("Zhhj", myXMQD.Cell(r, 17).DoubleValue)
        End Select
        elem.SetAttribute("Mc", Getwz(myXMQD.Cell(r, 6).Text))
        ' A "*" in column 3 is written as an empty Xh.
        If myXMQD.Cell(r, 3).Text = "*" Then
            elem.SetAttribute("Xh", "")
        Else
            elem.SetAttribute("Xh", myXMQD.Cell(r, 3).Text)
        End If
        elem.SetAttribute("Dw", myXMQD.Cell(r, 10).Text)
        elem.SetAttribute("Bz", myXMQD.Cell(r, 20).Text)
        myXMQD = Nothing
    End Sub
    ''' <summary>
    ''' Builds a heading element for grid row FB into elem without appending it: QdBt for Xmlb 1 to
    ''' 3, CsxmBt for 4 and QtxmBt for 5. A "*" number is written as an empty Xh.
    ''' </summary>
    Public Sub zjfb(ByVal FB As Short, ByVal Xmlb As Integer)
        Dim mc As String = ""
        Dim myXMQD As Grid
        myXMQD = FXMQD.GridM
        Select Case Xmlb
            Case 1, 2, 3
                elem = xmldoc.CreateElement("QdBt")
                mc = Getwz(myXMQD.Cell(FB, 3).Text)
                If mc = "*" Then
                    elem.SetAttribute("Xh", "")
                Else
                    elem.SetAttribute("Xh", Getwz(myXMQD.Cell(FB, 3).Text))
                End If
                elem.SetAttribute("Xmbm", "")
                elem.SetAttribute("Mc", Getwz(myXMQD.Cell(FB, 6).Text))
                ' The heading total is columns 17 plus 18 as numbers, and both Fbcch and Xmlb
                ' carry the chapter sign.
                elem.SetAttribute("Hj", myXMQD.Cell(FB, 17).DoubleValue + myXMQD.Cell(FB, 18).DoubleValue)
                elem.SetAttribute("Fbcch", Xmlb)
                elem.SetAttribute("Xmlb", Xmlb)
            Case 4
                elem = xmldoc.CreateElement("CsxmBt")
                mc = Getwz(myXMQD.Cell(FB, 3).Text)
                If mc = "*" Then
                    elem.SetAttribute("Xh", "")
                Else
                    elem.SetAttribute("Xh", Getwz(myXMQD.Cell(FB, 3).Text))
                End If
                elem.SetAttribute("Mc", Getwz(myXMQD.Cell(FB, 6).Text))
                elem.SetAttribute("Je", myXMQD.Cell(FB, 17).DoubleValue)
                elem.SetAttribute("Zyjstk", myXMQD.Cell(FB, 19).Text)
                elem.SetAttribute("Bz", myXMQD.Cell(FB, 20).Text)

            Case 5
                elem = xmldoc.CreateElement("QtxmBt")
                mc = Getwz(myXMQD.Cell(FB, 3).Text)
                If mc = "*" Then
                    elem.SetAttribute("Xh", "")
                Else
                    elem.SetAttribute("Xh", Getwz(myXMQD.Cell(FB, 3).Text))
                End If
                elem.SetAttribute("Mc", Getwz(myXMQD.Cell(FB, 6).Text))
                elem.SetAttribute("Je", myXMQD.Cell(FB, 17).Text)
                elem.SetAttribute("Bz", myXMQD.Cell(FB, 20).Text)
                elem.SetAttribute("Djzh", "")
                elem.SetAttribute("Dw", myXMQD.Cell(FB, 10).Text)
                ' Xmlb here is only the last character of the column 21 Tag, unlike zjqd, which
                ' divides the last two characters by ten.
                elem.SetAttribute("Xmlb", Right(myXMQD.Cell(FB, 21).Tag, 1))

        End Select
        myXMQD = Nothing

    End Sub

    ''' <summary>
    ''' Fills Csxm from chapter 4 the same way ExportDBQD fills Qdxm, after reloading the file
    ''' ExportDBQD saved. Direct child items always get the Csxdezj and Csxrcjhl containers from
    ''' CSDE and CSBasiclist, whether or not they have children.
    ''' </summary>
    Public Sub CSXM(ByVal LJ As String)
        Dim myXMQD As Grid
        Dim myrow As Short
        Dim i As Integer, m As Integer
        Dim myNode As Node, mynode2 As Node
        Dim ParentNode As XmlNode
        myXMQD = FXMQD.GridM
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(LJ)
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Csxm") '
        myrow = GetPositionBySign(4)
        mynode2 = m_Root.FindNode(myrow + 1)
        m = mynode2.Level
        i = 4
        For k = 1 To mynode2.ChildrenCount
            myNode = mynode2.Nodes(k)
            If myNode Is Nothing Then
                Continue For
            Else
                If myNode.Level = m + 1 Then
                    myrow = myNode.AbsIndex - 1
                    If ((myXMQD.Cell(myrow, 12).Text = "" And myXMQD.Cell(myrow, 3).Text <> "") Or GridQD(myrow) = True) Then
                        If (myXMQD.Cell(myrow, 12).Text = "" And myXMQD.Cell(myrow, 3).Text <> "") Then
                            zjfb(myrow, i)
                            ParentNode = nd.AppendChild(elem)
                            If myNode.HasChildren = True Then
                                AddChildNode(ParentNode, myNode, m + 1, i)
                            End If
                        Else
                            zjqd(myrow, i)
                            ParentNode = nd.AppendChild(elem)
                            CSDE(myNode, ParentNode, 1)
                            CSBasiclist(myNode, ParentNode, myrow) 'de下含人材机
                        End If
                    End If
                End If
            End If
        Next
        xmldoc.Save(LJ)
        myXMQD = Nothing
    End Sub
    ''' <summary>
    ''' Appends an empty Csxrcjhl element to a measure item.
    ''' </summary>
    Public Sub CSBasiclist(ByVal AQdNode As Node, ByVal AQdXmlNode As XmlNode, ByVal row As Short)
        Dim myTempDwmxgrid As Grid
        Dim mycolTemp As Short
        Dim AInt As Integer
        Dim myCol As Short
        Dim myQdRow As Integer
        Dim mybasics As String()
        Dim ParentNode As XmlNode
        myTempDwmxgrid = New Grid
        myQdRow = AQdNode.AbsIndex - 1
        elem = xmldoc.CreateElement("Csxrcjhl")
        ParentNode = AQdXmlNode.AppendChild(elem) '

    End Sub
    ''' <summary>
    ''' Appends an empty Csxdezj element to a measure item.
    ''' </summary>
    Public Sub CSDE(ByVal AQdNode As Node, ByVal AQdXmlNode As XmlNode, ByVal lx As Short) '输出DE
        Dim ChildQdNode As XmlNode
        Dim ChildRcjNode As XmlNode
        Dim ChildRcjDeNode As XmlNode
        Dim ParentNode As XmlNode
        Dim myrow, i As Integer
        Dim myMdx(), deb() As String
        Dim cld As Boolean = False
        Dim basics() As String, index As Double
        Dim myXMQD As Grid
        elem = xmldoc.CreateElement("Csxdezj")
        ChildQdNode = AQdXmlNode.AppendChild(elem) 'de下挂人材机

    End Sub

    ''' <summary>
    ''' Fills Qtxm from chapter 5, after reloading the file CSXM saved. Rows pass the same filter as
    ''' the other sections. A non-empty column 21 Tag, rather than the column 12/column 3 test,
    ''' makes a direct child a heading; other rows become QtxmMx items with no child lists.
    ''' </summary>
    Public Sub QTXM(ByVal LJ As String)
        Dim myXMQD As Grid
        Dim myrow As Short
        Dim i As Integer, m As Integer
        Dim myNode As Node, mynode2 As Node
        Dim ParentNode As XmlNode
        myXMQD = FXMQD.GridM
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(LJ)
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qtxm") '更目录
        i = 5
        myrow = GetPositionBySign(i)                    '获取章的位置
        mynode2 = m_Root.FindNode(myrow + 1)
        m = mynode2.Level
        For k = 1 To mynode2.ChildrenCount
            myNode = mynode2.Nodes(k)
            If myNode Is Nothing Then
                Continue For
            Else
                If myNode.Level = m + 1 Then
                    myrow = myNode.AbsIndex - 1
                    If ((myXMQD.Cell(myrow, 12).Text = "" And myXMQD.Cell(myrow, 3).Text <> "") Or GridQD(myrow) = True) Then
                        If myXMQD.Cell(myrow, 21).Tag <> "" Then
                            zjfb(myrow, i)
                            ParentNode = nd.AppendChild(elem)
                            If myNode.HasChildren = True Then
                                AddChildNode(ParentNode, myNode, m + 1, i)
                            End If
                        Else
                            zjqd(myrow, i)
                            ParentNode = nd.AppendChild(elem)
                        End If
                    End If
                End If
            End If
        Next
        xmldoc.Save(LJ)
        myXMQD = Nothing
    End Sub


    ''' <summary>
    ''' Returns "ID,price" for a resource code. DM.gljfl gives the code's category, which selects
    ''' the grid to scan: 10 to 29 and 50 the labour/material grid, 30 to 39 the machine grid, and
    ''' 40 and 41 the concrete grid. ID is the column 1 Tag set by PUBRCJID, and price is column 5,
    ''' or column 9 for concrete. The first row with the code wins; an unlisted category or a
    ''' missing code returns Nothing.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Select Case DM.gljfl(Acode)
            Case 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 50
                Dim Row As Integer
                With FCLK.GRID1
                    For Row = 1 To .Rows - 1
                        If .Cell(Row, 1).Text = Acode Then
                            Return .Cell(Row, 1).Tag & "," & .Cell(Row, 5).Text
                        End If
                    Next
                End With
            Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                Dim Row As Integer
                With FJXK.GRID1
                    For Row = 1 To .Rows - 1
                        If .Cell(Row, 1).Text = Acode Then
                            Return .Cell(Row, 1).Tag & "," & .Cell(Row, 5).Text
                        End If
                    Next
                End With
            Case 40, 41
                Dim Row As Integer
                With FHNTK.BG_HNT
                    For Row = 1 To .Rows - 1
                        If .Cell(Row, 1).Text = Acode Then
                            Return .Cell(Row, 1).Tag & "," & .Cell(Row, 9).Text
                        End If
                    Next
                End With
        End Select

    End Function

    Public Function Getwz(ByVal Text As String)
        Escape(Text)
        Return Text
    End Function
End Class
