' Builds the report chosen in one of two report trees and shows it in the report grid. The handler
' runs only when Dog.f1 is 1. It then finds the selected tree node from the active row of the grid
' beside the tree and dispatches on that node's text. On the second tab the match is on full
' captions; on the first it is on a numeric prefix plus the parent group. Shared form fields (DFA,
' hc, XTGZMS, RJDQ, CGSCDELX) steer which generator runs and with which part number. Finally
' Grid1's selection mode and page numbering are reset for the built report.
Imports VB = Microsoft.VisualBasic
Imports FlexCell.Grid
Imports FlexCell.PageLayout
Imports System.Data.OleDb


Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' A failing statement is skipped and the next one runs, for example a missing node or CInt
        ' on non-numeric text. A bad selection then usually yields no report instead of an error
        ' dialog, and the grid settings at the end still run.
        On Error Resume Next
        GC.Collect()
        ' Without this check no report is built: the message asks the user to insert the dongle,
        ' and the sub returns before the grid settings at the end.
        If Dog.f1 <> 1 Then
            MsgBox("当前没有检测到加密狗，请插入加密狗")
            Exit Sub
        End If

        gd = 1
        ' Tab index 1 holds the tree whose nodes are matched by their full caption text. Tab index
        ' 0 is handled further down by numeric prefix.
        If TabControl3.SelectedIndex = 1 Then
            Dim nodeText As String
            Dim findnode As Node
            ' The tree node is looked up with the active grid row plus one. parentText is needed
            ' only for the concrete-mortar group test further down.
            findnode = m_Tree.FindNode(Grid2.ActiveCell.Row + 1)
            nodeText = findnode.Text
            Dim parentText As String
            parentText = findnode.Parent.Text
            Dim grandText As String
            If 2 < findnode.Level Then
                grandText = findnode.Parent.Parent.Text
            End If
            ' Each branch compares exact caption strings, so a renamed node silently matches
            ' nothing and builds no report.
            If nodeText = "(1)封面" Then
                ' When DFA is "YES", the part number is the text before the first "-" in
                ' ComboBox4. For example, "3-Main dam" gives 3. Otherwise part 1 is used.
                If DFA = "YES" Then
                    CGSC.BJFM(CInt(ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    CGSC.BJFM(1)
                End If
            ElseIf nodeText = "(2)总概算表" Then
                zgsb()
            ElseIf nodeText = "(3)概算工程量清单" Then
                ' Exit Sub here leaves before the page-number and selection-mode setup at the end,
                ' so an unchosen part leaves Grid1 settings as they were.
                If ComboBox2.Text = "请下拉选择" Then MsgBox("请下拉选择分部") : Exit Sub
                ' Val reads the leading number of the first segment. "2-Earthwork" gives 2, and
                ' text with no leading digits gives 0.
                Dim gh() As String = ComboBox2.Text.Split("-")
                Gsqdb(Val(gh(0)))
            ElseIf nodeText = "(4)报价汇总表" Then
                If DFA = "YES" Then
                    ' Unlike the cover branch, the part number is passed as the raw split segment
                    ' without CInt. The second argument is 3 in the multi-part case and 2
                    ' otherwise.
                    CGSC.bjhzbcg((ComboBox4.Text.Split("-").GetValue(0)), 3)
                Else
                    CGSC.bjhzbcg((1), 2)
                End If
            ElseIf nodeText = "(5)工程量清单表(合并)" Then
                ' qddjfxb runs only while hc is 0, and hc is then set to 1. Later merged or
                ' per-part bill reports therefore skip that preparation step.
                If hc = 0 Then
                    CLSJCL.qddjfxb()
                    hc = 1
                End If
                If DFA = "YES" Then
                    CGSC.scqd(CInt(ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    CGSC.scqd(1)
                End If
            ElseIf nodeText = "(6)工程量清单表(按分部)" Then
                If hc = 0 Then
                    CLSJCL.qddjfxb()
                    hc = 1
                End If
                ' The preparation above already ran, and hc is set, even if the user is then
                ' stopped for not choosing a part.
                If ComboBox2.Text = "请下拉选择" Then MsgBox("请下拉选择分部") : Exit Sub
                Dim gh() As String = ComboBox2.Text.Split("-")
                CGSC.scqdfb(Val(gh(0)))
            ElseIf nodeText = "7.1-套价分析表" Then
                If DFA = "YES" Then
                    CGSC.TJFXB((ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    ' The single-part case passes 0 here, whereas most other DFA-dependent
                    ' branches pass 1.
                    CGSC.TJFXB(0)
                End If
            ElseIf nodeText = "7.2-定额单价汇总表" Then
                Dedjhzb()
            ElseIf nodeText = "7.3-单价费用分析汇总表" Then
                ' The argument is the text of cell row 9, column 2 of the main form's parameter
                ' grid. The 7.4 branch converts the same cell with CInt, so non-numeric text there
                ' skips that call.
                DJHZB(FrmMAIN.RJCSGRID.Cell(9, 2).Text)
            ElseIf nodeText = "7.4-分部报价组成表" Then
                DJHZBHJ(CInt(FrmMAIN.RJCSGRID.Cell(9, 2).Text))
            ElseIf nodeText = "7.5-总价项目分解表" Then
                ' Both region variants require a chosen part in ComboBox2. Only the builder
                ' differs when RJDQ is the "象山" region value.
                Select Case RJDQ
                    Case "象山"
                        If ComboBox2.Text = "请下拉选择" Then MsgBox("请下拉选择分部") : Exit Sub
                        Dim gh() As String = ComboBox2.Text.Split("-")
                        ZJXMFJB_XS(Val(gh(0)))
                    Case Else
                        If ComboBox2.Text = "请下拉选择" Then MsgBox("请下拉选择分部") : Exit Sub
                        Dim gh() As String = ComboBox2.Text.Split("-")
                        ZJXMFJB(Val(gh(0)))
                End Select
            ElseIf nodeText = "7.5.1-总价项目汇总表" Then
                If DFA = "YES" Then
                    ZJXMHZB((ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    ZJXMHZB(1)
                End If
            ElseIf nodeText = "7.6-暂定价项目汇总表" Then
                If DFA = "YES" Then
                    CGSC.zdxmhbz((ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    CGSC.zdxmhbz(1)
                End If
            ElseIf nodeText = "8.1-人工费单价汇总表" Then
                ' Captions 8.1 and 8.2 both produce the same report call.
                CGSC.GLJDJHZB()
            ElseIf nodeText = "8.2-工料单价汇总表" Then
                CGSC.GLJDJHZB()
            ElseIf nodeText = "8.3-工料机用量统计汇总表" Then
                CGSC.GLJYLHJ()
            ElseIf nodeText = "8.4-主材预算价格计算汇总表" Then
                CGSC.ZCYSDJFX()
            ElseIf nodeText = "8.5-主材用量分析表" Then
                Zyclylfxb()
            ElseIf nodeText = "8.6-暂定价材料汇总" Then
                CGSC.GLJZDCL()
            ElseIf parentText = "(9)混凝土砂浆类" Then
                If nodeText = "9.1-级配分析表" Then
                    CGSC.HNTJPQD()
                ElseIf nodeText = "9.2-级配明细表" Then
                    Hntsjjp()
                End If
            ElseIf nodeText = "10.1-机械单价汇总表" Then
                CGSC.Jxdjhzb()
            ElseIf nodeText = "10.2-机械单价分析表" Then
                ' XTGZMS 3 selects the alternate machinery analysis. Values outside 1 to 5 build
                ' nothing.
                Select Case XTGZMS
                    Case 1, 2, 4, 5
                        CGSC.JXDJFXB()
                    Case 3
                        CGSC.JXDJFXB3()
                End Select
            ElseIf nodeText = "10.3-机械用量统计表" Then
                CGSC.JXYLHZB()
            ElseIf nodeText = "11.1-电价计算表" Then
                Djjs()
            ElseIf nodeText = "11.2-风价计算表" Then
                Fjjs()
            ElseIf nodeText = "11.3-水价计算表" Then
                Sjjs()
            ElseIf nodeText = "11.4-风水价计算表" Then
                fsj()
            ElseIf nodeText = "12.0-人工单价计算表" Then
                CGSC.bbslrgdj()
            ElseIf nodeText = "12.1-费率表" Then
                Flb()
            ElseIf nodeText = "12.1.1-费率表" Then
                flb_jg()
            ElseIf nodeText = "12.2-基础单价汇总表" Then
                CGSC.Jcdjhzb()
            ElseIf nodeText = "12.3-基础单价分析表" Then
                CGSC.Jcdfxb()

            ElseIf nodeText = "12.4-工程量计算汇总表" Then
                Gcljsqd()
            ElseIf nodeText = "12.4.1-清单工程量计算书" Then
                If DFA = "YES" Then
                    CGSC.qdjss((ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    CGSC.qdjss(1)
                End If
            ElseIf nodeText = "12.5-甲供材料" Then
                CGSC.Jgcl()
            ElseIf nodeText = "12.6-甲供机械" Then
                CGSC.Jgjx()
            ElseIf nodeText = "12.7-计日工" Then
                If RJDQ = "象山" Then
                    CGSC.JRG_xs()
                Else
                    CGSC.Jrg()
                End If
            ElseIf nodeText = "12.8-分年投资计算表" Then
                Fntz()
            ElseIf nodeText = "12.9-融资利息计算表" Then
                Rzlx()

            ElseIf nodeText = "12.10-造价审核表" Then
                zjshhzb()

            ElseIf nodeText = "(13)单价分析表" Then
                ' LASTROW runs before the mode switch for every generation mode. The non-DFA quota
                ' case calls it again, and the other modes call their own row routines afterwards.
                LASTROW()
                ' ComboBox5 selects one of four unit-price analysis modes, each recorded in
                ' CGSCDELX. Project list by quota gives 1, base price by quota gives 2, project
                ' list by bill gives 3, and base price by bill gives 4.
                Select Case ComboBox5.Text
                    Case "项目清单-按定额生成"
                        '=手工制表单价分析表
                        CGSCDELX = 1
                        If DFA = "YES" Then
                            LASTROWDBD((ComboBox4.Text.Split("-").GetValue(0)))
                            Select Case XTGZMS
                                Case 1, 3
                                    ' XTGZMS picks the analysis builder: 1 or 3 uses DJFXB with a
                                    ' part number, 2 uses DJFXB_bs, 5 uses DJFXB_CQ and 4 uses
                                    ' DJFXB_SX. The file argument joins Label5 and ComboBox1 with
                                    ' a backslash, for example "dir" and "name" become "dir\name".
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, (ComboBox4.Text.Split("-").GetValue(0)))
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select

                        Else
                            LASTROW()
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select
                        End If
                    ' Bill-based modes run qddjfxb unconditionally here, without checking or
                    ' setting the hc flag.
                    Case "项目清单-按清单生成"
                        CLSJCL.qddjfxb()
                        CGSCDELX = 3
                        If DFA = "YES" Then
                            LASTROWDBD((ComboBox4.Text.Split("-").GetValue(0)))
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, (ComboBox4.Text.Split("-").GetValue(0)))
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select
                        Else
                            ' In single-part mode the bill variant prepares rows with QDLASTROW
                            ' instead of LASTROW.
                            QDLASTROW()
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select
                        End If
                    ' Base-price modes ignore DFA and always pass part 1 to DJFXB.
                    Case "基础单价-按定额生成"
                        JCLASTROW()
                        CGSCDELX = 2
                        Select Case XTGZMS
                            Case 1, 3
                                DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                            Case 2
                                DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 5
                                DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 4
                                DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                        End Select
                    Case "基础单价-按清单生成"
                        CLSJCL.qddjfxb()
                        JCQDLASTROW()
                        CGSCDELX = 4
                        Select Case XTGZMS
                            Case 1, 3
                                DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                            Case 2
                                DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 5
                                DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 4
                                DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                        End Select
                End Select
            End If

        ElseIf TabControl3.SelectedIndex = 0 Then

            ' The standard-report tree is matched by the node's leading code and its parent group.
            ' The same report can carry a different code under each of the three parent groups.
            Dim nodeText As String
            Dim findnode As Node
            findnode = m_BZTree.FindNode(Grid5.ActiveCell.Row + 1)
            nodeText = findnode.Text
            ' Appending "" turns a missing caption into an empty string, and PadRight(4) makes it
            ' at least four characters. For example, "01" becomes "01  ", so the Substring(0, 2)
            ' and Substring(0, 4) calls below cannot run past the end.
            nodeText = (nodeText & "").PadRight(4)
            Dim parentText As String
            parentText = findnode.Parent.Text
            Dim grandText As String
            If 2 < findnode.Level Then
                grandText = findnode.Parent.Parent.Text
            End If

            ' Code "01" selects the cover under any parent, while "02" selects it only under
            ' ZT_BidMan or ZT_KZJ. Under ZT_TenderMan, "02" matches nothing and "03" is a separate
            ' report.
            If nodeText.Substring(0, 2) = "01" Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "02") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "02") Then
                CGSC.BJFM(1)
            ElseIf parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "03" Then
                CGSC.BZ_ZSM()
            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "04") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "03") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "03") Then
                CGSC.bjhzbcg((1), 2)

            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "05") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "04") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "04") Then
                Dim i As Integer
                ' GetPositionBySign maps a fixed sign number to a part position. The per-part bill
                ' list is built only when the result is positive, so an unmatched sign builds
                ' nothing.
                i = GetPositionBySign(1)
                If i > 0 Then
                    CGSC.scqdfb(i)
                End If
            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "06") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "05") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "05") Then
                Dim i As Integer
                i = GetPositionBySign(2)
                If i > 0 Then
                    CGSC.scqdfb(i)
                End If
            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "07") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "06") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "06") Then
                Dim i As Integer
                ' When ZT_AreaID is "71", sign 3 is used instead of sign 11 to locate the part for
                ' this report.
                If ZT_AreaID = "71" Then
                    i = GetPositionBySign(3)
                Else
                    i = GetPositionBySign(11)
                End If
                If i > 0 Then
                    CGSC.scqdfb(i)
                End If

            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "08") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "07") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "07") Then
                Dim i As Integer
                i = GetPositionBySign(4)
                If i > 0 Then
                    CGSC.scqdfb(i)
                End If
            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "09") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "08") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "08") Then
                Dim i As Integer
                i = GetPositionBySign(5)
                If i > 0 Then
                    CGSC.scqdfb(i)
                End If
            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "10") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "09") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "09") Then
                CGSC.Jrg()
            ElseIf (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "11") Or (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "13") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "13") Then
                CGSC.Jgcl()
            ElseIf parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "12" Then
                CGSC.StandJgjx()
            ElseIf ((parentText = ZT_BidMan Or parentText = ZT_KZJ) And nodeText.Substring(0, 2) = "10") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "13") Then
                ' This is the same hc-guarded preparation as the merged bill list on the other
                ' tab, so one run of qddjfxb serves both tabs.
                If hc = 0 Then
                    CLSJCL.qddjfxb()
                    hc = 1
                End If
                If DFA = "YES" Then
                    CGSC.scqd(CInt(ComboBox4.Text.Split("-").GetValue(0)))
                Else
                    CGSC.scqd(1)
                End If
            ElseIf (parentText = ZT_BidMan Or parentText = ZT_KZJ) And nodeText.Substring(0, 2) = "11" Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "14") Then
                CGSC.Jcdjhzb()

            ElseIf ((parentText = ZT_BidMan Or parentText = ZT_KZJ) And nodeText.Substring(0, 2) = "12") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "15") Then
                CGSC.HNTJPQD() '混凝土级配表
            ElseIf ((parentText = ZT_BidMan Or parentText = ZT_KZJ) And nodeText.Substring(0, 2) = "14") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "16") Then
                CGSC.GLJDJHZB()
            ElseIf ((parentText = ZT_BidMan Or parentText = ZT_KZJ) And nodeText.Substring(0, 2) = "15") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "17") Then
                Select Case XTGZMS
                    Case 1, 2, 4, 5
                        CGSC.JXDJFXB()
                    Case 3
                        CGSC.JXDJFXB3()
                End Select
            ElseIf (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "16") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "18") Then
                Select Case RJDQ
                    Case "象山"
                        ' Unlike the other tab, an unchosen part only shows the message and does
                        ' not leave the sub, so the grid settings at the end still run.
                        If ComboBox2.Text = "请下拉选择" Then
                            MsgBox("请下拉选择分部")
                        Else
                            Dim gh() As String = ComboBox2.Text.Split("-")
                            ZJXMFJB_XS(Val(gh(0)))
                        End If
                    Case Else
                        If ComboBox2.Text = "请下拉选择" Then
                            MsgBox("请下拉选择分部")
                        Else
                            Dim gh() As String = ComboBox2.Text.Split("-")
                            ZJXMFJB(Val(gh(0)))
                        End If
                End Select

            ElseIf ((parentText = ZT_BidMan Or parentText = ZT_KZJ) And nodeText.Substring(0, 2) = "17") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "19") Then
                ' This repeats the four-mode unit-price analysis from the other tab: same CGSCDELX
                ' values, same row preparation and same builder choice by XTGZMS.
                LASTROW()
                Select Case ComboBox5.Text
                    Case "项目清单-按定额生成"
                        '=手工制表单价分析表
                        CGSCDELX = 1
                        If DFA = "YES" Then
                            LASTROWDBD((ComboBox4.Text.Split("-").GetValue(0)))
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, (ComboBox4.Text.Split("-").GetValue(0)))
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)

                            End Select
                        Else
                            LASTROW()
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select
                        End If
                    Case "项目清单-按清单生成"
                        CLSJCL.qddjfxb()
                        CGSCDELX = 3
                        If DFA = "YES" Then
                            LASTROWDBD((ComboBox4.Text.Split("-").GetValue(0)))
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, (ComboBox4.Text.Split("-").GetValue(0)))
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select
                        Else
                            QDLASTROW()
                            Select Case XTGZMS
                                Case 1, 3
                                    DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                                Case 2
                                    DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 5
                                    DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                                Case 4
                                    DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            End Select
                        End If
                    Case "基础单价-按定额生成"
                        JCLASTROW()
                        CGSCDELX = 2
                        Select Case XTGZMS
                            Case 1, 3
                                DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                            Case 2
                                DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 5
                                DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 4
                                DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                        End Select
                    Case "基础单价-按清单生成"
                        CLSJCL.qddjfxb()
                        JCQDLASTROW()
                        CGSCDELX = 4
                        Select Case XTGZMS
                            Case 1, 3
                                DJFXB.ZDY(Label5.Text & "\" & ComboBox1.Text, 1)
                            Case 2
                                DJFXB_bs.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 5
                                DJFXB_CQ.ZDY(Label5.Text & "\" & ComboBox1.Text)
                            Case 4
                                DJFXB_SX.ZDY(Label5.Text & "\" & ComboBox1.Text)
                        End Select
                End Select

            ElseIf (parentText = ZT_BidMan And nodeText.Substring(0, 4) = "18.1") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 4) = "20.1") Then
                Djjs()
            ElseIf (parentText = ZT_BidMan And nodeText.Substring(0, 4) = "18.2") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 4) = "20.2") Then
                fsj()
            ElseIf (parentText = ZT_BidMan And nodeText.Substring(0, 4) = "18.3") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 4) = "20.3") Then
                CGSC.Jcdfxb()
            ElseIf (parentText = ZT_BidMan And nodeText.Substring(0, 2) = "19") Or (parentText = ZT_TenderMan And nodeText.Substring(0, 2) = "21") Or (parentText = ZT_KZJ And nodeText.Substring(0, 2) = "16") Then
                CGSC.GLJYLHJ()

            End If
        End If
        ' This step runs after any branch, including when no node matched, but not after an
        ' earlier Exit Sub. Selection mode 0 is set only when ZCMS and Mog.RetCod are both 0;
        ' otherwise mode 3 is set.
        If ZCMS = 0 And Mog.RetCod = 0 Then
            Grid1.SelectionMode = 0
        Else
            Grid1.SelectionMode = 3
        End If
        '还原能修改单元格
        Grid1.PageSetup.FirstPageNumber = NumericUpDown4.Value
        ' Page numbering starts from NumericUpDown4 for whichever report was just built. The
        ' printer name is reset on every click.
        Grid1.PageSetup.PrinterName = ""
    End Sub
End Class
