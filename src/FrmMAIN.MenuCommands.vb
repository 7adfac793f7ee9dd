' Handlers for the main form's menu items. Most of them switch TabControl3 to a page and click a
' TabStrip1 button, or open a dialog form, sometimes after setting a mode field on that form (lx,
' lj) or a shared value (ZT_FormType). The heavier handlers rebuild the bill grid FXMQD.GridM and
' keep the node tree m_Root in step with it: converting a project to two sections, unlocking
' section rows, and importing a list from XML. During a rebuild YNCX is held False and set back to
' True just before the recalculation call (ffcx, XMQDJLS), and CLstsx.Sxym is used to refresh the
' page afterwards. The two colour-scheme handlers write the choice to a settings XML file and to
' PSFA, then restyle both grids.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.text
Imports System.Data.OleDb
Imports FlexCell
Imports System.XML
Imports System.Web
Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

    ''2010-09-30 20：51添加标段
    Private Sub ToolStripMenuItem48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem48.Click
        ' jg receives the MsgBox result, so the conversion runs only when it equals vbYes; any
        ' other answer leaves the file and the grid untouched.
        Dim jg As Int16
        jg = MsgBox("新清单的投标是不支持多标段的，请慎重升级多标段！", MsgBoxStyle.YesNo, "系统提示")
        If jg = vbYes Then
            Try
                Dim xmldoc As XmlDocument
                '可能在创建时候出现问题！
                xmldoc = New XmlDocument
                ' With no resolver, loading does not fetch external DTDs or entities referenced by
                ' the project file.
                xmldoc.XmlResolver = Nothing
                xmldoc.Load(Stpath)

                Dim xdn2 As XmlNode

                ' If either element is missing, SelectSingleNode returns Nothing and the Append
                ' below throws. The Catch then reports it before any grid or tree change has been
                ' made.
                xdn2 = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本")
                Dim xatt1 As XmlAttribute
                xatt1 = xmldoc.CreateAttribute("DBD")
                xatt1.Value = "YES"
                xdn2.Attributes.Append(xatt1)
                ' The file is saved before the grid and tree are touched, so the DBD mark is on
                ' disk even if a later step throws.
                xmldoc.Save(Stpath)

                Dim FBGS As Int16
                ' The child count of node 2 is captured once, before any node moves. It fixes how
                ' many times the loop below demotes nodes and how many empty children the second
                ' section gets.
                FBGS = m_Root.FindNode(2).Nodes.Count()
                ''判断当前工程的分部数量，当前工程分部子项总共多少个
                Dim A As Node

                A = m_Root.FindNode(3)
                ''第一个标段的创建相对来说还是比较好理解
                Dim j As Int16
                j = 2
                ' YNCX stays False while rows and nodes are inserted and is set True only just
                ' before ffcx. The import handler uses the same bracket around its bulk row
                ' insertion.
                YNCX = False

                ' The new row 2 becomes the first section header: column 3 holds the "*" marker,
                ' column 6 the section name and column 20 the contract number. The whole row is
                ' then unlocked so these can be edited.
                FXMQD.GridM.InsertRow(2, 1)
                FXMQD.GridM.Cell(2, 3).Text = "*"
                FXMQD.GridM.Cell(2, 6).Text = "XX工程1标段"
                FXMQD.GridM.Cell(2, 20).Text = "合同编号-1"
                FXMQD.GridM.Range(2, 1, 2, FXMQD.GridM.Cols - 1).Locked = False
                FXMQD.GridM.Row(2).Height = 23
                FXMQD.GridM.Row(2).Visible = True
                ' A matching node is inserted into the tree so that it gains an entry for the
                ' header row added to the grid.
                A.Parent.Nodes.InsertBefore(A.Key, "", "")
                FXMQD.GridM.Refresh()
                '---------------------
                For i = 1 To FBGS
                    ' The call always acts on whatever is currently the first child of node 2.
                    ' Because FBGS was read before the loop, the repeat count does not change as
                    ' nodes move: with FBGS = 3 it runs exactly three times.
                    m_Root.FindNode(2).Nodes(1).LevelDown()
                    ''单位工程下首个子项为合价
                Next

                A = m_Root.FindNode(2)
                ' The second section gets a new child node under node 2 and a matching grid row
                ' appended at the bottom, labelled like the first section but numbered 2.
                m_Root.FindNode(2).Nodes.Add()
                FXMQD.GridM.AddItem("", True)
                FXMQD.GridM.Row(FXMQD.GridM.Rows - 1).Visible = True
                FXMQD.GridM.Cell(FXMQD.GridM.Rows - 1, 3).Text = "*"
                FXMQD.GridM.Cell(FXMQD.GridM.Rows - 1, 6).Text = "XX工程2标段"
                FXMQD.GridM.Cell(FXMQD.GridM.Rows - 1, 20).Text = "合同编号-2"
                A = m_Root.FindNode(FXMQD.GridM.Rows - 1 + 1)
                ' Each pass adds one empty child node and one blank visible grid row, so the
                ' second section starts with as many children as the first had. With FBGS = 4, one
                ' header row plus four blank rows are appended.
                For i = 1 To FBGS
                    A.Nodes.Add()

                    FXMQD.GridM.AddItem("", True)
                    FXMQD.GridM.Row(FXMQD.GridM.Rows - 1).Visible = True
                Next

                ' Levels are recomputed before recalculation; ffcx runs only after YNCX is True
                ' again.
                Jllevel()
                FXMQD.GridM.Refresh()
                YNCX = True
                ffcx()

                MsgBox("升级完成，当前工程为多标段类型。")
            Catch ex As Exception
                ' Any failure shows the full exception text. Grid rows already inserted before the
                ' failure stay in place.
                MsgBox(ex.ToString)

            End Try
        End If


    End Sub

    Private Sub ToolStripMenuItem21_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click

        Dim YN As Boolean
        ' YN is True only for the Yes button; closing the box counts as No.
        YN = (MsgBox("您确认要把当前工程的分部节点进行解锁操作吗？一旦解锁后，可以修改清单序号，名称以及删除分部节点。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)

        If YN = False Then

            Exit Sub
        Else
            With FXMQD.GridM
                Dim i As Int16
                ' Row scan starts at 2, the first data row. Only a column-22 Tag of exactly "1" is
                ' cleared; other tag values are left as they are.
                For i = 2 To .Rows - 1
                    If .Cell(i, 22).Tag = "1" Then
                        .Cell(i, 22).Tag = ""
                    End If
                Next
            End With
            ' The lock pass runs after the tags are cleared, so the unlocked rows take effect in
            ' one step.
            LockFXMQD_GridM()
        End If

    End Sub
    Private Sub ToolStripMenuItem41_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem41.Click

        ' Debug.Print writes only in debug builds; the handler's visible effect is the modal FRJDQ
        ' dialog.
        Debug.Print(Chr(13).ToString)

        FRJDQ.ShowDialog()


    End Sub
    Private Sub 人工价格ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 人工价格ToolStripMenuItem.Click
        ' The tab page is selected first so the strip button's Click, raised by PerformClick, runs
        ' with that page showing, as if the user had clicked it.
        TabControl3.SelectTab(2)
        TabStrip1.Items(3).PerformClick()
    End Sub

    Private Sub 人工材料ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 人工材料ToolStripMenuItem.Click
        ' Same tab page as the previous handler, but strip button 0. The handlers below follow
        ' this pattern with buttons 1, 2, 4, 5 and 6.
        TabControl3.SelectTab(2)
        TabStrip1.Items(0).PerformClick()
    End Sub

    Private Sub ToolStripMenuItem62_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem62.Click
        ' If the tree has fewer children than the index used below, the out-of-range error is
        ' skipped and the current selection is left unchanged.
        On Error Resume Next
        TabControl3.SelectTab(2)
        TabStrip1.Items(0).PerformClick()
        ' Assigning SelectedNode selects that node in the tree view, so opening page 2 lands
        ' directly on the sixth child of the first root node.
        FCLK.TreeView4.SelectedNode = FCLK.TreeView4.Nodes(0).Nodes(5)


    End Sub

    Private Sub ToolStripMenuItem63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem63.Click
        On Error Resume Next
        TabControl3.SelectTab(2)
        TabStrip1.Items(0).PerformClick()
        ' Same as the handler above, but it selects the fifth child of the first root node.
        FCLK.TreeView4.SelectedNode = FCLK.TreeView4.Nodes(0).Nodes(4)


    End Sub

    Private Sub ToolStripMenuItem64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem64.Click
        On Error Resume Next
        TabControl3.SelectTab(2)
        TabStrip1.Items(0).PerformClick()
        ' Same again, selecting the eighth child of the first root node.
        FCLK.TreeView4.SelectedNode = FCLK.TreeView4.Nodes(0).Nodes(7)

    End Sub

    Private Sub 机械台班ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 机械台班ToolStripMenuItem.Click
        TabControl3.SelectTab(2)
        TabStrip1.Items(1).PerformClick()
    End Sub

    Private Sub 混凝土砂浆ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 混凝土砂浆ToolStripMenuItem.Click
        TabControl3.SelectTab(2)
        TabStrip1.Items(2).PerformClick()
    End Sub

    Private Sub 风水电ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 风水电ToolStripMenuItem.Click
        TabControl3.SelectTab(2)
        TabStrip1.Items(4).PerformClick()
    End Sub

    Private Sub ToolStripMenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem34.Click
        TabControl3.SelectTab(2)
        TabStrip1.Items(5).PerformClick()
    End Sub

    Private Sub ToolStripMenuItem40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem40.Click
        TabControl3.SelectTab(2)
        TabStrip1.Items(6).PerformClick()
    End Sub

    Private Sub 导出材料单价ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出材料单价ToolStripMenuItem.Click
        DCCLK.ShowDialog()
    End Sub

    Private Sub 导入材料单价ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导入材料单价ToolStripMenuItem.Click
        CLDRDCCLJG.loadclk()
    End Sub

    Private Sub 显示全部ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示全部ToolStripMenuItem.Click
        ' The seven view items are kept mutually exclusive by hand: every view handler checks its
        ' own item and unchecks the other six. A new view mode needs a line in all of them.
        CLstsx.XS6()
        显示全部ToolStripMenuItem.Checked = True
        显示清单ToolStripMenuItem.Checked = False
        显示分部以上清单ToolStripMenuItem.Checked = False
        显示子分部以上清单ToolStripMenuItem.Checked = False
        显示二级子分部以上ToolStripMenuItem.Checked = False
        只显示定额ToolStripMenuItem.Checked = False
        显示三级子分部ToolStripMenuItem.Checked = False

    End Sub

    Private Sub 显示清单ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示清单ToolStripMenuItem.Click
        ' Only this view handler ignores errors, so a failure inside XS5 still lets the check
        ' marks update.
        On Error Resume Next

        CLstsx.XS5()
        显示全部ToolStripMenuItem.Checked = False
        显示清单ToolStripMenuItem.Checked = True
        显示分部以上清单ToolStripMenuItem.Checked = False
        显示子分部以上清单ToolStripMenuItem.Checked = False
        显示二级子分部以上ToolStripMenuItem.Checked = False
        只显示定额ToolStripMenuItem.Checked = False
        显示三级子分部ToolStripMenuItem.Checked = False

    End Sub

    Private Sub 显示分部以上清单ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示分部以上清单ToolStripMenuItem.Click
        ' XS2 backs this view; the check-mark block is the same as in the other view handlers.
        CLstsx.XS2()
        显示全部ToolStripMenuItem.Checked = False
        显示清单ToolStripMenuItem.Checked = False
        显示分部以上清单ToolStripMenuItem.Checked = True
        显示子分部以上清单ToolStripMenuItem.Checked = False
        显示二级子分部以上ToolStripMenuItem.Checked = False
        只显示定额ToolStripMenuItem.Checked = False
        显示三级子分部ToolStripMenuItem.Checked = False
    End Sub

    Private Sub 显示子分部以上清单ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示子分部以上清单ToolStripMenuItem.Click
        CLstsx.XS3()
        显示全部ToolStripMenuItem.Checked = False
        显示清单ToolStripMenuItem.Checked = False
        显示分部以上清单ToolStripMenuItem.Checked = False
        显示子分部以上清单ToolStripMenuItem.Checked = True
        显示二级子分部以上ToolStripMenuItem.Checked = False
        只显示定额ToolStripMenuItem.Checked = False
        显示三级子分部ToolStripMenuItem.Checked = False

    End Sub

    Private Sub 显示二级子分部以上ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示二级子分部以上ToolStripMenuItem.Click
        CLstsx.XS4()
        显示全部ToolStripMenuItem.Checked = False
        显示清单ToolStripMenuItem.Checked = False
        显示分部以上清单ToolStripMenuItem.Checked = False
        显示子分部以上清单ToolStripMenuItem.Checked = False
        显示二级子分部以上ToolStripMenuItem.Checked = True
        只显示定额ToolStripMenuItem.Checked = False
        显示三级子分部ToolStripMenuItem.Checked = False

    End Sub

    Private Sub 显示三级子分部ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示三级子分部ToolStripMenuItem.Click
        ' XS45 backs the third-level view, which sits between XS4 and the definition-only view
        ' XS7.
        CLstsx.XS45()
        显示全部ToolStripMenuItem.Checked = False
        显示清单ToolStripMenuItem.Checked = False
        显示分部以上清单ToolStripMenuItem.Checked = False
        显示子分部以上清单ToolStripMenuItem.Checked = False
        显示二级子分部以上ToolStripMenuItem.Checked = False
        只显示定额ToolStripMenuItem.Checked = False
        显示三级子分部ToolStripMenuItem.Checked = True
    End Sub

    Private Sub 只显示定额ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 只显示定额ToolStripMenuItem.Click
        CLstsx.XS7()
        显示全部ToolStripMenuItem.Checked = False
        显示清单ToolStripMenuItem.Checked = False
        显示分部以上清单ToolStripMenuItem.Checked = False
        显示子分部以上清单ToolStripMenuItem.Checked = False
        显示二级子分部以上ToolStripMenuItem.Checked = False
        只显示定额ToolStripMenuItem.Checked = True
        显示三级子分部ToolStripMenuItem.Checked = False

    End Sub

    Private Sub 主窗体显示列设置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 主窗体显示列设置ToolStripMenuItem.Click
        ' Page 7 is also where the software-settings item leads.
        TabControl3.SelectTab(7)

    End Sub

    Private Sub ToolStripMenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem24.Click
        Try
            ' This loads into the form-level xmldoc rather than a local one, replacing whatever
            ' document it held before.
            xmldoc.Load(System.Windows.Forms.Application.StartupPath & "\SETTING\SYSTEM\配色方案\设置.xml")
            xmldoc.DocumentElement.SelectSingleNode("当前配色方案").InnerText = "经典方案"

            xmldoc.Save(System.Windows.Forms.Application.StartupPath & "\SETTING\SYSTEM\配色方案\设置.xml")
            ' The check marks and PSFA change only after the file has been saved, so a failed load
            ' or save leaves the previous scheme selected.
            ToolStripMenuItem24.Checked = True
            ToolStripMenuItem26.Checked = False
            PSFA = "经典方案"
            '经典配色方案


            With FXMQD.GridM
                ' Redraw is suspended while colours and locks change, then re-enabled and
                ' refreshed once.
                .AutoRedraw = False
                .BackColor1 = Color.White
                .BackColor2 = Color.White
                ' Columns 17, 18, 23 and 24 are unlocked around ClearBackColor and relocked
                ' afterwards, so they end up locked whatever their state was before.
                .Column(17).Locked = False
                .Column(18).Locked = False
                .Column(23).Locked = False
                .Column(24).Locked = False
                .Range(1, 1, .Rows - 1, .Cols - 1).ClearBackColor()
                .BackColor1 = Color.FromArgb(&HE7, &HEB, &HF7)
                .BackColor2 = Color.FromArgb(&HEF, &HF3, &HFF)
                .GridColor = Color.FromArgb(&H94, &HBE, &HE7)
                .Column(17).Locked = True
                .Column(18).Locked = True
                .Column(23).Locked = True
                .Column(24).Locked = True
                .AutoRedraw = True
                .Refresh()
            End With

            ' The second grid gets the same colours and lock steps but no AutoRedraw bracket or
            ' Refresh; the page refresh from CLstsx.Sxym follows.
            With FJCDJ.GridM
                .Column(17).Locked = False
                .Column(18).Locked = False
                .Column(23).Locked = False
                .Column(24).Locked = False
                .Range(1, 1, .Rows - 1, .Cols - 1).ClearBackColor()
                .BackColor1 = Color.FromArgb(&HE7, &HEB, &HF7)
                .BackColor2 = Color.FromArgb(&HEF, &HF3, &HFF)
                .GridColor = Color.FromArgb(&H94, &HBE, &HE7)
                .Column(17).Locked = True
                .Column(18).Locked = True
                .Column(23).Locked = True
                .Column(24).Locked = True
            End With
            CLstsx.Sxym()


        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    Private Sub ToolStripMenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem26.Click

        Try
            xmldoc.Load(System.Windows.Forms.Application.StartupPath & "\SETTING\SYSTEM\配色方案\设置.xml")
            ' This scheme only resets the base and grid colours; it does not clear per-cell
            ' backgrounds or touch column locks.
            xmldoc.DocumentElement.SelectSingleNode("当前配色方案").InnerText = "分级方案"

            xmldoc.Save(System.Windows.Forms.Application.StartupPath & "\SETTING\SYSTEM\配色方案\设置.xml")
            ToolStripMenuItem24.Checked = False
            ToolStripMenuItem26.Checked = True
            PSFA = "分级方案"

            With FXMQD.GridM
                .AutoRedraw = False
                .BackColor1 = Color.White
                .BackColor2 = Color.White
                ' FromArgb with alpha 255 gives an opaque mid grey.
                .GridColor = Color.FromArgb(255, 192, 192, 192)
                .AutoRedraw = True
                .Refresh()
            End With

            With FJCDJ.GridM
                .AutoRedraw = False
                .BackColor1 = Color.White
                .BackColor2 = Color.White
                .GridColor = Color.FromArgb(255, 192, 192, 192)
                .AutoRedraw = True
                .Refresh()
            End With

            CLstsx.Sxym()
        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    Private Sub 软件设置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 软件设置ToolStripMenuItem.Click
        TabControl3.SelectTab(7)

    End Sub

    Private Sub 定额库维护ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 定额库维护ToolStripMenuItem.Click
        F_DEBJXT.ShowDialog()
    End Sub

    Private Sub 机械库维护ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 机械库维护ToolStripMenuItem.Click
        ' A new dialog instance is created on each click, so no state carries over between
        ' openings.
        Dim f As New F_JXSJBJXT
        f.ShowDialog()
    End Sub

    ''基础材料设置
    Private Sub ToolStripMenuItem76_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem76.Click
        Dim fmr As New BCCLSET
        fmr.ShowDialog()


    End Sub

    Private Sub ToolStripMenuItem87_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem87.Click
        '''浮锚设置
        F_FGSZ.ShowDialog()

    End Sub

    Private Sub 土石方状态转换系数表ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 土石方状态转换系数表ToolStripMenuItem.Click
        On Error Resume Next
        Dim F As New F_TSFXSB
        ' Manual positioning is what makes Left and Top take effect. On a screen 1920 pixels wide,
        ' Left = 1920 − 570 = 1350, placing the window near the right edge, 100 pixels from the
        ' top.
        F.StartPosition = FormStartPosition.Manual
        F.Left = My.Computer.Screen.Bounds.Width - 570
        F.Top = 100
        ' Show is non-modal, so the table stays open beside the main form.
        F.Show()
    End Sub

    Private Sub 人民币大小写转换系数ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 人民币大小写转换系数ToolStripMenuItem.Click
        On Error Resume Next
        ' The default instance is shown non-modally; errors such as showing a disposed form are
        ' ignored.
        F_DXXZH.Show()

    End Sub


    ''''''EXCEL合并
    Private Sub ToolStripMenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem29.Click
        EXCELJOIN.ShowDialog()
    End Sub

    Private Sub 统计分析ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 统计分析ToolStripMenuItem.Click
        ' The nine totals are read from the FYTJ_ variables as they stand; nothing is recalculated
        ' here. vbLf puts each item on its own line.
        MsgBox("建筑/机电/金结工程各项费用统计人工费=" & FYTJ_RGF & vbLf & "材料费=" & FYTJ_CLF & vbLf & "机械费=" & FYTJ_JXF & vbLf & "措施费=" & FYTJ_CSF & vbLf & "间接费=" & FYTJ_JJF & vbLf & "利润=" & FYTJ_LRF & vbLf & "人工补差=" & FYTJ_RGBC & vbLf & "材料补差=" & FYTJ_CLBC & vbLf & "税金=" & FYTJ_SJF)
    End Sub

    Private Sub ToolStripMenuItem80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem80.Click
        ' lx is set before the dialog opens and selects its mode; the handler further down opens
        ' the same form with lx = 2.
        DATA_OUT.lx = 1
        DATA_OUT.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出电子投标文件ToolStripMenuItem.Click
        DZBS_OUT_PM.DZBS_zbwj()
    End Sub

    Private Sub ToolStripMenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出电子招标ToolStripMenuItem.Click
        ''导出招标项目
        Dim jmdb As String
        ' The template database kept under the startup folder is copied to the chosen file.
        jmdb = Application.StartupPath & "\电子招标\招标文件\a.mdb"

        Dim ofg As New SaveFileDialog()
        ofg.Title = "选择输出路径"
        ofg.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\电子招标\"
        ofg.Filter = "浙江水利(*.电子招标)|*.电子招标|all files(*.*)|*.*"
        ofg.FilterIndex = 1
        ofg.OverwritePrompt = True
        ofg.DefaultExt = "电子招标"
        If ofg.ShowDialog = DialogResult.OK Then


            ' Len guards against an empty file name even after OK.
            If Len(ofg.FileName) > 0 Then

                If My.Computer.FileSystem.FileExists(ofg.FileName) Then    '检测文件是否存在
                    ' The existing file is deleted first because CopyFile without the overwrite
                    ' flag throws when the target exists; OverwritePrompt has already asked the
                    ' user.
                    My.Computer.FileSystem.DeleteFile(ofg.FileName)
                End If
                My.Computer.FileSystem.CopyFile(jmdb, ofg.FileName)
                ' lx = 2 and the copied file's path are handed to DZBS_OUT_QZ before it opens; the
                ' open handler uses lx = 1 with the selected file.
                DZBS_OUT_QZ.lx = 2
                DZBS_OUT_QZ.lj = ofg.FileName
                DZBS_OUT_QZ.ShowDialog()
            End If
        End If


    End Sub

    Private Sub ToolStripMenuItem81_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem81.Click
        DATA_OUT.lx = 2
        DATA_OUT.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开电子招标ToolStripMenuItem.Click
        Dim ofg As New OpenFileDialog()
        ofg.Title = "选择打开的工程"
        ofg.Filter = "garvidor(*.电子招标)|*.电子招标|all files(*.*)|*.*"
        ofg.FilterIndex = 1
        ofg.ShowReadOnly = True
        ofg.DefaultExt = "电子招标"
        If ofg.ShowDialog = DialogResult.OK Then
            If Len(ofg.FileName) > 0 Then
                ' Mode 1 opens an existing file; the file is passed by path and not copied.
                DZBS_OUT_QZ.lx = 1
                DZBS_OUT_QZ.lj = ofg.FileName
                DZBS_OUT_QZ.ShowDialog()
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ToolStripMenuItem43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出擎洲水利清单ToolStripMenuItem.Click
        DCHYQD.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导入擎洲水利清单ToolStripMenuItem.Click
        '导入清单
        Dim xmldoc As New XmlDocument
        ' This local xmldoc hides the form-level field of the same name, and external DTDs and
        ' entities are not resolved.
        xmldoc.XmlResolver = Nothing
        Dim ofg As New OpenFileDialog()
        ofg.Title = "选择导入的清单格式"
        ofg.Filter = "garvidor(*.擎洲水利清单)|*.擎洲水利清单|all files(*.*)|*.*"
        ofg.FilterIndex = 1
        ofg.ShowReadOnly = True
        ofg.DefaultExt = "擎洲水利清单"
        If ofg.ShowDialog = DialogResult.OK Then
            xmldoc.Load(ofg.FileName)
            ' All three flags are switched for the bulk load and restored, in the same order,
            ' before XMQDJLS runs.
            YNCX = False
            cxjsing = True
            YNsrdeh = False
            With FXMQD.GridM
                ' Setting Rows to 2 drops every data row and keeps only rows 0 and 1. Each root
                ' child element then becomes one appended row: element 0 goes to row 2, element 1
                ' to row 3.
                .Rows = 2
                .AutoRedraw = False
                For i = 1 To xmldoc.DocumentElement.ChildNodes.Count
                    .AddItem("", True)


                    ' Each child must carry all eight attributes; a missing one makes
                    ' Attributes(...) return Nothing and the .Value read throw.
                    .Cell(i + 1, 3).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("序号").Value
                    .Cell(i + 1, 5).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("编码").Value
                    .Cell(i + 1, 6).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("清单名称").Value
                    .Cell(i + 1, 10).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("单位").Value
                    .Cell(i + 1, 12).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("工程量").Value
                    .Cell(i + 1, 20).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("备注").Value
                    .Cell(i + 1, 19).Text = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("技术条款").Value
                    ' The LE value is kept as the Tag on column 5 rather than shown as text.
                    .Cell(i + 1, 5).Tag = xmldoc.DocumentElement.ChildNodes(i - 1).Attributes("LE").Value

                Next
                YNCX = True
                cxjsing = False
                YNsrdeh = True
                ' The totals and the page refresh run while redraw is still off, so the grid
                ' repaints once at the end.
                XMQDJLS()


                CLstsx.Sxym()
                .AutoRedraw = True
                .Refresh()
            End With

        End If

    End Sub

    Private Sub 导出招标项目ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutZBMenuItem.Click
        ' Only project type 2 can export; for any other type the click does nothing.
        If ZT_PType = 2 Then
            '招标文件分类导出
            Check.ShowDialog()
        End If
    End Sub

    Private Sub 导入招标文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportZBMenuItem.Click
        If ZT_PType = 3 Then
            ' Area "71" gets form type 6 and any other area gets 2. The value is set before
            ' Tenderfrm is shown.
            If ZT_AreaID = "71" Then
                ZT_FormType = 6
            Else
                ZT_FormType = 2
            End If

            Tenderfrm.ShowDialog()
        End If
    End Sub


    Private Sub 导出组ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutZJMenuItem.Click
        ' An empty ZT_ZBVersion means no tender file has been imported, so the export is refused
        ' with a message.
        If ZT_ZBVersion = "" Then
            MsgBox("未导入招标文件！请先导入招标文件，组价！")
        Else

            If ZT_PType = 3 Then
                '标准投标项目分类导出
                Check.ShowDialog()
            End If

        End If
    End Sub

    Private Sub UpdateZBMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateZBMenuItem.Click
        If ZT_PType = 3 Then
            ' Form type 3 is set before the update dialog opens, and only for project type 3.
            ZT_FormType = 3
            UpdateTenderfrm.ShowDialog()
        End If
    End Sub

    Private Sub ToolStripMenuItem52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem52.Click
        Dim userBug As String
        userBug = ToolStripTextBox2.Text
        userBug = HttpUtility.UrlEncode(userBug, System.Text.Encoding.UTF8)
        ' Process.Start with a web address opens it in the system's default browser.
        System.Diagnostics.Process.Start("http://www.support-portal.example/content.php?cid=4&gid=2")


    End Sub

    Private Sub ToolStripMenuItem53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem53.Click
        Dim userBug As String
        userBug = ToolStripTextBox2.Text
        userBug = HttpUtility.UrlEncode(userBug, System.Text.Encoding.UTF8)
        ' Same launch as above for a different support page.
        System.Diagnostics.Process.Start("http://www.support-portal.example/ask.php?gid=2")

    End Sub

    Private Sub ToolStripMenuItem54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem54.Click
        Dim userBug As String
        userBug = ToolStripTextBox2.Text
        userBug = HttpUtility.UrlEncode(userBug, System.Text.Encoding.UTF8)
        ' Same launch for another support page.
        System.Diagnostics.Process.Start("http://www.support-portal.example/content.php?cid=9&gid=2")
    End Sub

    Private Sub ToolStripMenuItem55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem55.Click
        Dim userBug As String
        userBug = ToolStripTextBox2.Text
        userBug = HttpUtility.UrlEncode(userBug, System.Text.Encoding.UTF8)
        ' Same launch for the video page.
        System.Diagnostics.Process.Start("http://www.support-portal.example/video.php?gid=2")
    End Sub

    Private Sub ToolStripMenuItem66_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem66.Click
        Dim userBug As String
        userBug = ToolStripTextBox2.Text
        userBug = HttpUtility.UrlEncode(userBug, System.Text.Encoding.UTF8)
        ' Same launch for a page in a different group.
        System.Diagnostics.Process.Start("http://www.support-portal.example/content.php?cid=10&gid=4")

    End Sub

    Private Sub 帮助文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 帮助文件ToolStripMenuItem.Click
        ' Shell starts the HTML Help viewer on the .chm file beside the executable and returns
        ' without waiting.
        Shell("hh.exe " & Application.StartupPath & "\帮助文件.chm")
    End Sub

    Private Sub ToolStripMenuItem60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem60.Click

        ' With errors resumed, a failed Shell call leaves SHELL1 unassigned instead of raising.
        On Error Resume Next
        Dim SHELL1 As Object


        SHELL1 = Shell("C:\Program Files\Internet Explorer\Iexplore.exe http://www.support-portal.example/helpdoc/index.html")
        ' When the launch under C: fails, SHELL1 stays empty, which equals 0, and the same browser
        ' path under D: is tried.
        If SHELL1 = 0 Then
            SHELL1 = Shell("D:\Program Files\Internet Explorer\Iexplore.exe http://www.support-portal.example/helpdoc/index.html")
        End If

    End Sub


    Private Sub ToolStripMenuItem43_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem43.Click

        On Error Resume Next
        Dim SHELL1 As Object


        SHELL1 = Shell("C:\Program Files\Internet Explorer\Iexplore.exe http://www.download-portal.example/downdetail.php?id=4843")
        ' Same two-path browser launch as the help-document handler, for the download page.
        If SHELL1 = 0 Then
            SHELL1 = Shell("D:\Program Files\Internet Explorer\Iexplore.exe http://www.download-portal.example/downdetail.php?id=4843")
        End If


    End Sub
End Class
