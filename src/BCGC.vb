' Saves the open project back to the XML file at Stpath. It first keeps a backup copy next to the
' file and a timestamped copy under the TEMP folder. It then loads that same file, rewrites the
' header section, and rewrites each data section under the node named by the work-type cell.
' Settings and grid contents from many forms are joined into pipe-separated strings, one per grid
' row, and written as child elements named R plus the row index; many of these pass through Safer
' with one of several keys. After the save, the recent-files list is updated and the elapsed time
' is shown in the status bar.
Imports System.IO
Public Class BCGC
    Dim keys As String
    ''' <summary>
    ''' Holds the Timer reading taken when the save starts, and is later overwritten with the
    ''' elapsed seconds shown in the status bar.
    ''' </summary>
    Dim TT As Long
    ''' <summary>
    ''' Position that InRecentFiles returns for the saved path; it decides which recent-files
    ''' routine runs after the save.
    ''' </summary>
    Dim findex As Short
    ''' <summary>
    ''' strzj is reused as the string builder for every section below, so each section must reset or
    ''' overwrite it before use.
    ''' </summary>
    Dim strzj, STRSJ, strcl, strjx, strh As String
    Dim rgdjsj As String
    ''' <summary>
    ''' Its CurrentNu is written as the hardware information when ZCMS is not 1.
    ''' </summary>
    Dim NetDog As New Dog

    ''' <summary>
    ''' Reads the module-level values Stpath, stpathw, SoKEY and the mode flags, and reads the
    ''' controls of many open forms. Those forms must already hold the project, because their
    ''' current contents are what gets written.
    ''' </summary>
    Public Sub baocun()
        ' On Error Resume Next skips any statement that fails and carries on with the next one. If
        ' a node inside the work-type section is missing, the lines that use it are skipped and the rest of the save
        ' still runs.
        On Error Resume Next
        Dim i As Short
        Dim mm, DIR_XMLNAME As String
        Dim attrib As Xml.XmlAttribute
        Dim xmlDoc As New Xml.XmlDocument

        Dim xNode As Xml.XmlNode
        Dim xElem, xel As Xml.XmlElement
        Dim XX As Node
        Dim oHTML As StreamReader
        ' Progress is reported in 19 steps, each set as Int(n / SL * 100). For example, step 5
        ' gives Int(26.3) = 26 and step 19 gives 100.
        Dim SL As Short = 19
        Dim ls As Boolean
        Dim xxxx As Xml.XmlNode
        Dim NS, NX As Xml.XmlNode

        ' An empty path means there is no file to save, so nothing is copied or written.
        If Stpath = "" Then Exit Sub
        ' The backup name swaps the extension for .qzp plus a fixed suffix. For example, proj.hyp
        ' and proj.qzp both become proj.qzp followed by that suffix.
        If Microsoft.VisualBasic.Right(Stpath, 4) = ".hyp" Then
            DIR_XMLNAME = Replace(Stpath, ".hyp", ".qzp.擎洲水利备份")
        Else
            DIR_XMLNAME = Replace(Stpath, ".qzp", ".qzp.擎洲水利备份")
        End If
        ' When the path contains neither extension, Replace returns it unchanged, so the suffix is
        ' appended to the full name instead.
        If DIR_XMLNAME = Stpath Then DIR_XMLNAME = Stpath & ".擎洲水利备份"


        ' The backup is copied from the file before xmlDoc.Save runs, so it holds the content from
        ' before this save.
        If My.Computer.FileSystem.FileExists(DIR_XMLNAME) Then
            My.Computer.FileSystem.DeleteFile(DIR_XMLNAME)
        End If
        My.Computer.FileSystem.CopyFile(Stpath, DIR_XMLNAME, True)

        ' The stamp has fourteen digits, from year down to second. Two saves within the same
        ' second therefore produce the same TEMP name, and the copy is made with overwrite on.
        mm = Format(Now, "yyyyMMddHHmmss")

        Dim Strmul As String
        Strmul = Application.StartupPath & "\TEMP\"
        Dim ff As String
        ff = Strmul & mm & ".qzp"
        My.Computer.FileSystem.CopyFile(Stpath, ff, True)
        ' The Timer value in seconds is taken here and subtracted at the end to report how long
        ' the save took.
        TT = DateAndTime.Timer

        Jllevel()
        Jllevel9()

        Dim xmlSavePath As String = Stpath
        ' The document is loaded from the file being saved. Any node this routine does not rewrite
        ' is kept exactly as it was on disk.
        xmlDoc.Load(xmlSavePath)
        ' A document without a root element cannot be updated, so the save stops and reports
        ' failure before the progress bar is shown.
        If xmlDoc.DocumentElement Is Nothing Then
            FrmMAIN.ToolStripStatusLabel5.Text = "保存数据失败"
            Exit Sub
        End If


        FrmMAIN.ToolStripProgressBar1.Visible = True



        ' The version number is written both to the settings grid and to the 软件版本 node.
        ' XmlAttributeCollection.Append removes an existing attribute of the same name first, so
        ' repeated saves replace Area, AreaID, PType, ZBVersion and PGuid instead of duplicating
        ' them.
        FrmMAIN.RJCSGRID.Cell(1, 2).Text = 241
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = 241
        attrib = xmlDoc.CreateAttribute("Area")
        attrib.InnerText = RJDQ
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes.Append(attrib)

        attrib = xmlDoc.CreateAttribute("AreaID")
        attrib.InnerText = ZT_AreaID
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes.Append(attrib)

        attrib = xmlDoc.CreateAttribute("PType")
        attrib.InnerText = ZT_PType
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes.Append(attrib)

        attrib = xmlDoc.CreateAttribute("ZBVersion")
        attrib.InnerText = ZT_ZBVersion
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes.Append(attrib)

        attrib = xmlDoc.CreateAttribute("PGuid")
        attrib.InnerText = ZT_PGuid
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes.Append(attrib)

        ' The work-type and password cells are copied into the header as shown in the grid. Cell
        ' (7,2) also names the section that is rewritten further down.
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("工作类型").InnerText = FrmMAIN.RJCSGRID.Cell(7, 2).Text
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("密码").InnerText = FrmMAIN.RJCSGRID.Cell(8, 2).Text
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("日志").InnerText = Today & "-" & TimeOfDay
        ' The hardware field comes from info_cpu when ZCMS is 1 and from the NetDog object
        ' otherwise.
        If ZCMS = 1 Then
            xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("硬件信息").InnerText = info_cpu()
        Else
            xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("硬件信息").InnerText = NetDog.CurrentNu

        End If
        xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("版权所有").InnerText = " Copyright @  擎洲水利软件 擎洲软件公司  " & String.Format("版本 {0}", My.Application.Info.Version.ToString())

        FrmMAIN.ToolStripProgressBar1.Value = Int(1 / SL * 100)
        ' SoKEY is the key used later for the 项目清单 and 基础单价 rows. It is key2 when the password
        ' cell is empty; otherwise Lglp derives it from the password text. Rows saved under one
        ' password therefore need the same key to be read back.
        If FrmMAIN.RJCSGRID.Cell(8, 2).Text = "" Then
            SoKEY = key2
        Else
            SoKEY = Lglp(FrmMAIN.RJCSGRID.Cell(8, 2).Text, mGetString_mStrsmmmm())
        End If


        ' In evaluation mode a fixed key replaces SoKEY. The 密码 node, already set from the cell a
        ' few lines above, is then overwritten with Safer of that key, so the order of these two
        ' writes matters.
        If SFPJ Then '判断是否是评价
            SoKEY = "ZAQXSW12"
            xmlDoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("密码").InnerText = Safer(SoKEY, mGetString_mStrsmmmm())
        End If


        ' The section is chosen by the work-type text in cell (7,2), the same text written to 工作类型
        ' above. If no section has that name, NS is Nothing and the save stops before anything
        ' is written.
        NS = xmlDoc.DocumentElement.SelectSingleNode(FrmMAIN.RJCSGRID.Cell(7, 2).Text)
        If NS Is Nothing Then
            FrmMAIN.ToolStripProgressBar1.Visible = False
            FrmMAIN.ToolStripStatusLabel5.Text = "保存数据失败"
            Exit Sub
        End If
        ' NX is reassigned to one subsection after another (软件设置, 工程设置, 费率库, 价格库 and so on). Each
        ' block writes into whichever subsection NX points to at that moment.
        NX = NS.SelectSingleNode("软件设置")
        Dim JSGZ As String
        With FrmMAIN.RJCSGRID
            ' In mode 0 the eleventh field comes from cell (11,2); in mode 1 it is stored as "0".
            Select Case ZCMS
                Case 0
                    JSGZ = .Cell(11, 2).Text
                Case 1
                    JSGZ = "0"
            End Select
            strzj = ""    '软件设置
            ' Fourteen fields in fixed order: cell (2,1), column 2 for rows 2 to 10, JSGZ in the
            ' eleventh place, then rows 12 to 14.
            strzj = .Cell(2, 1).Text & "|" & .Cell(2, 2).Text & "|" & .Cell(3, 2).Text & "|" & .Cell(4, 2).Text & "|" & .Cell(5, 2).Text & "|" & .Cell(6, 2).Text & "|" & .Cell(7, 2).Text & "|" & .Cell(8, 2).Text & "|" & .Cell(9, 2).Text & "|" & .Cell(10, 2).Text & "|" & JSGZ & "|" & .Cell(12, 2).Text & "|" & .Cell(13, 2).Text & "|" & .Cell(14, 2).Text

        End With

        ' The settings string is encrypted with the mGetString_SAVE key, not SoKEY, so it does not
        ' depend on the project password.
        NX.SelectSingleNode("软件参数").InnerText = Safer(strzj, mGetString_SAVE())
        FrmMAIN.ToolStripProgressBar1.Value = Int(2 / SL * 100)


        With FrmMAIN.CheckedListBox1
            ' The checked states of list items 0 to 8 are stored as True or False text, in item
            ' order.
            strzj = .GetItemChecked(0).ToString & "|" & .GetItemChecked(1).ToString & "|" & .GetItemChecked(2).ToString & "|" & .GetItemChecked(3).ToString & "|" & .GetItemChecked(4).ToString & "|" & .GetItemChecked(5).ToString & "|" & .GetItemChecked(6).ToString & "|" & .GetItemChecked(7).ToString & "|" & .GetItemChecked(8).ToString
        End With

        NX.SelectSingleNode("列显示设置").InnerText = strzj
        FrmMAIN.ToolStripProgressBar1.Value = Int(3 / SL * 100)

        With FrmMAIN
            ' Twenty-five fields whose positions are fixed. The literal 0 in the third field and
            ' the two empty fields after ComboBox1 keep later values in their places. Booleans
            ' concatenate as True or False.
            strzj = .CheckBox2.Checked & "|" & .CheckBox12.Checked & "|0|" & .CheckBox16.Checked & "|" & .CheckBox18.Checked & "|" & .CheckBox19.Checked & "|" & .CheckBox20.Checked & "|" & .CheckBox21.Checked & "|" & .CheckBox1.Checked & "|" & .ComboBox1.Text & "|||" & .CheckBox4.Checked & "|" & .CheckBox5.Checked & "|" & .CheckBox6.Checked & "|" & .CheckBox7.Checked & "|" & .CheckBox8.Checked & "|" & .ComboBox3.Text & "|" & .CheckBox3.Checked & "|" & .CheckBox9.Checked & "|" & .CheckBox10.Checked & "|" & .CheckBox11.Checked & "|" & .CheckBox13.Checked & "|" & .CheckBox14.Checked & "|" & .CheckBox15.Checked
        End With

        NX.SelectSingleNode("其他设置").InnerText = strzj
        FrmMAIN.ToolStripProgressBar1.Value = Int(4 / SL * 100)

        strzj = ""
        ' Column 1 of every data row is joined, skipping header row 0. Rows A and B give "A|B"; a
        ' grid with only the header row leaves the node empty.
        With FrmMAIN.Grid3
            For i = 1 To .Rows - 1
                If i = 1 Then
                    strzj = .Cell(i, 1).Text
                Else
                    strzj = strzj & "|" & .Cell(i, 1).Text
                End If
            Next
        End With
        NX.SelectSingleNode("定额库排序").InnerText = strzj

        ' If the file has no 单元格锁定 node, one is created and added at the end of 软件设置 so the
        ' assignment below has a target.
        If NX.SelectSingleNode("单元格锁定") Is Nothing Then
            xElem = xmlDoc.CreateElement("单元格锁定")
            NX.InsertAfter(xElem, NX.LastChild)
        End If
        strzj = ""
        With FrmMAIN.Grid5
            For i = 1 To .Rows - 1
                If i = 1 Then
                    strzj = .Cell(i, 1).Text
                Else
                    strzj = strzj & "|" & .Cell(i, 1).Text
                End If
            Next
        End With
        NX.SelectSingleNode("单元格锁定").InnerText = strzj

        NX = NS.SelectSingleNode("工程设置")
        strzj = ""
        With FrmMAIN.Grid8
            ' Only rows from 3 onward are read, and only from column 2; rows 1 and 2 are not
            ' stored.
            For i = 3 To .Rows - 1
                If i = 3 Then
                    strzj = .Cell(i, 2).Text
                Else
                    strzj = strzj & "|" & .Cell(i, 2).Text

                End If
            Next
        End With
        NX.SelectSingleNode("属性设置").InnerText = strzj
        FrmMAIN.ToolStripProgressBar1.Value = Int(5 / SL * 100)

        ' NX now points to 工程设置, so 下浮设置, 小数点位设置 and this section's 其他设置 are separate from the
        ' 其他设置 node written under 软件设置.
        xNode = NX.SelectSingleNode("下浮设置")
        xNode.InnerText = FrmMAIN.TextBox19.Text & "|" & FrmMAIN.TextBox20.Text & "|" & FrmMAIN.TextBox21.Text & "|" & FrmMAIN.TextBox3.Text


        xNode = NX.SelectSingleNode("小数点位设置")
        xNode.InnerText = FrmMAIN.DomainUpDown1.Text & "|" & FrmMAIN.DomainUpDown4.Text & "|" & FrmMAIN.DomainUpDown5.Text & "|" & FrmMAIN.DomainUpDown6.Text
        NX.SelectSingleNode("其他设置").InnerText = FCLK.CheckBox11.Checked & "|" & FCLK.TextBox13.Text


        ' A missing 工作笔记 node is created the same way as 单元格锁定 above.
        If NX.SelectSingleNode("工作笔记") Is Nothing Then
            xElem = xmlDoc.CreateElement("工作笔记")
            NX.InsertAfter(xElem, NX.LastChild)
        End If

        ' The notes are encrypted with a fixed key string rather than SoKEY, so they do not change
        ' when the password changes.
        NX.SelectSingleNode("工作笔记").InnerText = Safer(FrmMAIN.TextBox1.Text, "123asd99")
        NX.SelectSingleNode("计税规则").InnerText = FrmMAIN.ComboBox2.Text
        ' Tender parameters are rewritten only when ZT_PType is 3. RemoveAll clears the old
        ' children, then each GridZB row stores columns 3 and 4 as one R element.
        If ZT_PType = 3 Then
            NX.SelectSingleNode("招标参数").RemoveAll()
            Dim ZBGRID As FlexCell.Grid
            With FrmMAIN
                ZBGRID = .GridZB
            End With
            strzj = ""
            For i = 1 To ZBGRID.Rows - 1
                strzj = ZBGRID.Cell(i, 3).Text & "|" & ZBGRID.Cell(i, 4).Text

                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                NX.SelectSingleNode("招标参数").AppendChild(xel)

            Next
            NX.SelectSingleNode("招标说明").InnerText = Safer(FrmMAIN.RichTextBoxPrintCtrl1.Text, "123asd99")
        End If


        FrmMAIN.ToolStripProgressBar1.Value = Int(6 / SL * 100)
        NX = NS.SelectSingleNode("费率库")

        Dim FLGRID As FlexCell.Grid

        xNode = NX.SelectSingleNode("费率设置")
        xNode.InnerText = FFLK.CheckBox1.Checked & "|" & FFLK.CheckBox5.Checked & "|" & FFLK.CheckBox8.Checked & "|" & FFLK.CheckBox6.Checked & "|" & FFLK.CheckBox9.Checked & "|" & FFLK.TextBox4.Text & "|" & FFLK.TextBox3.Text & "|" & FFLK.TextBox11.Text & "|" & FFLK.TextBox1.Text & "|" & FFLK.TextBox2.Text & "|" & FFLK.TextBox5.Text

        ' The old fee rows are cleared and grid rows from 3 onward are written. Element names
        ' follow the grid row, so the first fee row is saved as R3, not R1.
        NX.SelectSingleNode("费率数据").RemoveAll()
        FLGRID = FFLK.BG_FL
        On Error Resume Next
        strzj = ""
        With FLGRID
            For i = 3 To .Rows - 1
                ' Every column except column 0 is joined per row, and each row starts afresh at j
                ' = 1, so no text carries over between rows.
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next

                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                NX.SelectSingleNode("费率数据").AppendChild(xel)


            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(7 / SL * 100)

        NX = NS.SelectSingleNode("价格库")
        Dim CLGRID As FlexCell.Grid
        ' Each price grid (materials, machinery, concrete) is cleared and rewritten row by row,
        ' with the row text encrypted under the mGetString_SAVE key.
        NX.SelectSingleNode("材料库").RemoveAll()
        CLGRID = FCLK.GRID1
        strzj = ""

        With CLGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next

                xel = xmlDoc.CreateElement("R" & i)
                ' The Tag of column 8 is stored as the YDJ attribute in plain text, outside the
                ' encrypted row text.
                xel.SetAttribute("YDJ", .Cell(i, 8).Tag) '已调价
                xel.InnerText = Safer(strzj, mGetString_SAVE())
                NX.SelectSingleNode("材料库").AppendChild(xel)

            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(8 / SL * 100)

        NX.SelectSingleNode("机械库").RemoveAll()
        Dim JXGRID As FlexCell.Grid
        JXGRID = FJXK.GRID1
        strzj = ""
        With JXGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = Safer(strzj, mGetString_SAVE())
                NX.SelectSingleNode("机械库").AppendChild(xel)

            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(9 / SL * 100)

        NX.SelectSingleNode("混凝土库").RemoveAll()
        Dim HNTGRID As FlexCell.Grid
        HNTGRID = FHNTK.BG_HNT
        strzj = ""
        With HNTGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = Safer(strzj, mGetString_SAVE())
                NX.SelectSingleNode("混凝土库").AppendChild(xel)
            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(10 / SL * 100)

        ' The labour-rate layout depends on XTGZMS. Mode 2 stores 14 rows by columns 3 to 6 (56
        ' values); mode 3 stores 4 rows by columns 3 to 4 (8 values). In any other mode the 人工单价
        ' node keeps what the file already had.
        Select Case XTGZMS
            Case 2
                NX.SelectSingleNode("人工单价").SelectSingleNode("人工单价设置").InnerText = FSLRG.CheckBox17.Checked
                strzj = ""
                Dim RGGRID1 As FlexCell.Grid
                RGGRID1 = FSLRG.BG_RGDJJS
                For i = 1 To 14
                    For j = 3 To 6
                        strzj = strzj & "|" & RGGRID1.Cell(i, j).Text
                    Next
                Next
                ' Each value was added with a leading separator, so the first character is
                ' dropped. For example, "|a|b" becomes "a|b".
                strzj = Microsoft.VisualBasic.Right(strzj, Len(strzj) - 1)
                NX.SelectSingleNode("人工单价").SelectSingleNode("人工单价数据").InnerText = strzj
            Case 3
                NX.SelectSingleNode("人工单价").SelectSingleNode("人工单价设置").InnerText = FSDRG.CheckBox1.Checked
                NX.SelectSingleNode("人工单价").SelectSingleNode("津贴设置").InnerText = FSDRG.ComboBox1.Text
                strzj = ""
                Dim RGGRID2 As FlexCell.Grid
                RGGRID2 = FSDRG.Grid1
                For i = 1 To 4
                    For j = 3 To 4
                        strzj = strzj & "|" & RGGRID2.Cell(i, j).Text
                    Next
                Next
                strzj = Microsoft.VisualBasic.Right(strzj, Len(strzj) - 1)
                NX.SelectSingleNode("人工单价").SelectSingleNode("人工单价数据").InnerText = strzj
        End Select

        FrmMAIN.ToolStripProgressBar1.Value = Int(11 / SL * 100)
        ' NX still points to 价格库 here. The electricity, wind and water nodes are its children.
        xNode = NX.SelectSingleNode("电价").SelectSingleNode("电价参数")
        xNode.InnerText = FDJK.RadioButton1.Checked & "|" & FDJK.ComboBox1.Text & "|" & FDJK.ComboBox2.Text

        Dim DJGRID As FlexCell.Grid
        DJGRID = FDJK.BG_DJJS
        With DJGRID
            ' Nineteen fixed cells of the electricity grid, mostly column 3 with a few from column
            ' 4. The positions are what identify each value.
            strzj = .Cell(2, 4).Text & "|" & .Cell(3, 3).Text & "|" & .Cell(4, 3).Text & "|" & .Cell(5, 3).Text & "|" & .Cell(6, 3).Text & "|" & .Cell(8, 4).Text & "|" & .Cell(9, 3).Text & "|" & .Cell(11, 3).Text & "|" & .Cell(14, 3).Text & "|" & .Cell(15, 3).Text & "|" & .Cell(16, 3).Text & "|" & .Cell(17, 3).Text & "|" & .Cell(20, 4).Text & "|" & .Cell(21, 3).Text & "|" & .Cell(23, 3).Text & "|" & .Cell(26, 3).Text & "|" & .Cell(27, 3).Text & "|" & .Cell(28, 3).Text & "|" & .Cell(29, 3).Text

        End With
        NX.SelectSingleNode("电价").SelectSingleNode("电价数据").InnerText = strzj
        FrmMAIN.ToolStripProgressBar1.Value = Int(12 / SL * 100)


        xNode = NX.SelectSingleNode("风价").SelectSingleNode("风价参数")
        xNode.InnerText = FFJK.DomainUpDown2.Text & "|" & FFJK.TextBox10.Text & "|" & FFJK.TextBox18.Text & "|" & FFJK.TextBox22.Text


        NX.SelectSingleNode("风价").SelectSingleNode("风价数据").RemoveAll()
        Dim FJGRID As FlexCell.Grid
        FJGRID = FFJK.BG_FJJS
        strzj = ""

        With FJGRID
            For i = 1 To .Rows - 1
                ' Seven columns joined give six separators, so a completely empty row is exactly
                ' "||||||".
                strzj = .Cell(i, 1).Text & "|" & .Cell(i, 2).Text & "|" & .Cell(i, 3).Text & "|" & .Cell(i, 4).Text & "|" & .Cell(i, 5).Text & "|" & .Cell(i, 6).Text & "|" & .Cell(i, 7).Text
                ' The blank row left for the next machine is not written.
                If strzj = "||||||" And i = .Rows - 1 Then Exit For

                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = Safer(strzj, mGetString_SAVE())
                NX.SelectSingleNode("风价").SelectSingleNode("风价数据").AppendChild(xel)
            Next
        End With

        FrmMAIN.ToolStripProgressBar1.Value = Int(13 / SL * 100)
        xNode = NX.SelectSingleNode("水价").SelectSingleNode("水价参数")
        xNode.InnerText = FSJK.DomainUpDown3.Text & "|" & FSJK.TextBox25.Text & "|" & FSJK.TextBox24.Text & "|" & FSJK.TextBox23.Text
        NX.SelectSingleNode("水价").SelectSingleNode("水价数据").RemoveAll()
        Dim SJGRID As FlexCell.Grid
        SJGRID = FSJK.BG_SJJS
        strzj = ""
        With SJGRID
            For i = 1 To .Rows - 1
                strzj = .Cell(i, 1).Text & "|" & .Cell(i, 2).Text & "|" & .Cell(i, 3).Text & "|" & .Cell(i, 4).Text & "|" & .Cell(i, 5).Text & "|" & .Cell(i, 6).Text & "|" & .Cell(i, 7).Text
                ' Water rows follow the same rule as wind rows: only an empty final row is
                ' skipped, and empty rows in the middle are still written.
                If strzj = "||||||" And i = .Rows - 1 Then Exit For

                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = Safer(strzj, mGetString_SAVE())
                NX.SelectSingleNode("水价").SelectSingleNode("水价数据").AppendChild(xel)

            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(14 / SL * 100)

        ' Both the child rows and the attributes of 项目清单 are cleared, and TOP records the grid's
        ' current TopRow.
        xxxx = NS.SelectSingleNode("项目清单")
        xxxx.RemoveAll()
        xxxx.Attributes.RemoveAll()

        Dim HZGRID As FlexCell.Grid
        HZGRID = FXMQD.GridM
        attrib = xmlDoc.CreateAttribute("TOP")
        attrib.Value = HZGRID.TopRow
        xxxx.Attributes.Append(attrib)

        strzj = ""
        For i = 1 To HZGRID.Rows - 1
            ' Grid row i is matched with m_Root.FindNode(i + 1). That node supplies the Expand and
            ' Level attributes written below.
            XX = m_Root.FindNode(i + 1)
            For j = 1 To HZGRID.Cols - 1
                If j = 1 Then
                    ' Tab characters are removed from each cell before joining, so the stored text
                    ' contains none.
                    strzj = HZGRID.Cell(i, j).Text.Replace(Chr(9), "")
                Else
                    strzj = strzj & "|" & HZGRID.Cell(i, j).Text.Replace(Chr(9), "")
                End If
            Next
            xel = xmlDoc.CreateElement("R" & i)
            ' The row text is encrypted with SoKEY, while the per-row Tag values of the listed
            ' columns go into plain attributes beside it.
            xel.InnerText = Safer(strzj, SoKEY)
            xel.SetAttribute("Expand", XX.Expanded)
            xel.SetAttribute("GUID", HZGRID.Cell(i, 1).Tag)
            xel.SetAttribute("ROWID", HZGRID.Cell(i, 2).Tag)
            xel.SetAttribute("QDTX", HZGRID.Cell(i, 6).Tag)
            xel.SetAttribute("Mark", HZGRID.Cell(i, 31).Tag)
            xel.SetAttribute("LINK", HZGRID.Cell(i, 15).Tag)
            xel.SetAttribute("Level", XX.Level)
            xel.SetAttribute("Origin", HZGRID.Cell(i, 20).Tag)
            xel.SetAttribute("PType", HZGRID.Cell(i, 21).Tag)
            xel.SetAttribute("Lock", HZGRID.Cell(i, 22).Tag)
            xel.SetAttribute("SLYY", HZGRID.Cell(i, 34).Tag)
            xel.SetAttribute("HPrice", HZGRID.Cell(i, 17).Tag)
            xel.SetAttribute("XJH", HZGRID.Cell(i, 16).Tag)
            xel.SetAttribute("FYX", HZGRID.Cell(i, 30).Tag)
            xel.SetAttribute("HZBXX", HZGRID.Cell(i, 32).Tag)
            xel.SetAttribute("GSLB", HZGRID.Cell(i, 19).Tag)
            xel.SetAttribute("PMVariable", HZGRID.Cell(i, 35).Tag)
            xel.SetAttribute("PMType", HZGRID.Cell(i, 36).Tag)
            xel.SetAttribute("PMFormulas", HZGRID.Cell(i, 38).Tag)

            xxxx.AppendChild(xel)

        Next
        FrmMAIN.ToolStripProgressBar1.Value = Int(15 / SL * 100)

        ' The basic unit-price rows are also encrypted with SoKEY. Here Level comes from the Tag
        ' of column 5 rather than from a tree node.
        xxxx = NS.SelectSingleNode("基础单价")
        xxxx.RemoveAll()
        Dim DJGRIDB As FlexCell.Grid
        DJGRIDB = FJCDJ.GridM
        strzj = ""


        With DJGRIDB
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = Safer(strzj, SoKEY)
                xel.SetAttribute("GUID", .Cell(i, 1).Tag)
                xel.SetAttribute("ROWID", .Cell(i, 2).Tag)
                xel.SetAttribute("Mark", .Cell(i, 31).Tag)
                xel.SetAttribute("Level", .Cell(i, 5).Tag)
                xel.SetAttribute("SLYY", .Cell(i, 34).Tag)
                xxxx.AppendChild(xel)
            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(16 / SL * 100)


        ' The quantity-takeoff rows are stored as plain joined text, without encryption.
        xxxx = NS.SelectSingleNode("插件集").SelectSingleNode("表格算量")
        xxxx.RemoveAll()
        Dim SLGRID As FlexCell.Grid
        SLGRID = FSL.Grid1
        strzj = ""
        With SLGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text

                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                xxxx.AppendChild(xel)
            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(17 / SL * 100)
        xxxx = NS.SelectSingleNode("插件集").SelectSingleNode("造价审核")
        xxxx.RemoveAll()
        Dim ZJSH As FlexCell.Grid

        ZJSH = KZJSH.Grid1
        strzj = ""
        With ZJSH

            ' The cost-review grid is read from row 3, so its elements start at R3.
            For i = 3 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                xxxx.AppendChild(xel)
            Next
        End With
        FrmMAIN.ToolStripProgressBar1.Value = Int(17 / SL * 100)
        ' The eight FSJZX grids are exported as XML strings only when CheckBox9 is ticked. Each
        ' target node is created if missing; when the box is unticked, these nodes keep their
        ' contents from the file.
        If FrmMAIN.CheckBox9.Checked Then
            NX = NS.SelectSingleNode("插件集")
            If NX.SelectSingleNode("封面") Is Nothing Then
                xElem = xmlDoc.CreateElement("封面")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("封面").InnerText = Module4.FSJZX.Grid1.ExportToXMLString()
            If NX.SelectSingleNode("目录") Is Nothing Then
                xElem = xmlDoc.CreateElement("目录")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("目录").InnerText = Module4.FSJZX.Grid2.ExportToXMLString()

            If NX.SelectSingleNode("备考表") Is Nothing Then
                xElem = xmlDoc.CreateElement("备考表")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("备考表").InnerText = Module4.FSJZX.Grid3.ExportToXMLString()
            If NX.SelectSingleNode("资料清单") Is Nothing Then
                xElem = xmlDoc.CreateElement("资料清单")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("资料清单").InnerText = Module4.FSJZX.Grid4.ExportToXMLString()
            If NX.SelectSingleNode("踏勘记录") Is Nothing Then
                xElem = xmlDoc.CreateElement("踏勘记录")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("踏勘记录").InnerText = Module4.FSJZX.Grid5.ExportToXMLString()
            If NX.SelectSingleNode("风险控制") Is Nothing Then
                xElem = xmlDoc.CreateElement("风险控制")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("风险控制").InnerText = Module4.FSJZX.Grid6.ExportToXMLString()
            If NX.SelectSingleNode("质量控制") Is Nothing Then
                xElem = xmlDoc.CreateElement("质量控制")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("质量控制").InnerText = Module4.FSJZX.Grid7.ExportToXMLString()
            If NX.SelectSingleNode("工期控制") Is Nothing Then
                xElem = xmlDoc.CreateElement("工期控制")
                NX.InsertAfter(xElem, NX.LastChild)
            End If
            NX.SelectSingleNode("工期控制").InnerText = Module4.FSJZX.Grid8.ExportToXMLString()
        End If

        ' The owner-supplied materials and machinery tables are rewritten in plain text, one R
        ' element per grid row.
        xxxx = NS.SelectSingleNode("附表").SelectSingleNode("甲供材料")
        xxxx.RemoveAll()
        Dim JGCLGRID As FlexCell.Grid
        JGCLGRID = FJGCL.Grid1
        strzj = ""

        With JGCLGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                xxxx.AppendChild(xel)
            Next
        End With

        xxxx = NS.SelectSingleNode("附表").SelectSingleNode("甲供机械")
        xxxx.RemoveAll()
        Dim JGJXGRID As FlexCell.Grid
        JGJXGRID = FJGJX.Grid1
        strzj = ""

        With JGJXGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                xxxx.AppendChild(xel)
            Next
        End With

        xxxx = NS.SelectSingleNode("附表").SelectSingleNode("计日工")
        xxxx.RemoveAll()
        Dim JRGXGRID As FlexCell.Grid
        JRGXGRID = FJRG.Grid1
        strzj = ""

        With JRGXGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                ' The Tags of columns 2 and 3 are kept as the lx and lock attributes of each
                ' day-work row.
                xel.SetAttribute("lx", .Cell(i, 2).Tag)
                xel.SetAttribute("lock", .Cell(i, 3).Tag)
                xel.InnerText = strzj
                xxxx.AppendChild(xel)
            Next
        End With

        '融资利息

        xxxx = NS.SelectSingleNode("附表").SelectSingleNode("融资利息")
        ' The financing node is cleared on every save, but rows are written only when GSYS is 1;
        ' otherwise it is saved empty.
        xxxx.RemoveAll()

        If GSYS = 1 Then
            Dim RZGRID As FlexCell.Grid
            RZGRID = FrmMAIN.Grid9
            strzj = ""
            For i = 1 To RZGRID.Rows - 1
                For j = 1 To RZGRID.Cols - 1
                    If j = 1 Then
                        strzj = RZGRID.Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & RZGRID.Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = strzj
                xxxx.AppendChild(xel)
            Next
        End If

        '分年预算
        NX = NS.SelectSingleNode("附表").SelectSingleNode("分年投资").SelectSingleNode("参数")
        ' Three toolbar combo values are stored as parameters. The yearly investment rows below
        ' are encrypted with the mGetString_SAVE key.
        NX.InnerText = FFNTZ.ToolStripComboBox3.Text & "|" & FFNTZ.ToolStripComboBox2.Text & "|" & FFNTZ.ToolStripComboBox1.Text
        NX = NS.SelectSingleNode("附表").SelectSingleNode("分年投资").SelectSingleNode("数据")
        NX.RemoveAll()
        Dim FNTZGRID As FlexCell.Grid
        FNTZGRID = FFNTZ.Grid1
        strzj = ""

        With FNTZGRID
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    If j = 1 Then
                        strzj = .Cell(i, j).Text
                    Else
                        strzj = strzj & "|" & .Cell(i, j).Text
                    End If
                Next
                xel = xmlDoc.CreateElement("R" & i)
                xel.InnerText = Safer(strzj, mGetString_SAVE())

                NX.AppendChild(xel)
            Next
        End With

        ' The description text is saved as RTF to the file at stpathw and read back as text. This
        ' gives the full RTF markup as one string, which GetEncryptedData then encodes into
        ' 编制说明/数据.
        FBZSM.RichTextBoxPrintCtrl1.SaveFile(stpathw, RichTextBoxStreamType.RichText)
        Dim str As String
        str = ""
        oHTML = My.Computer.FileSystem.OpenTextFileReader(stpathw)
        str = oHTML.ReadToEnd
        oHTML.Close()
        NX = NS.SelectSingleNode("编制说明").SelectSingleNode("数据")
        NX.InnerText = GetEncryptedData(str)

        FrmMAIN.ToolStripProgressBar1.Value = Int(18 / SL * 100)

        FrmMAIN.ToolStripProgressBar1.Value = Int(19 / SL * 100)

        ' The edited document overwrites the original file; the backup and the TEMP copy still
        ' hold the earlier content.
        xmlDoc.Save(Stpath)

        findex = InRecentFiles(Stpath)


        ' When the index is above 5, the stored list is read and entries 0 to 4 are checked for
        ' this path. A match updates that entry and no match adds the path. An index of 5 or below
        ' updates its entry directly.
        If findex > 5 Then
            ReadRecentFiles()
            For i = 0 To 4
                If Stpath = LSJL(i) Then
                    ls = True
                End If

            Next

            If ls = True Then
                UpdateRecentFiles(findex)
            Else
                WriteRecentFiles(Stpath)
            End If

        Else
            UpdateRecentFiles(findex)
        End If

        ' TT becomes the elapsed seconds since the start reading and is shown in the status text.
        TT = DateAndTime.Timer - TT
        FrmMAIN.ToolStripStatusLabel5.Text = "保存数据完成,耗时：" & TT & "秒"

        ' The window title shows the saved path, the time of this save and WLBZCDWMM.
        FrmMAIN.Text = "garvidor-" & Stpath & "-最新保存于   " & TimeOfDay & "  " & WLBZCDWMM

        FrmMAIN.ToolStripProgressBar1.Visible = False
    End Sub

End Class
