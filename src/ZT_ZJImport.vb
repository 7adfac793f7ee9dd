' Imports a tender file into the pricing grids. The chosen file is copied to ZT_TempPath and
' connected. ImportTenderFile then reads project and version data, and its result decides whether
' anything else runs. Next, FXMQD.GridM is rebuilt: the management root row first, then budget
' nodes for spec types 1, 2 and 11, then measures and other nodes, each block appended below the
' last. Materials go into FCLK.GRID1, and audit parameters and the project memo go to FrmMAIN. The
' shared RST recordset and CNN connection carry most queries, so each reader closes RST first if
' it is still open.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Bitmap
Imports System.Drawing.Image
Imports System.Math
Imports FlexCell

Imports System.IO.File
Public Class ZT_ZJImport
    ''' <summary>
    ''' Set True at the start of each import and cleared by any missing management node; later steps
    ''' still run after a failure, and this flag alone picks the success or failure ending.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Runs the whole import in a fixed order. The temp copy must exist before connectdatebase, and
    ''' ImportManageNode must fill row 1 before the budget, measures and other imports append rows
    ''' below it.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' An empty path returns before any file is copied or connection opened, so no cleanup is
        ' needed here.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim Astr As String = Tenderfrm.TextBox1.Text

        mysuccess = True
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads this copy rather than the chosen file; the copy is deleted on both the
        ' early-exit path and the normal end.
        FileSystem.FileCopy(Astr, ZT_TempPath)
        connectdatebase()

        ' These three flags hold their import values for the whole run and are set back to the
        ' opposite values on both exits, so any early return must restore them too.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' On failure the grids are untouched, but project fields that ImportTenderFile already
        ' wrote to FrmMAIN.Grid8 before a later check failed stay as written.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        '要保证导入速度，考虑在插数据的时候不会出发数量计算
        FXMQD.GridM.AutoRedraw = False
        ' Keeps only the header and row 1; row 1 becomes the root that ImportManageNode tags, and
        ' every imported block is appended after it.
        FXMQD.GridM.Rows = 2
        ImportManageNode()


        '导入永久工程量
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 each look up one management node; a missing one shows a message
        ' and clears mysuccess, but the remaining blocks are still imported.
        Dim AGuid As String = GetGuidByAtype(1)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        AGuid = GetGuidByAtype(2)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If


        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        AGuid = GetGuidByAtype(11)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        '施工临时工程清单表
        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()
        '其他项目清单表
        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        '招标工程量清单表
        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()

        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import flags still set and again after they are restored, and
        ' Jllevel follows the second run.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()


        Tenderfrm.ProgressBar1.Value = 90
        ' Redraw is switched back on and the grid refreshed before freshAmount, after all rows
        ' were added without repainting.
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' Only the success path locks the grids, clears myAL and myhf and closes the form; the
        ' connection close and temp-file delete after this block run on both paths.
        If mysuccess Then
            LockFXMQD_GridM()

            LockProjectInfo()

            myAL.Clear()
            myhf.Clear()

            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj()

            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            CLstsx.Sxym()
            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub


    ''' <summary>
    ''' Tags grid row 1 as the root from the first td_ManageNode row with mano_Type 1: column 1 gets
    ''' the node ID and columns 20 and 22 get 1, the same flags every imported row receives.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim strsql As String = "select * from td_ManageNode " & " where mano_Type=1"

        If RST.State = 1 Then
            RST.Close()
        End If
        ' CursorType 3 (static) and LockType 1 (read-only) give a cursor whose RecordCount is
        ' filled in, which the count test below relies on.
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ' A missing management node is reported and clears mysuccess. This function returns True
        ' in every case.
        Return True
    End Function
    ''' <summary>
    ''' Reads FileVersion into ZT_ZBVersion, the project row into ZT_PGuid and the FrmMAIN.Grid8
    ''' fields, then compares the file's area ID with ZT_AreaID. It returns False when the project
    ''' row or version row is missing or the areas differ; a missing TenderFile row is simply
    ''' skipped.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        '清单版本信息
        Dim strsql As String = "select * from TenderFile  "

        ' Every reader here closes RST first if it is open, because several functions return
        ' without closing it (for example the area-mismatch return below and GetGuidByAtype).
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        '不的工程信息
        strsql = "select * from td_Project"

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            Dim Arow As Integer
            Arow = GetPRowbyCode("GCMC")
            ' A row of -1 means the code was not found in Grid8, so that field is skipped; only
            ' the project name cell is locked.
            If Arow > -1 Then
                FrmMAIN.Grid8.Cell(Arow, 2).Text = RST.Fields("proj_Name").Value.ToString()
                FrmMAIN.Grid8.Cell(Arow, 2).Locked = True
            End If
            Arow = GetPRowbyCode("HTBH")
            If Arow > -1 Then
                FrmMAIN.Grid8.Cell(Arow, 2).Text = RST.Fields("proj_Code").Value.ToString()
            End If
            Arow = GetPRowbyCode("ZBRMC")
            If Arow > -1 Then
                FrmMAIN.Grid8.Cell(Arow, 2).Text = RST.Fields("proj_Investor").Value.ToString()
            End If
            Arow = GetPRowbyCode("DLRMC")
            If Arow > -1 Then
                FrmMAIN.Grid8.Cell(Arow, 2).Text = RST.Fields("proj_WriteUnit").Value.ToString()
            End If

            FrmMAIN.Grid8.Refresh()


        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If


        strsql = "select * from td_VerInfo"

        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so IDs that differ only by surrounding spaces, such as " 12"
            ' and "12", count as equal.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                Return False
            End If


        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If

        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns the ID of the first management node with the given spec type, or "" when none
    ''' exists; the caller treats "" as a missing node.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim strsql As String = "select * from td_ManageNode " & " where mano_SpecType= " & ASpecType
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends two blank rows to GridM, and tags both with level ALevel + 1 in column 5 so they sit
    ''' one level below ALevel.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    ''' <summary>
    ''' Appends one GridM row per budget node of the given management node, in buno_IdxCode order so
    ''' children follow their parents. The local RST hides the shared one, so the shared recordset
    ''' is left untouched. It reads until EOF with a default cursor, so RecordCount is not needed.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim strsql As String
        Dim Level As Integer
        Dim RST As New ADODB.Recordset
        strsql = "select * from td_BudgetNode " & " where buno_ManageNodeID='" & AGuid & "' order by buno_IdxCode asc"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN)

        Do While Not RST.EOF
            With FXMQD.GridM
                ' Every three characters of the index code add one level: "001" gives Int(3/3)+1 =
                ' 2, and "001002" gives 3, which places these rows one level below the level-1
                ' root.
                Level = Int((RST.Fields("buno_IdxCode").Value.ToString.Length) / 3) + 1
                .AddItem("", True)
                ' The row with code "001" stands for the management node itself, so it carries the
                ' management node ID and records AType in column 21; all deeper rows carry their
                ' own budget node ID.
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Holds the row count after AddItem, which is the new row's index plus one: a grid
                ' of 2 rows grows to 3, the new row is index 2, and the tag is 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Level

                '可计算量模板用"标志
                .Cell(.Rows - 1, 10).Tag = "True"
                '上下限
                If Val(RST.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RST.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = RST.Fields("buno_JobContent").Value.ToString

                ' Quantity is shown only for type "2" nodes; a null amount gives an empty cell,
                ' and Val normalises the number text, so "12.50" is shown as "12.5".
                If RST.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("buno_Amount").Value), "", CStr(Val(RST.Fields("buno_Amount").Value)))
                End If
                ' Budget type "1" marks a provisional-price item, which also shows its non-zero
                ' upper limits as text in columns 15 and 16 alongside the tag copy.
                If RST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"

                    If Val(RST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RST.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If Val(RST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RST.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("buno_Memo").Value.ToString

            End With
            RST.MoveNext()
        Loop
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Follows the same row layout as ImportBudgetNode for measures nodes, with three differences.
    ''' The "001" row gets a new upper-case GUID instead of a stored ID. Its column 21 tag is "4".
    ''' Column 17's tag holds only two slots, bid upper and bid lower, so 100 and 0 give "100,".
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim strsql As String
        Dim Level As Integer
        Dim RST As New ADODB.Recordset
        strsql = "select * from td_MeasuresNode  " & " order by meno_IdxCode asc"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN)
        Do While Not RST.EOF
            With FXMQD.GridM
                Level = Int((RST.Fields("meno_IdxCode").Value.ToString.Length) / 3) + 1
                .AddItem("", True)
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Level
                '可计算量模板用"标志
                .Cell(.Rows - 1, 10).Tag = "True"
                '上下限
                If Val(RST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("meno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = RST.Fields("meno_JobContent").Value.ToString

                If RST.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("meno_Amount").Value), "", CStr(Val(RST.Fields("meno_Amount").Value)))
                End If

                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString
            End With
            RST.MoveNext()
        Loop
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Uses the same row layout for other-item nodes, with two differences. The "001" row gets a
    ''' new GUID and type tag "5", and there is no limits tag. The amount is written for every row,
    ''' and price and total go into columns 15 and 17 as text.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim strsql As String
        Dim Level As Integer
        Dim RST As New ADODB.Recordset
        strsql = "select * from td_OtherNode  " & " order by otno_IdxCode asc"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN)
        Do While Not RST.EOF
            With FXMQD.GridM
                Level = Int((RST.Fields("otno_IdxCode").Value.ToString.Length) / 3) + 1
                .AddItem("", True)
                If RST.Fields("otno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "5"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Level

                '可计算量模板用"标志
                .Cell(.Rows - 1, 10).Tag = "True"

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("otno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString

                .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString

                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("otno_Amount").Value), "", CStr(Val(RST.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString
            End With
            RST.MoveNext()
        Loop
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges td_BasicList into FCLK.GRID1 by material code in column 1: matching rows are
    ''' overwritten and locked, and codes with no match are appended. GRID_COL finds the memo,
    ''' provisional and main-material columns by header name.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        '材料导入
        Dim RST As New ADODB.Recordset
        Dim i As Integer
        Dim Arecordfind As Boolean
        Dim strsql As String
        strsql = "select * from td_BasicList   "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN)
        With FCLK.GRID1
            Do While Not RST.EOF
                Arecordfind = False
                ' The loop does not stop at the first match, so every row carrying the same code
                ' is updated and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST.Fields("bali_Price").Value.ToString
                        If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material: it is labelled, given its
                        ' list ID, and flagged as a main material.
                        If RST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        Arecordfind = True

                    End If
                Next

                ' After the For loop, i is one past the old last row, which is exactly the index
                ' AddItem gives the new row, so Cell(i, 7) and Row(i) below refer to the appended
                ' row; with no data rows, i is 1 and so is the new row.
                If Not Arecordfind Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST.Fields("bali_Price").Value.ToString
                    If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                    If RST.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If

                RST.MoveNext()
            Loop
            ' Redraw is switched on and the grid refreshed once, after all materials are merged.
            .AutoRedraw = True
            .Refresh()
        End With
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue for the named parameter. Under On Error Resume Next, a missing row or
    ''' failed query skips the assignment, so the function returns Nothing instead of raising an
    ''' error.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim strsql As String
        strsql = "select * from td_AuditPara  where aupa_ParaName= '" & ASpecType & "'"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN, 3, 1)

        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills rows 1-4 of GridZB with tender total, the non-competitive amount and the lower and
    ''' upper float rates, then derives rows 5 and 6 as (total - amount) * (1 - rate) + amount. For
    ''' example, 1000000, 200000 and a rate value of 0.05 give 800000 * 0.95 + 200000 = 960000.
    ''' FormatNumber rounds to no decimals, with a leading digit and no grouping or parentheses.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("TenderTotal")
            .Cell(2, 3).Text = Getxmxx("NOCompPriceM1")
            .Cell(3, 3).Text = Getxmxx("FloatRateLower") & "%"
            .Cell(4, 3).Text = Getxmxx("FloatRateUpper") & "%"
            .Cell(5, 3).Text = FormatNumber(((.Cell(1, 3).DoubleValue - .Cell(2, 3).DoubleValue) * (1 - .Cell(3, 3).DoubleValue)) + .Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
            .Cell(6, 3).Text = FormatNumber(((.Cell(1, 3).DoubleValue - .Cell(2, 3).DoubleValue) * (1 - .Cell(4, 3).DoubleValue)) + .Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
        End With
    End Sub
    ''' <summary>
    ''' Copies the first project's Proj_Memo into the rich text box; On Error Resume Next turns a
    ''' missing row into no change, and no return value is ever assigned.
    ''' </summary>
    Function Getzbbzsm$()
        On Error Resume Next
        Dim strsql As String
        strsql = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(strsql, CNN, 3, 1)

        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function

End Class
