' Holds the shared settings and helper routines for ordinary, tender and bid projects. Module
' fields record the project mode (ZT_PType), the area (ZT_AreaID) and the plugin action
' (ZT_FormType), and most routines read these fields to decide what to enable, lock, compute or
' load. The grid helpers treat FXMQD.GridM rows and m_Root tree nodes as one structure: grid row r
' maps to node r + 1, and a node maps back with AbsIndex - 1. Per-row data sits in fixed columns
' and cell tags. CompelseBasic rolls quota rows up into their parent bill rows and uses
' FrmMAIN.Grid2 as a scratch table. For plugin work, IniplugConfige and initPath derive names and
' paths from the area and form type, connectdatebase opens the temp database at ZT_TempPath, and
' LoadPlugform runs the class picked by area and form type.
Imports FlexCell
Imports System.Management

Module ModuleZTcontrol
#Region "常量、定义"
    Public Const ZT_Zdprice = "暂定价材料"
    ''' <summary>
    ''' LockRowCell compares GridM column 23 text with this value. When such a row has a column 22
    ''' tag, columns 15 and 16 are locked; otherwise those two columns are unlocked.
    ''' </summary>
    Public Const ZT_Zdproject = "暂定价项目"

    ''' <summary>
    ''' File extensions that include the leading dot, so they can be appended directly to a base
    ''' file name.
    ''' </summary>
    Public Const ZT_ZBOutFIle_Ext = ".招标项目"
    Public Const ZT_ZBOutNewFile_Ext = ".招标清单"
    Public Const ZT_ZBFIle_Ext = ".招标文件"
    Public Const ZT_TBOutFIle_EXt = ".组价文件"

    ''' <summary>
    ''' CompelseBasic treats a GridM row whose column 23 text equals ZT_YYPriceSign as a reference
    ''' row. It copies column 33 into that row from the row whose column 2 tag equals the reference
    ''' row's column 15 tag.
    ''' </summary>
    Public Const ZT_YYPriceSign = "引用单价"
    Public Const ZT_YYBaseSign = "引用基数"

    ''' <summary>
    ''' These role labels are variables rather than Const, so other code can change them at run
    ''' time.
    ''' </summary>
    Public ZT_TenderMan = "招标人"
    Public ZT_BidMan = "投标人"
    Public ZT_KZJ = "控制价"

    Public Const ZT_AmountNumber = 2
    Public Const ZT_RootGuid = "00000000-0000-0000-0000-000000000000"

    ''' <summary>
    ''' Category numbers returned by GetBasicType and GetBasictypeByCode. Both functions also return
    ''' the bare literal 3 for a category with no named constant here, and 0 when a code matches
    ''' nothing.
    ''' </summary>
    Public Const ZT_Bill_build_works = 1
    Public Const ZT_Bill_er_equipment = 2
    ''' <summary>
    ''' StopADDDecCheck tests this same value, 11, as a literal against GetSpecType's result.
    ''' </summary>
    Public Const ZT_Bill_er_metal = 11
    Public Const ZT_Bill_temp_works = 4
    Public Const ZT_Bill_else_works = 5
    ''' <summary>
    ''' LockRowCell matches ZT_Bill_else_worksPrice (53) and ZT_Bill_AppointedPrice (6) against the
    ''' numeric GridM column 21 tag. LockRowCellTl matches ZT_Bill_else_works (5) against
    ''' GetSpecType.
    ''' </summary>
    Public Const ZT_Bill_else_worksPrice = 53
    Public Const ZT_Bill_AppointedPrice = 6

    ''' <summary>
    ''' Item codes stored in column 3 of FrmMAIN.Grid8. GetPValuebyCode, GetPRowbyCode and the
    ''' GetValueList functions find a project property's row by matching these codes, then read its
    ''' value from column 2.
    ''' </summary>
    Public Const Pro_GCMC = "GCMC"
    Public Const Pro_HTBH = "HTBH"
    Public Const Pro_ZBRMC = "ZBRMC"
    Public Const Pro_DLRMC = "DLRMC"
    Public Const Pro_TBRMC = "TBRMC"
    Public Const Pro_GCLB = "GCLB"
    Public Const Pro_GCDJ = "GCDJ"
    Public Const Pro_GCSJ = "GCSJ"
    Public Const Pro_JDXS = "JDXS"
    Public Const Pro_GCHB = "GCHB"
    Public Const Pro_GZQS = "GZQS"
    Public Const Pro_YLFYXS = "YLFYXS"
    Public Const Pro_SJJD = "SJJD"
    Public Const Pro_DWMC = "DWMC"
    Public Const Pro_FRDB = "FRDB"
    Public Const Pro_ZJGCS = "ZJGCS"
    Public Const Pro_ZCZSH = "ZCZSH"
    Public Const Pro_BZRY = "BZRY"
    Public Const Pro_SHRY = "SHRY"
    Public Const Pro_BZSJ = "BZSJ"
    Public Const Pro_D1 = "D1"
    Public Const Pro_D2 = "D2"
    Public Const Pro_D3 = "D3"
    Public Const Pro_D4 = "D4"

    ''' <summary>
    ''' Kept as a string. UpdateZTMenuItem and LockRowCellTl compare it as text, such as "56" or
    ''' "71". IniplugConfige, initPath and LoadPlugform convert it with Int first, so text that is
    ''' not a number raises an error there.
    ''' </summary>
    Public ZT_AreaID As String
    ''' <summary>
    ''' SetProjectTypeHind labels modes 1, 2 and 3 as ordinary, tender and bid projects.
    ''' UpdateZTMenuItem and the locking and check routines branch on these values.
    ''' </summary>
    Public ZT_PType As Integer
    Public ZT_PGuid As String
    ''' <summary>
    ''' Matters only in mode 3. Empty enables ImportZB alone; non-empty enables OutZJ and UpdateZB
    ''' instead.
    ''' </summary>
    Public ZT_ZBVersion As String
    ''' <summary>
    ''' Chooses the temp database in initPath (1 to 3 use Tender.mdb, 4 uses Bid.mdb) and the plugin
    ''' class LoadPlugform runs. Area 71 also uses 5, 6 and 7.
    ''' </summary>
    Public ZT_FormType As Integer

    '区域相关定义
    Public ZT_AreaName As String

    ''' <summary>
    ''' Set per area by IniplugConfige. Each name is the same area prefix that initPath puts in
    ''' ZT_MbPath, plus Tender.mdb or Bid.mdb.
    ''' </summary>
    Public ZT_TenderName As String
    Public ZT_BidName As String

    ''' <summary>
    ''' ZT_TempPath is the file connectdatebase opens, so initPath must have run before it.
    ''' ZT_MbPath points at the area's own copy under DZJK.
    ''' </summary>
    Public ZT_TempPath As String
    Public ZT_MbPath As String


    '新造价库定制定义
    Public Const Lib_ZJJZ = "5001"
    Public Const Lib_ZJJZMC = "浙江水利建筑"

    Public Const Lib_ZJAZ = "5002"
    Public Const Lib_ZJAZMC = "浙江水利安装"
#End Region

#Region "结构树4类费用特殊判断常量"
    ''' <summary>
    ''' UpdateZTMenuItem sets this to True on every call.
    ''' </summary>
    Private ZT_BillUpDown_limit As Boolean '是否处理上下调换

    ''' <summary>
    ''' StopADDDecCheck compares GetSpecType results with ZT_Bill_08 and ZT_Bill_13. These values
    ''' overlap with the category numbers above: ZT_Bill_08 and ZT_Bill_build_works are both 1.
    ''' </summary>
    Public Const ZT_Bill_Null = 0
    Public Const ZT_Bill_08 = 1
    Public Const ZT_Bill_13 = 2
    Public Const ZT_Bill_07 = 3
    Public Const ZT_Bill_16 = 5

#End Region

    '年度静态确定常量定义
    Public Const ZT_Struct = 1
    Public DWGCGUID As String
    Public DWGCNAME As String
    ''' <summary>
    ''' When Mod_QDMS is "1", UpdateZTMenuItem shows the bill detail panel and SetProjectTypeHind
    ''' shows the 新清单 label. An empty value gives the 老清单 label.
    ''' </summary>
    Public DogCode As String, Mod_QDMS As String

    ''' <summary>
    ''' Maps the number DM.gljfl returns for a code onto the bill categories: 10 gives 1; 20, 24, 40
    ''' and 41 give 2; 30, 39 and 50 give 3; 11, 21, 22, 23, 32, 33 and 35 give 4. Anything else,
    ''' including 27 and 31, gives 0, because Return Nothing in an Integer function yields 0.
    ''' </summary>
    Public Function GetBasicType(ByVal Acode As String) As Integer
        Select Case DM.gljfl(Acode)
            '获取清单、定额对应的类别
            Case 10
                Return ZT_Bill_build_works
            Case 20, 24, 40, 41
                Return ZT_Bill_er_equipment
            Case 30, 39, 50
                Return 3
            Case 11, 21, 22, 23, 32, 33, 35
                Return ZT_Bill_temp_works
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Appends AIndex to the parent code Pstr, left-padded with zeros to three digits. Example:
    ''' Pstr "001" with AIndex 7 gives "001007", and with AIndex 25 gives "001025".
    ''' </summary>
    Public Function GetTreedxIndex(ByVal Pstr As String, ByVal AIndex As Integer) As String
        '返回节点编码
        Dim i, count As Integer
        Dim spindex, outstr As String

        spindex = AIndex
        outstr = ""
        ' The padding count comes from the digit count of the index. With four or more digits the
        ' count is zero or negative, the loop does not run, and the index is appended unpadded,
        ' e.g. 1234 gives "0011234".
        count = 3 - Len(spindex)
        For i = 1 To count
            outstr = outstr & "0"
        Next
        Return Pstr & outstr & spindex
    End Function

    ''' <summary>
    ''' Wraps UnzipFile. It fills a ZipOption_t with source and target paths, fills a StepFunc_t
    ''' whose three delegates point at BeginStep, Step_ and EndStep, and returns UnzipFile's Boolean
    ''' unchanged.
    ''' </summary>
    Public Function UnzipZTFile(ByVal ASource As String, ByVal ATarget As String) As Boolean
        Dim StepFunc As StepFunc_t
        Dim OPTION1 As ZipOption_t
        OPTION1 = New ZipOption_t
        StepFunc.BeginStep = New BeginStep_t(AddressOf BeginStep)
        StepFunc.Step_ = New Step_t(AddressOf Step_)
        StepFunc.EndStep = New EndStep_t(AddressOf EndStep)
        OPTION1.src = ASource
        OPTION1.dst = ATarget
        Return UnzipFile(OPTION1, StepFunc)
    End Function

    ''' <summary>
    ''' Built the same way as UnzipZTFile but calls ZipFile. It also sets IncludeSubDir to False, a
    ''' field UnzipZTFile leaves at its ZipOption_t default.
    ''' </summary>
    Public Function ZipZTFile(ByVal ASource As String, ByVal ATarget As String) As Boolean
        Dim StepFunc As StepFunc_t
        Dim OPTION1 As ZipOption_t
        OPTION1 = New ZipOption_t
        StepFunc.BeginStep = New BeginStep_t(AddressOf BeginStep)
        StepFunc.Step_ = New Step_t(AddressOf Step_)
        StepFunc.EndStep = New EndStep_t(AddressOf EndStep)
        OPTION1.src = ASource
        OPTION1.dst = ATarget
        OPTION1.IncludeSubDir = False
        Return ZipFile(OPTION1, StepFunc)
    End Function

    ''' <summary>
    ''' Classifies a code by its first letter and, for some letters, by the number after it, without
    ''' calling DM.gljfl. Letters other than C, J, H, T, D, K, B and L reach the end without a
    ''' Return, so the result is 0. The same holds for number ranges that the D and K tests do not
    ''' cover.
    ''' </summary>
    Public Function GetBasictypeByCode(ByVal Acode As String) As Integer
        Dim typeint As Long

        If Microsoft.VisualBasic.Left(Acode, 1) = "C" Then

            ' Replace removes every "C" in the code, not only the first, and Val reads the leading
            ' digits of what remains. Example: "C0005" gives 5 and category 1; "C0031" gives 31
            ' and category 2; a bare "C" gives 0 and category 2.
            typeint = Val(Replace(Acode, "C", ""))
            If typeint >= 1 And typeint <= 10 Then
                Return ZT_Bill_build_works

            Else
                Return ZT_Bill_er_equipment

            End If
        ElseIf Microsoft.VisualBasic.Left(Acode, 1) = "J" Then

            ' Every J code is category 3, whatever its number.
            typeint = Val(Replace(Acode, "J", ""))
            Return 3

        ElseIf Microsoft.VisualBasic.Left(Acode, 1) = "H" Or Microsoft.VisualBasic.Left(Acode, 1) = "T" Then
            '如果是混凝土模板定额

            Return ZT_Bill_er_equipment

        ElseIf Microsoft.VisualBasic.Left(Acode, 1) = "D" Then

            ' D100 and above give 2, and D5 and below give 1. Codes D6 to D99 pass neither test
            ' and return 0.
            typeint = Val(Replace(Acode, "D", ""))

            If typeint >= 100 Then

                Return ZT_Bill_er_equipment

            ElseIf typeint <= 5 Then

                '安全文明施工项目
                Return ZT_Bill_build_works
            End If
        ElseIf Microsoft.VisualBasic.Left(Acode, 1) = "K" Then

            ' K codes give 3 only for numbers strictly between 1000 and 14000, or above 20000.
            ' Example: "K1500" gives 3. "K15000", "K1000" and "K500" all return 0.
            typeint = Val(Replace(Acode, "K", ""))
            If (typeint > 1000 And typeint < 14000) Or typeint > 20000 Then
                Return 3
            End If

        ElseIf Microsoft.VisualBasic.Left(Acode, 1) = "B" Then

            ' B codes split like C codes: 1 to 10 give 1, and anything else, including 0, gives 2.
            typeint = Val(Replace(Acode, "B", ""))
            If typeint >= 1 And typeint <= 10 Then
                Return ZT_Bill_build_works

            Else
                Return ZT_Bill_er_equipment

            End If

        ElseIf Microsoft.VisualBasic.Left(Acode, 1) = "L" Then

            typeint = Val(Replace(Acode, "L", ""))
            Return 3

        End If

    End Function

    ''' <summary>
    ''' Looks up a resource code in the library grid chosen by its first letter. It returns the row
    ''' as seven fields joined by "|": the column 1 tag, the code, a name, two more columns, and two
    ''' material fields that only the B/C/D grid fills. Asign 0 gives the plain name column; any
    ''' other value joins description columns into the name. Every result splits into seven parts
    ''' unless a cell itself contains "|". This lets CompelseBasic read index 6 directly.
    ''' </summary>
    Public Function GetTenderBasicInfo(ByVal Acode As String, ByVal Asign As Integer) As String
        Dim i As Integer
        Dim IG_Grid As Grid
        Dim BGuid As Guid

        ' B, C and D codes are searched in FCLK.GRID1, J, K and L codes in FJXK.GRID1, and all
        ' other codes in FHNTK.BG_HNT. A code is looked up only in the grid its letter selects.
        If Microsoft.VisualBasic.Left(Acode, 1) = "B" Or Left(Acode, 1) = "C" Or Left(Acode, 1) = "D" Then

            IG_Grid = FCLK.GRID1
            For i = 1 To IG_Grid.Rows - 1
                ' Rows get tags as the scan passes them. After a lookup, every row up to the match
                ' (or every row, when nothing matches) has an upper-case GUID in its column 1 tag.
                ' That tag is returned as the first field and stays on the row for later calls.
                If IG_Grid.Cell(i, 1).Tag = "" Then
                    With IG_Grid.Cell(i, 1)
                        BGuid = Guid.NewGuid()
                        .Tag = BGuid.ToString.ToUpper()
                    End With
                End If

                ' The match is an exact comparison with column 1 text, and the first matching row
                ' is returned.
                If IG_Grid.Cell(i, 1).Text = Acode Then

                    If Asign = 0 Then
                        Return IG_Grid.Cell(i, 1).Tag & "|" & IG_Grid.Cell(i, 1).Text & "|" & _
                            IG_Grid.Cell(i, 2).Text & "|" & _
                            IG_Grid.Cell(i, 4).Text & "|" & _
                            IG_Grid.Cell(i, 5).Text & "|" & _
                            IG_Grid.Cell(i, GRID_COL("招标材料GUID")).Text & "|" & _
                            IG_Grid.Cell(i, GRID_COL("主材")).Text
                    Else
                        ' When Asign is non-zero, the third field becomes column 2 and column 3
                        ' joined by a space. Example: X in column 2 and Y in column 3 give "X Y".
                        Return IG_Grid.Cell(i, 1).Tag & "|" & IG_Grid.Cell(i, 1).Text & "|" & _
                            IG_Grid.Cell(i, 2).Text & " " & _
                            IG_Grid.Cell(i, 3).Text & "|" & _
                            IG_Grid.Cell(i, 4).Text & "|" & _
                            IG_Grid.Cell(i, 5).Text & "|" & _
                            IG_Grid.Cell(i, GRID_COL("招标材料GUID")).Text & "|" & _
                            IG_Grid.Cell(i, GRID_COL("主材")).Text
                    End If

                End If
            Next
            IG_Grid = Nothing

        ElseIf Left(Acode, 1) = "J" Or Left(Acode, 1) = "K" Or Left(Acode, 1) = "L" Then

            IG_Grid = FJXK.GRID1
            For i = 1 To IG_Grid.Rows - 1
                If IG_Grid.Cell(i, 1).Tag = "" Then
                    With IG_Grid.Cell(i, 1)
                        BGuid = Guid.NewGuid()
                        .Tag = BGuid.ToString.ToUpper()
                    End With
                End If

                If IG_Grid.Cell(i, 1).Text = Acode Then
                    If Asign = 0 Then
                        ' This grid fills no material fields, so the result ends with two empty
                        ' fields ("||").
                        Return IG_Grid.Cell(i, 1).Tag & "|" & IG_Grid.Cell(i, 1).Text & "|" & _
                            IG_Grid.Cell(i, 2).Text & "|" & _
                            IG_Grid.Cell(i, 4).Text & "|" & _
                            IG_Grid.Cell(i, 5).Text & "||"
                    Else
                        Return IG_Grid.Cell(i, 1).Tag & "|" & IG_Grid.Cell(i, 1).Text & "|" & _
                            IG_Grid.Cell(i, 2).Text & " " & _
                            IG_Grid.Cell(i, 3).Text & "|" & _
                            IG_Grid.Cell(i, 4).Text & "|" & _
                            IG_Grid.Cell(i, 5).Text & "||"
                    End If

                End If
            Next
            IG_Grid = Nothing

        Else

            IG_Grid = FHNTK.BG_HNT
            For i = 1 To IG_Grid.Rows - 1
                If IG_Grid.Cell(i, 1).Tag = "" Then
                    With IG_Grid.Cell(i, 1)
                        BGuid = Guid.NewGuid()
                        .Tag = BGuid.ToString.ToUpper()
                    End With
                End If

                If IG_Grid.Cell(i, 1).Text = Acode Then
                    ' In this grid the name comes from column 3 and the next two fields from
                    ' columns 8 and 9. When Asign is non-zero, columns 3 to 6 are joined with "-".
                    If Asign = 0 Then
                        Return IG_Grid.Cell(i, 1).Tag & "|" & IG_Grid.Cell(i, 1).Text & "|" & _
                            IG_Grid.Cell(i, 3).Text & "|" & _
                            IG_Grid.Cell(i, 8).Text & "|" & _
                            IG_Grid.Cell(i, 9).Text & "||"
                    Else
                        Return IG_Grid.Cell(i, 1).Tag & "|" & IG_Grid.Cell(i, 1).Text & "|" & _
                            IG_Grid.Cell(i, 3).Text & "-" & _
                            IG_Grid.Cell(i, 4).Text & "-" & _
                            IG_Grid.Cell(i, 5).Text & "-" & _
                            IG_Grid.Cell(i, 6).Text & "|" & _
                            IG_Grid.Cell(i, 8).Text & "|" & _
                            IG_Grid.Cell(i, 9).Text & "||"
                    End If

                End If
            Next
            IG_Grid = Nothing

        End If

        ' Six separators give seven empty fields, the same shape as a hit, so Split("|"c)(6) still
        ' works when the code is not found.
        Return "||||||"

    End Function
    ''' <summary>
    ''' Brings menus, buttons and edit fields on FrmMAIN and FXMQD in line with ZT_PType,
    ''' ZT_ZBVersion, ZT_AreaID, Mod_QDMS and ADMUSER. The controls it sets in both branches are
    ''' recomputed from these fields on every call.
    ''' </summary>
    Public Sub UpdateZTMenuItem()
        '主窗体
        '更新菜单：打开另存为窗口

        If ZT_PType = 2 Then
            FrmMAIN.OutZBMenuItem.Enabled = True
        Else
            FrmMAIN.OutZBMenuItem.Enabled = False
        End If

        ' In mode 3, ZT_ZBVersion decides the flow. Empty enables only ImportZB; non-empty enables
        ' OutZJ and UpdateZB. The two groups are never enabled together, and all three are
        ' disabled in other modes.
        If ZT_PType = 3 And ZT_ZBVersion <> "" Then
            FrmMAIN.OutZJMenuItem.Enabled = True
            FrmMAIN.UpdateZBMenuItem.Enabled = True
        Else
            FrmMAIN.OutZJMenuItem.Enabled = False
            FrmMAIN.UpdateZBMenuItem.Enabled = False
        End If

        If ZT_PType = 3 And ZT_ZBVersion = "" Then
            FrmMAIN.ImportZBMenuItem.Enabled = True
        Else
            FrmMAIN.ImportZBMenuItem.Enabled = False
        End If

        ZT_BillUpDown_limit = True '默认为真

        '清单明细
        FXMQD.SplitContainer11.Panel2.Visible = (Mod_QDMS = "1")

        ' The first Select sets per-mode states. The second then disables a shared group of
        ' commands for modes 2 and 3, so items 72, 29, 65, 12, 33 and 14, which case 1 enables,
        ' stay enabled only in mode 1.
        Select Case ZT_PType
            Case 1
                FXMQD.GroupBox8.Visible = True
                FXMQD.GroupBox9.Enabled = True

                FXMQD.ToolStripMenuItem85.Enabled = True
                FXMQD.ToolStripMenuItem30.Enabled = True
                FXMQD.ToolStripMenuItem51.Enabled = True
                FXMQD.ToolStripMenuItem74.Visible = True


                FXMQD.TextBox4.ReadOnly = False
                FXMQD.TextBox5.ReadOnly = False

                FXMQD.ToolStripMenuItem72.Enabled = True
                FXMQD.ToolStripMenuItem29.Enabled = True
                FXMQD.ToolStripMenuItem65.Enabled = True
                FXMQD.ToolStripMenuItem12.Enabled = True
                FXMQD.ToolStripMenuItem3.Enabled = True
                FXMQD.ToolStripMenuItem33.Enabled = True
                FXMQD.ToolStripMenuItem14.Enabled = True
                FXMQD.ToolStripMenuItem39.Enabled = True

                FrmMAIN.ToolStripMenuItem12.Visible = True
                FrmMAIN.ToolStripMenuItem20.Visible = True
                FrmMAIN.ToolStripMenuItem13.Visible = False

                FrmMAIN.ToolStripMenuItem21.Visible = True
                FrmMAIN.ToolStripMenuItem69.Visible = True

            Case 2
                FXMQD.GroupBox8.Visible = True
                FXMQD.GroupBox9.Enabled = True

                FXMQD.ToolStripMenuItem85.Enabled = False
                FXMQD.ToolStripMenuItem30.Enabled = False
                FXMQD.ToolStripMenuItem51.Enabled = True
                FXMQD.ToolStripMenuItem74.Visible = True

                FXMQD.TextBox4.ReadOnly = False
                FXMQD.TextBox5.ReadOnly = False

                FXMQD.ToolStripMenuItem3.Enabled = True
                FXMQD.ToolStripMenuItem39.Enabled = True

                FrmMAIN.ToolStripMenuItem12.Visible = True
                FrmMAIN.ToolStripMenuItem20.Visible = True
                FrmMAIN.ToolStripMenuItem13.Visible = False


                ' In mode 2, ToolStripMenuItem19 is shown only for areas "56", "69", "49" and
                ' "79", compared as text. The ADMUSER check below then shows it for any area.
                Select Case ZT_AreaID
                    Case "56", "69", "49", "79"
                        FXMQD.ToolStripMenuItem19.Visible = True
                    Case Else
                        FXMQD.ToolStripMenuItem19.Visible = False
                End Select


                FrmMAIN.ToolStripMenuItem69.Visible = True

                If ADMUSER = True Then
                    FXMQD.ToolStripMenuItem19.Visible = True
                End If

            ' Mode 3 disables GroupBox9, makes both text boxes read-only and hides several editing
            ' commands. FrmMAIN items 12 and 20 stay visible only for ADMUSER.
            Case 3
                FXMQD.GroupBox8.Visible = True
                FXMQD.GroupBox9.Enabled = False

                FXMQD.ToolStripMenuItem85.Enabled = False
                FXMQD.ToolStripMenuItem30.Enabled = False
                FXMQD.ToolStripMenuItem51.Enabled = False
                FXMQD.ToolStripMenuItem74.Visible = False

                FXMQD.TextBox4.ReadOnly = True
                FXMQD.TextBox5.ReadOnly = True

                FXMQD.ToolStripMenuItem3.Enabled = False
                FXMQD.ToolStripMenuItem39.Enabled = False
                FXMQD.ToolStripMenuItem36.Enabled = False
                FXMQD.ToolStripMenuItem37.Visible = False

                FrmMAIN.ToolStripMenuItem69.Visible = False

                If ADMUSER = True Then
                    FrmMAIN.ToolStripMenuItem12.Visible = True
                    FrmMAIN.ToolStripMenuItem20.Visible = True
                Else
                    FrmMAIN.ToolStripMenuItem12.Visible = False
                    FrmMAIN.ToolStripMenuItem20.Visible = False
                End If

                FrmMAIN.ToolStripMenuItem13.Visible = True

                ' These items are only hidden here; no branch of this routine shows them again.
                ' After mode 3 they stay hidden unless other code restores them.
                FrmMAIN.ToolStripMenuItem1.Visible = False
                FXMQD.ToolStripMenuItem18.Visible = False
                FXMQD.ToolStripMenuItem_xmtz.Visible = False
                FrmMAIN.ToolStripMenuItem79.Visible = False


        End Select

        Select Case ZT_PType
            Case 2, 3

                FrmMAIN.ToolStripMenuItem41.Visible = False
                FrmMAIN.ToolStripMenuItem21.Visible = False

                FrmMAIN.ToolStripMenuItem48.Visible = False

                FXMQD.ToolStripMenuItem72.Enabled = False
                FXMQD.ToolStripMenuItem29.Enabled = False
                FXMQD.ToolStripMenuItem65.Enabled = False
                FXMQD.ToolStripMenuItem12.Enabled = False
                FXMQD.ToolStripMenuItem33.Enabled = False
                FXMQD.ToolStripMenuItem14.Enabled = False

                ' For area "71" in modes 2 and 3, FJXK.ToolStripButton2 is shown. This routine
                ' never hides it again.
                If ZT_AreaID = "71" Then
                    FJXK.ToolStripButton2.Visible = True
                End If

                FrmMAIN.CheckBox15.Enabled = False

        End Select

    End Sub

    '定制化控制
    Public Function Con_memuyy(ByVal Anode As Node, ByVal Atype As Integer) As Boolean
        ' Decides whether a node's row may be edited for Atype 1 or 2. Outside mode 3 it returns
        ' True. In mode 3 it returns False when Atype is 1 and GridM column 12 is locked, or when
        ' Atype is 2 and column 15 or 16 is locked. The grid row is the node's AbsIndex - 1.
        Dim j As Integer
        Dim IG_memu As Grid

        IG_memu = FXMQD.GridM


        If ZT_PType = 3 Then

            ' And binds tighter than Or, so the test reads (column 12 locked And Atype = 1) Or
            ' ((column 15 or 16 locked) And Atype = 2). Any other Atype gives True.
            If IG_memu.Cell(Anode.AbsIndex - 1, 12).Locked = True And Atype = 1 Or ((IG_memu.Cell(Anode.AbsIndex - 1, 15).Locked = True Or IG_memu.Cell(Anode.AbsIndex - 1, 16).Locked = True) And Atype = 2) Then
                Return False

            End If
            Return True

        End If
        Return True

    End Function
    '停止添加空白项目
    Public Function StopADDDecCheck(ByVal ANode As Node, ByVal ACurRow As Integer)
        ' Returns False in mode 1. In other modes it returns True unless GetSpecType gives
        ' ZT_Bill_08 (1), ZT_Bill_13 (2) or 11. A node with no category (0), or one that stops at
        ' a quota-level row (-1), therefore returns True.
        Dim Atype As Integer
        If ZT_PType = 1 Then
            Return False
        End If

        Atype = GetSpecType(ANode)

        Return Atype <> ZT_Bill_08 And Atype <> ZT_Bill_13 And Atype <> 11

    End Function

    '类型设定
    Public Sub Fresh_TypeSet()
        ' In mode 2, disables radio buttons 1, 3, 4 and 5; in every other mode, enables them.
        ' RadioButton2 is not touched here.
        If ZT_PType = 2 Then
            FXMQD.RadioButton1.Enabled = False
            FXMQD.RadioButton3.Enabled = False
            FXMQD.RadioButton4.Enabled = False
            FXMQD.RadioButton5.Enabled = False

        Else
            FXMQD.RadioButton1.Enabled = True
            FXMQD.RadioButton3.Enabled = True
            FXMQD.RadioButton4.Enabled = True
            FXMQD.RadioButton5.Enabled = True

        End If
    End Sub

    '锁定界面
    Public Sub LockFXMQD_GridM()
        ' Reapplies LockRowCell to every data row of GridM. The loop starts at 1, so header row 0
        ' is skipped. Lock states only follow changed rows or tags after this runs.
        Dim i As Integer
        Dim GridM As Grid
        '项目大纲界面
        GridM = FXMQD.GridM

        For i = 1 To GridM.Rows - 1
            LockRowCell(i)
        Next
        GridM = Nothing

    End Sub

    '特殊情况统一锁定
    Public Sub LockRowCellTl(ByVal ARow As Integer)
        ' Applies area-specific extra locks to one GridM row. It only ever sets Locked to True,
        ' which is why LockRowCell calls it last: it overrides any unlocking done there.
        Dim BAreaID As String
        Dim ANode As Node

        ' GridM row r corresponds to tree node r + 1, the inverse of the AbsIndex - 1 used
        ' elsewhere.
        ANode = m_Root.FindNode(ARow + 1)
        BAreaID = ZT_AreaID
        Select Case BAreaID
            Case "33"
                ' Area "33", mode 3: rows whose category from GetSpecType is ZT_Bill_else_works
                ' (5) get columns 15 and 16 locked.
                If ZT_PType = 3 And GetSpecType(ANode) = ZT_Bill_else_works Then
                    '诸暨的暂列金额

                    FXMQD.GridM.Cell(ARow, 15).Locked = True
                    FXMQD.GridM.Cell(ARow, 16).Locked = True

                End If

            Case "57"
                If ZT_PType = 3 Then
                    ' Area "57", mode 3: the column 21 tag is matched as text, so only exactly
                    ' "521" or "522" locks columns 15 and 16.
                    Select Case FXMQD.GridM.Cell(ARow, 21).Tag
                        '杭州富阳
                        Case "521", "522"
                            FXMQD.GridM.Cell(ARow, 15).Locked = True
                            FXMQD.GridM.Cell(ARow, 16).Locked = True
                    End Select

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Sets the lock state of one GridM row in three passes. First it uses whether column 22 has a
    ''' tag. Then mode 3 applies an override for two price categories read from column 21. Finally
    ''' LockRowCellTl applies area rules. The later passes only lock, so their order decides the
    ''' final state.
    ''' </summary>
    Public Sub LockRowCell(ByVal ARow As Integer)
        Dim BBasictype As Integer
        Dim ANode As Node
        Dim IG_memu As Grid

        ANode = m_Root.FindNode(ARow + 1)

        ' A non-empty column 22 tag locks columns 3, 6, 10 and 12, and in mode 3 also 5, 19 and
        ' 20. An empty tag unlocks 3, 5, 6, 10, 12, 15, 16 and 20. Column 19 is never unlocked
        ' here, and outside mode 3 a tagged row keeps whatever state columns 5, 19 and 20 already
        ' had.
        IG_memu = FXMQD.GridM

        '制定锁定条件（锁定所有不影响费用生成的单元格）
        If IG_memu.Cell(ARow, 22).Tag <> "" Then

            '快照内容
            IG_memu.Cell(ARow, 3).Locked = True
            IG_memu.Cell(ARow, 6).Locked = True
            IG_memu.Cell(ARow, 10).Locked = True
            IG_memu.Cell(ARow, 12).Locked = True

            '造价锁的定，投标、组价的“输入投标时间、备注”不锁定


            If ZT_PType = 3 Then
                '投标时间单元格
                IG_memu.Cell(ARow, 20).Locked = True

                IG_memu.Cell(ARow, 5).Locked = True
                IG_memu.Cell(ARow, 19).Locked = True

            End If

            ' For tagged rows, columns 15 and 16 depend on column 23 alone: locked when it equals
            ' ZT_Zdproject, unlocked otherwise. The later passes may lock them again.
            If IG_memu.Cell(ARow, 23).Text = ZT_Zdproject Then
                IG_memu.Cell(ARow, 15).Locked = True
                IG_memu.Cell(ARow, 16).Locked = True
            Else
                IG_memu.Cell(ARow, 15).Locked = False
                IG_memu.Cell(ARow, 16).Locked = False
            End If

        Else
            '快照内容
            IG_memu.Cell(ARow, 3).Locked = False
            IG_memu.Cell(ARow, 5).Locked = False
            IG_memu.Cell(ARow, 6).Locked = False
            IG_memu.Cell(ARow, 10).Locked = False
            IG_memu.Cell(ARow, 12).Locked = False

            '投标时间单元格
            IG_memu.Cell(ARow, 20).Locked = False
            IG_memu.Cell(ARow, 15).Locked = False
            IG_memu.Cell(ARow, 16).Locked = False

        End If

        ' A missing tag gives -1, but an empty tag goes through Val and gives 0. Neither value
        ' matches 53 or 6.
        If IG_memu.Cell(ARow, 21).Tag Is Nothing Then
            BBasictype = -1
        Else
            BBasictype = Val(IG_memu.Cell(ARow, 21).Tag)
        End If
        '暂列金额内容自动匹配
        If ZT_PType = 3 And (BBasictype = ZT_Bill_else_worksPrice Or BBasictype = ZT_Bill_AppointedPrice) Then

            ' Example: a tagged mode 3 row whose column 23 is not ZT_Zdproject and whose column 21
            ' tag is "53" has columns 15 and 16 unlocked by the first pass and locked again here.
            IG_memu.Cell(ARow, 15).Locked = True
            IG_memu.Cell(ARow, 16).Locked = True

        End If

        ' Runs last so the area rules can lock cells that the steps above left open.
        LockRowCellTl(ARow)

        IG_memu = Nothing

    End Sub
    ''' <summary>
    ''' Finds the category of a GridM row by walking from its node up through Parent, reading each
    ''' node's column 5 tag as a level. A level below 2 returns -1 at once. Level 2 with a column 21
    ''' tag returns that tag's value. Anything else moves to the parent. If the walk runs out of
    ''' parents it returns 0. Example: a level 3 row whose parent is level 2 with column 21 tag "5"
    ''' gives 5.
    ''' </summary>
    Public Function GetSpecType(ByVal Anode As Node) As Integer
        Dim i As Integer
        Dim CAnode As Node
        Dim IG_PTYPE As Grid
        Dim BTYPE As Integer

        ' A null node gives -1, the same result as a quota-level row.
        If Anode Is Nothing Then
            Return -1
        End If

        IG_PTYPE = FXMQD.GridM
        CAnode = Anode


        Do Until CAnode Is Nothing
            BTYPE = Val(IG_PTYPE.Cell(CAnode.AbsIndex - 1, 5).Tag)

            If BTYPE < 2 Then
                '定額
                Return -1
            End If

            ' A level 2 row ends the walk as soon as its column 21 tag exists. An empty or
            ' non-numeric tag gives 0 through Val instead of continuing upward.
            If IG_PTYPE.Cell(CAnode.AbsIndex - 1, 21).Tag IsNot Nothing And BTYPE = 2 Then
                Return Val(IG_PTYPE.Cell(CAnode.AbsIndex - 1, 21).Tag)
            End If

            CAnode = CAnode.Parent
        Loop

        IG_PTYPE = Nothing

        Return Nothing

    End Function

    ''' <summary>
    ''' In mode 3, locks the value column (2) of the GCMC and HTBH rows in FrmMAIN.Grid8. A code
    ''' missing from the grid gets -1 from GetPRowbyCode and is skipped. Nothing is unlocked in
    ''' other modes.
    ''' </summary>
    Public Sub LockProjectInfo()
        Dim i As Integer
        If ZT_PType = 3 Then
            i = GetPRowbyCode(Pro_GCMC)
            If i > -1 Then
                FrmMAIN.Grid8.Cell(i, 2).Locked = True
            End If
            i = GetPRowbyCode(Pro_HTBH)
            If i > -1 Then
                FrmMAIN.Grid8.Cell(i, 2).Locked = True
            End If
            FrmMAIN.Grid8.Refresh()
        End If
    End Sub
#Region "新格式转换"
    ''' <summary>
    ''' Rounds to three decimals by formatting and converting back. FormatNumber returns text with a
    ''' leading zero, no parentheses and no digit grouping, and the implicit conversion to Double
    ''' reads it back. Example: 1234.56789 becomes the text "1234.568" and then the Double 1234.568;
    ''' 0.5 becomes "0.500" and then 0.5.
    ''' </summary>
    Public Function FormatAmount(ByVal AValue As Double) As Double
        Return FormatNumber(AValue, 3, TriState.True, TriState.False, TriState.False)
    End Function
    ''' <summary>
    ''' Same as FormatAmount with two decimals. CompelseBasic uses it to compare and write the
    ''' balancing amounts, e.g. 20.254 gives 20.25.
    ''' </summary>
    Public Function Formatprice(ByVal AValue As Double) As Double
        Return FormatNumber(AValue, 2, TriState.True, TriState.False, TriState.False)
    End Function
#End Region


    '预算同步
    Public Sub CompelseBasic()
        ' Rolls quota rows up into their parent bill rows of GridM. For each bill row followed by
        ' quota children it rebuilds columns 26 to 33 and 37: per-resource amounts scaled by
        ' quantities, a 34-value subtotal list, joined labels and codes, and balancing entries for
        ' gaps between subtotals and priced resources. Rows marked with ZT_YYPriceSign then copy
        ' column 33 from the row they reference. With On Error Resume Next, any failing statement
        ' (such as an index past the end of a short split array) is skipped and the pass carries
        ' on. A bad row therefore leaves partly updated cells instead of stopping the routine.
        On Error Resume Next
        Dim BArr() As String
        ' Slots 0 to 33 collect the 34 subtotals written to column 27; slot 34 is never touched.
        Dim AClArray(0 To 34) As String '存放总量组
        Dim AXSArr() As Object
        Dim ABHStr As String
        Dim ANode As Node
        Dim m As Short
        Dim Amount As Double
        Dim IsSgf As Boolean = False
        ABHStr = ""
        Dim GCLDJ, CJJX, Abolx As Double
        Dim AMoneyArr(), AMList(), ATJArr() As Object
        Dim AHJStr As String
        Dim Afhekdj As Boolean
        Dim AFirstXH As String
        Dim AJSArr() As Object
        Dim ggltype As String
        Dim ARatio, n As Short
        Dim xxStr, ACLStr, CCSSTr As String

        Dim IG_Grid As Grid

        IG_Grid = FXMQD.GridM

        ' Stops one row short because each step also reads row i + 1. As a result, the last row is
        ' neither rolled up nor checked as a reference row.
        For i = 1 To IG_Grid.Rows - 2
            ' A roll-up starts at a row that DEMC does not classify, that has a column 12 value,
            ' and that is followed by a row DEMC does classify. That next row is taken as the
            ' first child.
            ANode = m_Root.FindNode(i + 1)
            '遇到措施类、分部计算开始
            If DEMC(IG_Grid.Cell(i, 23).Text) = False And IG_Grid.Cell(i, 12).Text <> "" And DEMC(IG_Grid.Cell(i + 1, 23).Text) = True Then

                ' A checked FCGXT.CheckBox1 forces the multiplier to 1. Otherwise the first
                ' child's column 28 value is used for every child of this parent.
                If FCGXT.CheckBox1.Checked = True Then
                    Amount = 1
                Else
                    Amount = IG_Grid.Cell(i + 1, 28).DoubleValue
                End If

                '定制标准转换
                Select Case XTGZMS
                    ' The subtotal work runs only for XTGZMS values 1 to 5. For other values,
                    ' column 27 stays empty after the clearing below and column 28 is not
                    ' rewritten.
                    Case 1, 2, 3, 4, 5
                        For l = 0 To 33
                            AClArray(l) = ""
                        Next
                End Select

                ' These columns must be cleared first because child values are appended after a
                ' leading separator that is trimmed later; stale text would otherwise stay in
                ' front.
                IG_Grid.Cell(i, 31).Text = ""
                IG_Grid.Cell(i, 27).Text = ""
                IG_Grid.Cell(i, 30).Text = ""
                IG_Grid.Cell(i, 32).Text = ""
                IG_Grid.Cell(i, 29).Text = ""

                IsSgf = False
                ABHStr = ""
                Afhekdj = True

                ' Children are read by offset, as rows i + 1 to i + Nodes.Count. This requires the
                ' direct children to sit in the rows right below the parent, with no deeper rows
                ' between them. Children that DEMC does not classify are skipped.
                For j = 1 To ANode.Nodes.Count
                    Afhekdj = True
                    If DEMC(IG_Grid.Cell(i + j, 23).Text) = True Then

                        If ANode.Nodes.Count = 1 Then
                            IG_Grid.Cell(i, 26).Text = IG_Grid.Cell(i + j, 25).Text
                        End If

                        IsSgf = True

                        ' The parent's column 26 takes the first child's column 25 value. Later
                        ' children copy theirs only when it equals the first one, so the result is
                        ' the first child's value as long as that child is a quota row.
                        If j = 1 Then
                            AFirstXH = IG_Grid.Cell(i + j, 25).Text
                        ElseIf AFirstXH <> IG_Grid.Cell(i + j, 25).Text Then
                            Afhekdj = False
                        End If

                        If Afhekdj Then
                            IG_Grid.Cell(i, 26).Text = IG_Grid.Cell(i + j, 25).Text
                        End If

                        ' Collects each child's column 5 text after a comma, e.g. ",A,B" for two
                        ' children; the leading comma is kept.
                        ABHStr = ABHStr & "," & IG_Grid.Cell(i + j, 5).Text

                        ' Child column 26 is split into coefficients, of which positions 1 to 5
                        ' are used. Child column 31 is split into groups of five: position 0 is
                        ' the resource code, and positions 2 and 3 are multiplied as the base
                        ' amount.
                        AXSArr = Split(IG_Grid.Cell(i + j, 26).Text, ",")
                        AMoneyArr = Split(IG_Grid.Cell(i + j, 31).Text, ",")

                        ' AJSArr gets one slot per group plus one. The For below uses the Double
                        ' bound Length / 5 - 1, so trailing fields that don't form a full group
                        ' are ignored. Example: 12 fields give a bound of 1.4, so groups 0 and 1
                        ' are processed.
                        ReDim AJSArr(CInt(AMoneyArr.Length / 5))

                        For x = 0 To AMoneyArr.Length / 5 - 1
                            Select Case DM.gljfl(AMoneyArr(x * 5))
                                '按材料基数取材料单价
                                Case 10
                                    ' Category 10: the base is multiplied by coefficient 4,
                                    ' TextBox19, coefficient 1 and HBRG. It is then divided by the
                                    ' child's column 28, multiplied by the child's column 12,
                                    ' divided by the parent's column 12 and multiplied by Amount.
                                    ' Every scaled category ends with that same chain and is
                                    ' rounded to three decimals.
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)) * Val(AXSArr(4)) * Val(FrmMAIN.TextBox19.Text) * AXSArr(1) * HBRG / IG_Grid.Cell(i + j, 28).DoubleValue * IG_Grid.Cell(i + j, 12).DoubleValue / IG_Grid.Cell(i, 12).DoubleValue * Amount, 3, TriState.True, TriState.False, TriState.False)

                                Case 20, 24, 40, 41

                                    Select Case DM.gljfl(AMoneyArr(x * 5))
                                        Case 20
                                            ' For category 20 the factor is 1 when the resource's
                                            ' seventh GetTenderBasicInfo field is "1" and
                                            ' TYXS_CL_YN is set; otherwise it is TYXS_CL.
                                            ' Categories 24, 40 and 41 use 1.
                                            If GetTenderBasicInfo(AMoneyArr(x * 5), 6).Split("|"c)(6) = "1" And TYXS_CL_YN = True Then
                                                Abolx = 1
                                            Else
                                                Abolx = TYXS_CL
                                            End If
                                        Case 40, 41
                                            Abolx = 1
                                        Case 24
                                            Abolx = 1
                                    End Select

                                    ' Example: base fields 2 and 10, factor 1, coefficient 2 of 1,
                                    ' child column 28 of 100, child column 12 of 50, parent column
                                    ' 12 of 25 and Amount 100 give 20 / 100 × 50 / 25 × 100 = 40,
                                    ' stored as "40.000".
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)) * Abolx * AXSArr(2) / IG_Grid.Cell(i + j, 28).DoubleValue * IG_Grid.Cell(i + j, 12).DoubleValue / IG_Grid.Cell(i, 12).DoubleValue * Amount, 3, TriState.True, TriState.False, TriState.False)
                                Case 21, 22, 23, 27
                                    ' These categories, like 31, 32 and 33 below, keep the plain
                                    ' product of positions 2 and 3 with no scaling. They are left
                                    ' out later when the merged list is built for quota children.
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                                Case 50
                                    '匹配行为

                                    If TYXS_CL_YN = True Then
                                        Abolx = 1
                                    Else
                                        Abolx = TYXS_CL
                                    End If
                                    ' For category 50, a checked FrmMAIN.CheckBox15 replaces the
                                    ' factor with TextBox21's value, overriding the TYXS choice
                                    ' just made.
                                    If FrmMAIN.CheckBox15.Checked = True Then
                                        Abolx = Val(FrmMAIN.TextBox21.Text)
                                    End If

                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)) * Abolx * AXSArr(2) / IG_Grid.Cell(i + j, 28).DoubleValue * IG_Grid.Cell(i + j, 12).DoubleValue / IG_Grid.Cell(i, 12).DoubleValue * Amount, 3, TriState.True, TriState.False, TriState.False)
                                Case 30, 39
                                    ' Categories 30 and 39 use coefficients 5 and 3, TextBox21 and
                                    ' HBJX in place of the category 10 terms.
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)) * Val(AXSArr(5)) * Val(FrmMAIN.TextBox21.Text) * AXSArr(3) * HBJX / IG_Grid.Cell(i + j, 28).DoubleValue * IG_Grid.Cell(i + j, 12).DoubleValue / IG_Grid.Cell(i, 12).DoubleValue * Amount, 3, TriState.True, TriState.False, TriState.False)
                                Case 31
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                                Case 32
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                                Case 33
                                    AJSArr(x) = FormatNumber(Val(AMoneyArr(x * 5 + 2)) * Val(AMoneyArr(x * 5 + 3)), 3, TriState.True, TriState.False, TriState.False)
                            End Select

                        Next

                        For x = 0 To AMoneyArr.Length / 5 - 1

                            ' Each group appends ",code,value" to the parent's column 31. Codes in
                            ' categories not listed above append an empty value, and the same code
                            ' can appear once per child until the merge below.
                            IG_Grid.Cell(i, 31).Text = IG_Grid.Cell(i, 31).Text & "," & AMoneyArr(x * 5) & "," & AJSArr(x)

                        Next

                        ATJArr = Split(IG_Grid.Cell(i + j, 27).Text, ",")

                        Select Case XTGZMS
                            Case 1, 2, 3, 4, 5
                                For l = 0 To 33
                                    ' Each subtotal is the child's value divided by child column
                                    ' 28 (4 decimals), multiplied by child column 12 (3 decimals),
                                    ' then divided by parent column 12 and multiplied by Amount (2
                                    ' decimals). Example: 1234, 100, 50, 25 and 100 give 12.34,
                                    ' 617.000 and 2468.00, which is added to the slot. Val plus
                                    ' the formatted text adds the two numbers, so the slot holds a
                                    ' running total.
                                    AClArray(l) = Val(AClArray(l)) + FormatNumber(FormatNumber(FormatNumber(Val(ATJArr(l)) / IG_Grid.Cell(i + j, 28).DoubleValue, 4) * IG_Grid.Cell(i + j, 12).DoubleValue, 3) / IG_Grid.Cell(i, 12).DoubleValue * Amount, 2, TriState.True, TriState.False, TriState.False)
                                Next
                        End Select

                        ' Column 32 collects "+" followed by each child's column 23 and column 5
                        ' text. Columns 29 and 30 collect child values after "、". The first
                        ' character of each is cut off after the loop.
                        IG_Grid.Cell(i, 32).Text = IG_Grid.Cell(i, 32).Text & "+" & IG_Grid.Cell(i + j, 23).Text & IG_Grid.Cell(i + j, 5).Text
                        IG_Grid.Cell(i, 29).Text = IG_Grid.Cell(i, 29).Text & "、" & IG_Grid.Cell(i + j, 29).Text
                        IG_Grid.Cell(i, 30).Text = IG_Grid.Cell(i, 30).Text & "、" & IG_Grid.Cell(i + j, 30).Text

                    End If

                Next


                '计算化小计
                Select Case XTGZMS
                    Case 1, 2, 3, 4, 5
                        xxStr = ""
                        ' Joins the 34 subtotals with commas in slot order, so position n of
                        ' column 27 is AClArray(n). The balancing step below reads positions 1 and
                        ' 2 back.
                        For n = 0 To 33
                            If n = 0 Then
                                xxStr = AClArray(n)
                            Else
                                xxStr = xxStr & "," & AClArray(n)

                            End If
                        Next

                        '重要工作
                        IG_Grid.Cell(i, 27).Text = xxStr
                        ' Subtotal 19 divided by subtotal 33, rounded to a whole number, chooses
                        ' the column 28 text. A ratio of 1 gives "", 10 gives "10", 95 to 105 give
                        ' "100", 995 to 1005 give "1000", and 9995 to 10005 give "10000". Example:
                        ' 4000 over 40 gives 100 and the text "100".
                        ARatio = Math.Round(Val(AClArray(19)) / Val(AClArray(33)), 0)
                        Select Case ARatio
                            Case 1 To 1
                                ggltype = ""
                            Case 10 To 10
                                ggltype = "10"
                            Case 95 To 105
                                ggltype = "100"
                            Case 995 To 1005
                                ggltype = "1000"
                            Case 9995 To 10005
                                ggltype = "10000"

                        End Select

                        IG_Grid.Cell(i, 28).Text = ggltype

                End Select

                ' Drops the leading separator added by the appends. If a column is still empty,
                ' Right gets a length of -1 and fails, and On Error Resume Next leaves the column
                ' empty.
                IG_Grid.Cell(i, 31).Text = Right(IG_Grid.Cell(i, 31).Text, Len(IG_Grid.Cell(i, 31).Text) - 1)
                IG_Grid.Cell(i, 32).Text = Right(IG_Grid.Cell(i, 32).Text, Len(IG_Grid.Cell(i, 32).Text) - 1)
                IG_Grid.Cell(i, 29).Text = Right(IG_Grid.Cell(i, 29).Text, Len(IG_Grid.Cell(i, 29).Text) - 1)
                IG_Grid.Cell(i, 30).Text = Right(IG_Grid.Cell(i, 30).Text, Len(IG_Grid.Cell(i, 30).Text) - 1)

                ' ABHStr is stored as built, leading comma included.
                IG_Grid.Cell(i, 33).Text = ABHStr

                AMList = Split(IG_Grid.Cell(i, 31).Text, ",")

                ' FrmMAIN.Grid2 serves as a scratch table for merging duplicate codes. It is
                ' emptied down to the header row, loaded with code and value pairs, merged, and
                ' read back. AutoRedraw is off in between and restored afterwards, and whatever
                ' Grid2 showed before is lost.
                FrmMAIN.Grid2.AutoRedraw = False
                FrmMAIN.Grid2.Rows = 1
                FrmMAIN.Grid2.Cols = 3

                ' When quota children exist, the unscaled categories 21, 22, 23, 27, 31, 32 and 33
                ' are left out. Zero values are dropped in both branches.
                If IsSgf Then
                    For x = 0 To AMList.Length / 2 - 1
                        Select Case DM.gljfl(AMList(x * 2))
                            Case 21, 22, 23, 27, 31, 32, 33
                            Case Else
                                If Val(AMList(x * 2 + 1)) <> 0 Then
                                    FrmMAIN.Grid2.AddItem(AMList(x * 2) & vbTab & AMList(x * 2 + 1), True)
                                End If
                        End Select
                    Next
                Else
                    For x = 0 To AMList.Length / 2 - 1
                        If Val(AMList(x * 2 + 1)) <> 0 Then
                            FrmMAIN.Grid2.AddItem(AMList(x * 2) & vbTab & AMList(x * 2 + 1), True)
                        End If
                    Next
                End If

                ' This pairwise pass adds each later duplicate into the first row with that code
                ' and blanks the duplicate's code. Example: C1 2, J1 3, C1 5 become C1 7, J1 3 and
                ' a blank row.
                For k = 1 To FrmMAIN.Grid2.Rows - 1
                    For m = k + 1 To FrmMAIN.Grid2.Rows - 1
                        If FrmMAIN.Grid2.Cell(k, 1).Text = FrmMAIN.Grid2.Cell(m, 1).Text And FrmMAIN.Grid2.Cell(k, 1).Text <> "" Then
                            FrmMAIN.Grid2.Cell(k, 2).Text = FrmMAIN.Grid2.Cell(k, 2).DoubleValue + FrmMAIN.Grid2.Cell(m, 2).DoubleValue
                            FrmMAIN.Grid2.Cell(m, 1).Text = ""
                        End If
                    Next
                Next

                ' Deleting from the bottom up keeps the indices of rows not yet visited unchanged.
                For k = FrmMAIN.Grid2.Rows - 1 To 1 Step -1
                    If FrmMAIN.Grid2.Cell(k, 1).Text = "" Then
                        FrmMAIN.Grid2.Row(k).Delete()
                    End If
                Next

                AHJStr = ""
                For x = 1 To FrmMAIN.Grid2.Rows - 1
                    If FrmMAIN.Grid2.Cell(x, 1).Text = "" Then
                        Exit For
                    End If
                    ' The merged list is rebuilt as "code,value" pairs with three decimals, e.g.
                    ' "C1,7.000,J1,3.000". It is written to both column 31 and column 37; column
                    ' 37 may then gain balancing entries.
                    AHJStr = AHJStr & "," & FrmMAIN.Grid2.Cell(x, 1).Text & "," & FormatNumber(FrmMAIN.Grid2.Cell(x, 2).DoubleValue, 3, TriState.True, TriState.False, TriState.False)
                Next

                IG_Grid.Cell(i, 31).Text = Right(AHJStr, Len(AHJStr) - 1)
                IG_Grid.Cell(i, 37).Text = IG_Grid.Cell(i, 31).Text

                FrmMAIN.Grid2.AutoRedraw = True
                FrmMAIN.Grid2.Refresh()

                '计算材料调差引用
                If IsSgf Then
                    ' Prices the merged resources. For categories 20 and 24 (via CGCLCX) and 40
                    ' and 41 (via CGHNTCX), the quantity times field 3 of the "┆"-split lookup
                    ' result, rounded to two decimals, is summed into GCLDJ. Categories 30 (via
                    ' CGJXCX) and 50 (via CGCLCX) are summed the same way into CJJX.
                    ACLStr = IG_Grid.Cell(i, 31).Text

                    AMoneyArr = ACLStr.Split(",")
                    GCLDJ = 0
                    CJJX = 0
                    For j = 0 To AMoneyArr.Length / 2 - 1

                        Select Case DM.gljfl(AMoneyArr(j * 2))
                            Case 20, 24
                                CCSSTr = CGCLCX(AMoneyArr(j * 2))

                                BArr = CCSSTr.Split("┆")

                                GCLDJ = GCLDJ + Val(FormatNumber(Val(AMoneyArr(j * 2 + 1)) * Val(BArr(3)), 2, TriState.True, TriState.False, TriState.False))

                            Case 40, 41
                                CCSSTr = CGHNTCX(AMoneyArr(j * 2))

                                BArr = CCSSTr.Split("┆")

                                GCLDJ = GCLDJ + Val(FormatNumber(Val(AMoneyArr(j * 2 + 1)) * Val(BArr(3)), 2, TriState.True, TriState.False, TriState.False))

                            Case Else
                                '排除非材料及混凝土材料的计算
                        End Select

                    Next

                    For j = 0 To AMoneyArr.Length / 2 - 1
                        Select Case DM.gljfl(Trim(AMoneyArr(j * 2)))
                            Case 30
                                CCSSTr = CGJXCX(AMoneyArr(j * 2))

                                BArr = CCSSTr.Split("┆")

                                CJJX = CJJX + Val(FormatNumber(Trim(Val(AMoneyArr(j * 2 + 1))) * Val(BArr(3)), 2, TriState.True, TriState.False, TriState.False))

                            Case 50

                                CCSSTr = CGCLCX(AMoneyArr(j * 2))

                                BArr = CCSSTr.Split("┆")

                                CJJX = CJJX + Val(FormatNumber(Val(Trim(AMoneyArr(j * 2 + 1))) * Val(BArr(3)), 2, TriState.True, TriState.False, TriState.False))

                        End Select

                    Next

                    ACLStr = IG_Grid.Cell(i, 27).Text

                    AMList = ACLStr.Split(",")

                    ' When subtotal 1 of column 27 exceeds GCLDJ after two-decimal rounding, the
                    ' gap is appended to column 37 under code C0031. Only a positive gap is added.
                    ' Example: a subtotal of 120.50 against a GCLDJ of 100.25 adds ",C0031,20.25".
                    If Formatprice(AMList(1)) > Formatprice(GCLDJ) Then

                        IG_Grid.Cell(i, 37).Text = IG_Grid.Cell(i, 31).Text & ",C0031," & Formatprice(Val(AMList(1)) - GCLDJ)

                    End If

                    ' Subtotal 2 against CJJX gives a J0005 entry in the same way. By
                    ' GetBasictypeByCode, C0031 falls in category 2 and J0005 in category 3.
                    If Math.Round(Val(AMList(2)), 2) > Math.Round(CJJX, 2) Then
                        IG_Grid.Cell(i, 37).Text = IG_Grid.Cell(i, 37).Text & ",J0005," & Formatprice(Math.Round(Val(AMList(2)), 2) - Math.Round(CJJX, 2))
                    End If

                End If

            End If
            '遇到引用单元

            If IG_Grid.Cell(i, 23).Text = ZT_YYPriceSign Then
                ' The search covers all rows, but rows are processed top to bottom. A referenced
                ' row below this one has not had its column 33 rebuilt yet in this pass, so its
                ' previous text is copied. The first row whose column 2 tag matches wins.
                For j = 1 To IG_Grid.Rows - 1

                    If IG_Grid.Cell(j, 2).Tag = IG_Grid.Cell(i, 15).Tag Then
                        IG_Grid.Cell(i, 33).Text = IG_Grid.Cell(j, 33).Text
                        Exit For

                    End If

                Next
            End If

        Next

        IG_Grid = Nothing
    End Sub

    '上下ID
    Public Function GetBillyyPostion(ByVal RowID As Integer) As Node
        ' Finds the tree node of the first GridM row, scanning from row 0, whose column 2 tag has
        ' the numeric value RowID. With no match the function returns Nothing, its default. Val
        ' turns an empty tag into 0, so RowID 0 matches the first untagged row.
        Dim i As Integer
        Dim IG_Grid As Grid

        IG_Grid = FXMQD.GridM

        For i = 0 To IG_Grid.Rows - 1
            If Val(IG_Grid.Cell(i, 2).Tag) = RowID Then
                GetBillyyPostion = m_Root.FindNode(i + 1)
                Exit Function
            End If
        Next
        IG_Grid = Nothing


    End Function

    ''' <summary>
    ''' Walks rows 1 to Rows - 2 and either clears column 12 or rewrites it from its own
    ''' DoubleValue. Because And binds tighter than Or, a row is cleared when its column 5 tag is
    ''' below the next row's and the next row's column 20 tag is "1", or when its own column 5 tag
    ''' is 2. The last row is never visited.
    ''' </summary>
    Public Sub freshAmount()
        Dim i As Integer
        Dim IG_Grid As Grid
        '项目大纲界面
        IG_Grid = FXMQD.GridM
        For i = 1 To IG_Grid.Rows - 2

            If Val(IG_Grid.Cell(i, 5).Tag) < Val(IG_Grid.Cell(i + 1, 5).Tag) And IG_Grid.Cell(i + 1, 20).Tag = "1" Or Val(IG_Grid.Cell(i, 5).Tag) = 2 Then

                IG_Grid.Cell(i, 12).Text = ""
            Else
                IG_Grid.Cell(i, 12).Text = IG_Grid.Cell(i, 12).DoubleValue

            End If
        Next

        IG_Grid = Nothing
    End Sub

    ''' <summary>
    ''' Shows the project mode in the status bar. Mode 1 is split by Mod_QDMS ("1" or ""), and modes
    ''' 2 and 3 get fixed labels. Any other mode, or any other Mod_QDMS value, leaves the previous
    ''' label in place.
    ''' </summary>
    Public Sub SetProjectTypeHind()
        Select Case ZT_PType
            Case 1
                Select Case Mod_QDMS
                    Case "1"
                        FrmMAIN.ToolStripStatusLabel11.Text = "普通工程（新清单）"
                    Case ""
                        FrmMAIN.ToolStripStatusLabel11.Text = "普通工程（老清单）"
                End Select

            Case 2
                FrmMAIN.ToolStripStatusLabel11.Text = "招标工程"

            Case 3
                FrmMAIN.ToolStripStatusLabel11.Text = "投标工程"

        End Select
    End Sub

    ''' <summary>
    ''' Returns the first GridM row, from row 0, whose column 5 tag is 2 and whose column 21 tag
    ''' equals Asign (or is empty, when Asign is -1). It returns -1 when no row matches. Val turns
    ''' an empty tag into 0, so Asign 0 also matches rows with an empty tag.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As Integer) As Integer
        '查找工料机费用所在位置
        Dim i As Integer
        Dim IG_Grid As Grid

        IG_Grid = FXMQD.GridM

        '所有行数中找识别码包含Asign的
        For i = 0 To IG_Grid.Rows - 1
            If Val(IG_Grid.Cell(i, 5).Tag) = 2 Then
                If Asign <> -1 And Val(IG_Grid.Cell(i, 21).Tag) = Asign Or (Asign = -1 And IG_Grid.Cell(i, 21).Tag = "") Then
                    Return i
                End If
            End If
        Next
        IG_Grid = Nothing
        Return -1

    End Function

    ''' <summary>
    ''' Returns the column 2 value of the first FrmMAIN.Grid8 row, from row 1, whose column 3 holds
    ''' Acode, or "" when there is none. An empty value also gives "", so GetPRowbyCode is needed to
    ''' tell a missing row from an empty one.
    ''' </summary>
    Public Function GetPValuebyCode(ByVal Acode As String) As String
        Dim i As Integer
        Dim IG_Grid As Grid

        IG_Grid = FrmMAIN.Grid8
        For i = 1 To IG_Grid.Rows - 1
            If IG_Grid.Cell(i, 3).Text = Acode Then
                Return IG_Grid.Cell(i, 2).Text
            End If
        Next
        IG_Grid = Nothing

        Return ""
    End Function
    ''' <summary>
    ''' Same scan as GetPValuebyCode but returns the row index, or -1 when the code is absent.
    ''' </summary>
    Public Function GetPRowbyCode(ByVal Acode As String) As Integer
        Dim i As Integer
        Dim IG_Grid As Grid

        IG_Grid = FrmMAIN.Grid8
        For i = 1 To IG_Grid.Rows - 1
            If IG_Grid.Cell(i, 3).Text = Acode Then
                Return i
            End If
        Next
        IG_Grid = Nothing

        Return -1
    End Function

    ''' <summary>
    ''' Fills the four ByRef arguments in one pass over every row of FrmMAIN.Grid8, including row 0.
    ''' An argument whose code is absent keeps the value the caller passed in. If a code appears
    ''' twice the last row wins, unlike GetPValuebyCode, which takes the first. It returns True on
    ''' every path that completes.
    ''' </summary>
    Public Function GetValueList(ByRef Abzsj As String, ByRef Adwmc As String, ByRef Afrdb As String, ByRef Abzry As String) As Boolean
        Dim StrTag As String
        Dim IG_Grid As Grid

        IG_Grid = FrmMAIN.Grid8
        For i = 0 To IG_Grid.Rows - 1

            StrTag = IG_Grid.Cell(i, 3).Text

            Select Case StrTag

                Case Pro_BZSJ
                    Abzsj = IG_Grid.Cell(i, 2).Text

                ' Adwmc is filled from the Pro_TBRMC row; Pro_DWMC is not read here.
                Case Pro_TBRMC
                    Adwmc = IG_Grid.Cell(i, 2).Text

                Case Pro_FRDB
                    Afrdb = IG_Grid.Cell(i, 2).Text


                Case Pro_BZRY
                    Abzry = IG_Grid.Cell(i, 2).Text


            End Select

        Next
        IG_Grid = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Same scan as GetValueList, plus Agcsj from the Pro_GCSJ row.
    ''' </summary>
    Public Function GetValueListEx(ByRef Abzsj As String, ByRef Adwmc As String, ByRef Afrdb As String, ByRef Abzry As String, ByRef Agcsj As String) As Boolean
        Dim StrTag As String
        Dim IG_Grid As Grid

        IG_Grid = FrmMAIN.Grid8
        For i = 0 To IG_Grid.Rows - 1

            StrTag = IG_Grid.Cell(i, 3).Text

            Select Case StrTag

                Case Pro_BZSJ
                    Abzsj = IG_Grid.Cell(i, 2).Text

                Case Pro_TBRMC
                    Adwmc = IG_Grid.Cell(i, 2).Text

                Case Pro_FRDB
                    Afrdb = IG_Grid.Cell(i, 2).Text

                Case Pro_BZRY
                    Abzry = IG_Grid.Cell(i, 2).Text

                Case Pro_GCSJ
                    Agcsj = IG_Grid.Cell(i, 2).Text

            End Select

        Next
        IG_Grid = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Same scan as GetValueList, plus the Pro_GCMC, Pro_HTBH, Pro_ZBRMC and Pro_DLRMC values.
    ''' Adwmc again comes from Pro_TBRMC.
    ''' </summary>
    Public Function GetValueList6(ByRef Abzsj As String, ByRef Adwmc As String, ByRef Afrdb As String, ByRef Abzry As String, ByRef Agcmc As String, ByRef Ahtbh As String, ByRef Azbrmc As String, ByRef Adlrmc As String) As Boolean
        Dim StrTag As String
        Dim IG_Grid As Grid

        IG_Grid = FrmMAIN.Grid8
        For i = 0 To IG_Grid.Rows - 1

            StrTag = IG_Grid.Cell(i, 3).Text

            Select Case StrTag

                Case Pro_BZSJ
                    Abzsj = IG_Grid.Cell(i, 2).Text

                Case Pro_TBRMC
                    Adwmc = IG_Grid.Cell(i, 2).Text

                Case Pro_FRDB
                    Afrdb = IG_Grid.Cell(i, 2).Text


                Case Pro_BZRY
                    Abzry = IG_Grid.Cell(i, 2).Text

                Case Pro_GCMC
                    Agcmc = IG_Grid.Cell(i, 2).Text

                Case Pro_HTBH
                    Ahtbh = IG_Grid.Cell(i, 2).Text


                Case Pro_ZBRMC
                    Azbrmc = IG_Grid.Cell(i, 2).Text

                Case Pro_DLRMC
                    Adlrmc = IG_Grid.Cell(i, 2).Text

            End Select

        Next
        IG_Grid = Nothing

        Return True
    End Function

    ''' <summary>
    ''' A row counts as a bill when columns 5 and 6 both have text and DEMC rejects its column 23
    ''' text. And evaluates all three tests, so DEMC is called even when a column is empty.
    ''' </summary>
    Public Function GridMIsBill(ByVal ARow As Integer) As Boolean
        Dim IG_Grid As Grid

        IG_Grid = FXMQD.GridM
        GridMIsBill = IG_Grid.Cell(ARow, 5).Text <> "" And IG_Grid.Cell(ARow, 6).Text <> "" And DEMC(IG_Grid.Cell(ARow, 23).Text) = False
        IG_Grid = Nothing

    End Function
    ''' <summary>
    ''' Same test as GridMIsBill, but checks column 3 instead of column 5.
    ''' </summary>
    Public Function GridQD(ByVal ARow As Integer) As Boolean
        Dim IG_Grid As Grid

        IG_Grid = FXMQD.GridM
        GridQD = IG_Grid.Cell(ARow, 3).Text <> "" And IG_Grid.Cell(ARow, 6).Text <> "" And DEMC(IG_Grid.Cell(ARow, 23).Text) = False
        IG_Grid = Nothing

    End Function

    ''' <summary>
    ''' Sums a value over the direct children of the m_Tree2 node for ARow that DEMC classifies:
    ''' field 3 of column 27, divided by column 28, times column 12. It reads FJCDJ.GridM rather
    ''' than FXMQD.GridM, and returns "" when the node is missing.
    ''' </summary>
    Public Function FJCDJ_limitPrice(ByVal ARow As Integer) As String
        Dim Linkdj As Double = 0
        Dim AR As Integer
        Dim Sanode As Node
        Dim TGJG() As String
        Dim BHnbfyxs As Double = 0

        Dim IG_Grid As Grid

        Sanode = m_Tree2.FindNode(ARow + 1)
        If Sanode Is Nothing Then
            Return ""
        End If
        Dim CAnode As Node
        IG_Grid = FJCDJ.GridM
        For AR = 1 To Sanode.ChildrenCount
            CAnode = Sanode.Nodes(AR)

            If DEMC(IG_Grid.Cell(CAnode.AbsIndex - 1, 23).Text) Then

                BHnbfyxs = IG_Grid.Cell(CAnode.AbsIndex - 1, 28).Text

                ' Column 28 text converts to Double implicitly. Example: a field 3 of 500, column
                ' 28 of 100 and column 12 of 2.46 add 12.3.
                TGJG = IG_Grid.Cell(CAnode.AbsIndex - 1, 27).Text.Split(",")

                '组件数=组价数/比例*含量
                Linkdj = Linkdj + Val(TGJG(3)) / BHnbfyxs * IG_Grid.Cell(CAnode.AbsIndex - 1, 12).DoubleValue

            End If

        Next

        ' The format "0.##" shows at most two decimals and drops trailing zeros, so 12.3 prints as
        ' "12.3" and 15 as "15".
        Return Format(Linkdj, "0.##")

    End Function

    ''' <summary>
    ''' Sets ZT_AreaName, ZT_TenderName and ZT_BidName from the numeric area. Each file name is the
    ''' area prefix that initPath also uses, plus Tender.mdb or Bid.mdb. Areas not listed, including
    ''' 71, which LoadPlugform does handle, leave all three fields unchanged.
    ''' </summary>
    Public Sub IniplugConfige()
        ' Int converts the string ZT_AreaID first, so "057" selects case 57.
        Select Case Int(ZT_AreaID)
            Case 33
                ZT_AreaName = "绍兴诸暨"

                ZT_TenderName = "SXZJTender.mdb"
                ZT_BidName = "SXZJBid.mdb"
            Case 29
                ZT_AreaName = "丽水青田"

                ZT_TenderName = "EVRELINTender.mdb"
                ZT_BidName = "EVRELINBid.mdb"
            Case 49
                ZT_AreaName = "台州三门"

                ZT_TenderName = "TZSMTender.mdb"
                ZT_BidName = "TZSMBid.mdb"
            Case 56
                ZT_AreaName = "台州临海"

                ZT_TenderName = "TZLHTender.mdb"
                ZT_BidName = "TZLHBid.mdb"

            Case 55
                ZT_AreaName = "台州玉环"

                ZT_TenderName = "TZYHTender.mdb"
                ZT_BidName = "TZYHBid.mdb"
            Case 57
                ZT_AreaName = "杭州富阳"

                ZT_TenderName = "HZFYTender.mdb"
                ZT_BidName = "HZFYBid.mdb"
            Case 66
                ZT_AreaName = "杭州余杭"

                ZT_TenderName = "HZYHTender.mdb"
                ZT_BidName = "HZYHBid.mdb"

            Case 69
                ZT_AreaName = "台州"

                ZT_TenderName = "TZTender.mdb"
                ZT_BidName = "TZBid.mdb"

            Case 73
                ZT_AreaName = "丽水遂昌"

                ZT_TenderName = "LSSCTender.mdb"
                ZT_BidName = "LSSCBid.mdb"

            Case 74
                ZT_AreaName = "台州仙居"

                ZT_TenderName = "TZXJTender.mdb"
                ZT_BidName = "TZXJBid.mdb"

            Case 54
                ZT_AreaName = "嘉兴海宁"

                ZT_TenderName = "JXHNTender.mdb"
                ZT_BidName = "JXHNBid.mdb"

            Case 78
                ZT_AreaName = "杭州临安"

                ZT_TenderName = "HZLATender.mdb"
                ZT_BidName = "HZLABid.mdb"
            Case 79
                ZT_AreaName = "台州天台"

                ZT_TenderName = "TZTTTender.mdb"
                ZT_BidName = "TZTTBid.mdb"
            Case 80
                ZT_AreaName = "丽水龙泉"

                ZT_TenderName = "LSLQTender.mdb"
                ZT_BidName = "LSLQBid.mdb"
            Case 86
                ZT_AreaName = "杭州建德"

                ZT_TenderName = "HZJDTender.mdb"
                ZT_BidName = "HZJDBid.mdb"
            Case 91
                ZT_AreaName = "杭州桐庐"

                ZT_TenderName = "HZTLTender.mdb"
                ZT_BidName = "HZTLBid.mdb"
            Case 92
                ZT_AreaName = "衢州江山"

                ZT_TenderName = "BELBENIXTender.mdb"
                ZT_BidName = "BELBENIXBid.mdb"

            Case 96
                ZT_AreaName = "丽水庆元"

                ZT_TenderName = "LSQYTender.mdb"
                ZT_BidName = "LSQYBid.mdb"

            Case 102
                ZT_AreaName = "嘉兴桐乡"

                ZT_TenderName = "JXTXTender.mdb"
                ZT_BidName = "JXTXBid.mdb"

            Case 108
                ZT_AreaName = "温州文成"

                ZT_TenderName = "WZWCTender.mdb"
                ZT_BidName = "WZWCBid.mdb"

            Case 116
                ZT_AreaName = "温州"

                ZT_TenderName = "WZTender.mdb"
                ZT_BidName = "WZBid.mdb"

            Case 118
                ZT_AreaName = "湖州德清"

                ZT_TenderName = "HuZDQTender.mdb"
                ZT_BidName = "HuZDQBid.mdb"

        End Select
    End Sub

    ''' <summary>
    ''' Sets ZT_TempPath under TEMP from ZT_FormType, and ZT_MbPath under DZJK from the area prefix
    ''' plus the same file name. Example: area 56 with form type 4 gives TEMP\Bid.mdb and
    ''' DZJK\TZLHBid.mdb, the name IniplugConfige stores in ZT_BidName.
    ''' </summary>
    Public Sub initPath()
        Dim AreaFilename As String = ""

        ' Form types other than 1 to 4 leave ZT_TempPath unchanged and AreaFilename empty, so
        ' ZT_MbPath ends in the bare area prefix.
        Select Case ZT_FormType

            Case 1, 2, 3
                ZT_TempPath = Application.StartupPath & "\TEMP\Tender.mdb"
                AreaFilename = "Tender.mdb"

            Case 4
                ZT_TempPath = Application.StartupPath & "\TEMP\Bid.mdb"
                AreaFilename = "Bid.mdb"



        End Select


        ' Areas missing from this list, such as 71, leave ZT_MbPath unchanged.
        Select Case Int(ZT_AreaID)

            Case 33
                ZT_MbPath = Application.StartupPath & "\DZJK\SXZJ" & AreaFilename

            Case 29

                ZT_MbPath = Application.StartupPath & "\DZJK\EVRELIN" & AreaFilename

            Case 49

                ZT_MbPath = Application.StartupPath & "\DZJK\TZSM" & AreaFilename

            Case 56

                ZT_MbPath = Application.StartupPath & "\DZJK\TZLH" & AreaFilename

            Case 55
                ZT_MbPath = Application.StartupPath & "\DZJK\TZYH" & AreaFilename

            Case 57

                ZT_MbPath = Application.StartupPath & "\DZJK\HZFY" & AreaFilename

            Case 66

                ZT_MbPath = Application.StartupPath & "\DZJK\HZYH" & AreaFilename

            Case 69

                ZT_MbPath = Application.StartupPath & "\DZJK\TZ" & AreaFilename
            Case 73

                ZT_MbPath = Application.StartupPath & "\DZJK\LSSC" & AreaFilename

            Case 74

                ZT_MbPath = Application.StartupPath & "\DZJK\TZXJ" & AreaFilename

            Case 54
                ZT_MbPath = Application.StartupPath & "\DZJK\JXHN" & AreaFilename

            Case 78
                ZT_MbPath = Application.StartupPath & "\DZJK\HZLA" & AreaFilename

            Case 79

                ZT_MbPath = Application.StartupPath & "\DZJK\TZTT" & AreaFilename

            Case 80
                ZT_MbPath = Application.StartupPath & "\DZJK\LSLQ" & AreaFilename

            Case 86

                ZT_MbPath = Application.StartupPath & "\DZJK\HZJD" & AreaFilename

            Case 91

                ZT_MbPath = Application.StartupPath & "\DZJK\HZTL" & AreaFilename

            Case 92

                ZT_MbPath = Application.StartupPath & "\DZJK\BELBENIX" & AreaFilename

            Case 96

                ZT_MbPath = Application.StartupPath & "\DZJK\LSQY" & AreaFilename

            Case 102

                ZT_MbPath = Application.StartupPath & "\DZJK\JXTX" & AreaFilename

            Case 108

                ZT_MbPath = Application.StartupPath & "\DZJK\WZWC" & AreaFilename

            Case 116

                ZT_MbPath = Application.StartupPath & "\DZJK\WZ" & AreaFilename

            Case 118

                ZT_MbPath = Application.StartupPath & "\DZJK\HuZDQ" & AreaFilename

        End Select

    End Sub

    ''' <summary>
    ''' Reopens CNN on the Jet OLEDB 4.0 database at ZT_TempPath, closing any open connection first
    ''' (State 1 means open). It returns whether the connection is open afterwards. initPath must
    ''' run first so that ZT_TempPath is set.
    ''' </summary>
    Public Function connectdatebase() As Boolean
        If CNN.State = 1 Then
            CNN.Close()
        End If

        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source = " & ZT_TempPath, "", "", -1)
        Return (CNN.State = 1)

    End Function

    ''' <summary>
    ''' Closes CNN without checking its state first.
    ''' </summary>
    Public Sub Closeconnectdatebase()
        CNN.Close()
    End Sub

    ''' <summary>
    ''' Runs the plugin class chosen by area and ZT_FormType. For most areas, type 1 creates the
    ''' Tender class, 2 Import, 3 UpdateTender and 4 Bid; each class is created and its Button_Click
    ''' is called directly. Area 71 uses form types 5, 6, 7 and 3 instead. Unlisted areas and form
    ''' types do nothing.
    ''' </summary>
    Public Sub LoadPlugform()
        Select Case Int(ZT_AreaID)

            Case 29
                If ZT_FormType = 1 Then
                    Dim RF As ZT_EVRELINTender
                    RF = New ZT_EVRELINTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_EVRELINImport
                    RF = New ZT_EVRELINImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_EVRELINUpdateTender
                    RF = New ZT_EVRELINUpdateTender
                    RF.Button_Click()

                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_EVRELINBid
                    RF = New ZT_EVRELINBid
                    RF.Button_Click()
                    RF = Nothing

                End If
            Case 33
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_ZJTender
                    RF = New ZT_ZJTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_ZJImport
                    RF = New ZT_ZJImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_ZjUpdateTender
                    RF = New ZT_ZjUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_ZjBid
                    RF = New ZT_ZjBid
                    RF.Button_Click()
                    RF = Nothing

                End If
            Case 49
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_TZSMTender
                    RF = New ZT_TZSMTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_TZSMImport
                    RF = New ZT_TZSMImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_TZSMUpdateTender
                    RF = New ZT_TZSMUpdateTender
                    RF.Button_Click()


                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_TZSMBid
                    RF = New ZT_TZSMBid
                    RF.Button_Click()
                    RF = Nothing

                End If
            Case 55
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_TZYHTender
                    RF = New ZT_TZYHTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_TZYHImport
                    RF = New ZT_TZYHImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_TZYHUpdateTender
                    RF = New ZT_TZYHUpdateTender
                    RF.Button_Click()

                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_TZYHBid
                    RF = New ZT_TZYHBid
                    RF.Button_Click()
                    RF = Nothing
                End If
            Case 56
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_TZLHTender
                    RF = New ZT_TZLHTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_TZLHImport
                    RF = New ZT_TZLHImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_TZLHUpdateTender
                    RF = New ZT_TZLHUpdateTender
                    RF.Button_Click()

                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_TZLHBid
                    RF = New ZT_TZLHBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 57
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_HZFYTender
                    RF = New ZT_HZFYTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_HZFYImport
                    RF = New ZT_HZFYImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_HZFYUpdateTender
                    RF = New ZT_HZFYUpdateTender
                    RF.Button_Click()

                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_HZFYBid
                    RF = New ZT_HZFYBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 66
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_HZYHTender
                    RF = New ZT_HZYHTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_HZYHImport
                    RF = New ZT_HZYHImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_HZYHUpdateTender
                    RF = New ZT_HZYHUpdateTender
                    RF.Button_Click()

                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_HZYHBid
                    RF = New ZT_HZYHBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 69

                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_TZTender
                    RF = New ZT_TZTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_TZImport
                    RF = New ZT_TZImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_TZUpdateTender
                    RF = New ZT_TZUpdateTender
                    RF.Button_Click()

                    RF = Nothing

                ElseIf ZT_FormType = 4 Then

                    Dim RF As ZT_TZBid
                    RF = New ZT_TZBid
                    RF.Button_Click()
                    RF = Nothing
                End If
            ' Form type 5 runs hzajTender.out and then hzajBid.out on a path derived from
            ' Tenderfrm.TextBox1, so one action produces both outputs. Form type 6 runs
            ' hzajImport.intxml, and 7 runs hzajBid.out on the text box path as it is.
            Case 71
                If ZT_FormType = 5 Then

                    Dim RF As hzajTender
                    RF = New hzajTender
                    RF.out()

                    Dim RF1 As hzajBid
                    RF1 = New hzajBid
                    ' Replace turns ".ajzb" into "(控制价).ajtb" wherever it occurs, e.g. "a.ajzb"
                    ' becomes "a(控制价).ajtb". A path without ".ajzb" passes through unchanged.
                    RF1.out(Tenderfrm.TextBox1.Text.Replace(".ajzb", "(控制价).ajtb"))
                ElseIf ZT_FormType = 6 Then

                    Dim RF As hzajImport
                    RF = New hzajImport
                    RF.intxml()

                ElseIf ZT_FormType = 7 Then

                    Dim RF1 As hzajBid
                    RF1 = New hzajBid
                    RF1.out(Tenderfrm.TextBox1.Text)

                ElseIf ZT_FormType = 3 Then
                    Dim RF As hzajUpdateTender
                    RF = New hzajUpdateTender
                    RF.Button_Click()

                    RF = Nothing
                End If
            Case 73
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_LSSCTender
                    RF = New ZT_LSSCTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_LSSCImport
                    RF = New ZT_LSSCImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_LSSCUpdateTender
                    RF = New ZT_LSSCUpdateTender
                    RF.Button_Click()

                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_LSSCBid
                    RF = New ZT_LSSCBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 74

                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_TZXJTender
                    RF = New ZT_TZXJTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_TZXJImport
                    RF = New ZT_TZXJImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_TZXJUpdateTender
                    RF = New ZT_TZXJUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_TZXJBid
                    RF = New ZT_TZXJBid
                    RF.Button_Click()
                    RF = Nothing

                End If

            Case 54
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_JXHNTender
                    RF = New ZT_JXHNTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_JXHNImport
                    RF = New ZT_JXHNImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_JXHNUpdateTender
                    RF = New ZT_JXHNUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_JXHNBid
                    RF = New ZT_JXHNBid
                    RF.Button_Click()
                    RF = Nothing

                End If

            Case 78
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_HZLATender
                    RF = New ZT_HZLATender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_HZLAImport
                    RF = New ZT_HZLAImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_HZLAUpdateTender
                    RF = New ZT_HZLAUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_HZLABid
                    RF = New ZT_HZLABid
                    RF.Button_Click()
                    RF = Nothing

                End If

            Case 79

                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_TZTTTender
                    RF = New ZT_TZTTTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_TZTTImport
                    RF = New ZT_TZTTImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_TZTTUpdateTender
                    RF = New ZT_TZTTUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_TZTTBid
                    RF = New ZT_TZTTBid
                    RF.Button_Click()
                    RF = Nothing

                End If

            Case 80

                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_LSLQTender
                    RF = New ZT_LSLQTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_LSLQImport
                    RF = New ZT_LSLQImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_LSLQUpdateTender
                    RF = New ZT_LSLQUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_LSLQBid
                    RF = New ZT_LSLQBid
                    RF.Button_Click()
                    RF = Nothing

                End If
            Case 86

                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_HZJDTender
                    RF = New ZT_HZJDTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_HZJDImport
                    RF = New ZT_HZJDImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_HZJDUpdateTender
                    RF = New ZT_HZJDUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_HZJDBid
                    RF = New ZT_HZJDBid
                    RF.Button_Click()
                    RF = Nothing

                End If
            Case 91
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_HZTLTender
                    RF = New ZT_HZTLTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_HZTLImport
                    RF = New ZT_HZTLImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_HZTLUpdateTender
                    RF = New ZT_HZTLUpdateTender
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_HZTLBid
                    RF = New ZT_HZTLBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 92
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_BELBENIXTender
                    RF = New ZT_BELBENIXTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_BELBENIXImport
                    RF = New ZT_BELBENIXImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_BELBENIXUpdateTender
                    RF = New ZT_BELBENIXUpdateTender
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_BELBENIXBid
                    RF = New ZT_BELBENIXBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 96
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_LSQYTender
                    RF = New ZT_LSQYTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_LSQYImport
                    RF = New ZT_LSQYImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_LSQYUpdateTender
                    RF = New ZT_LSQYUpdateTender
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_LSQYBid
                    RF = New ZT_LSQYBid
                    RF.Button_Click()
                    RF = Nothing
                End If
            Case 102
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_JXTXTender
                    RF = New ZT_JXTXTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_JXTXImport
                    RF = New ZT_JXTXImport
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_JXTXUpdateTender
                    RF = New ZT_JXTXUpdateTender
                    RF.Button_Click()
                    RF = Nothing
                ElseIf ZT_FormType = 4 Then
                    Dim RF As ZT_JXTXBid
                    RF = New ZT_JXTXBid
                    RF.Button_Click()
                    RF = Nothing
                End If
            Case 108
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_WZWCTender
                    RF = New ZT_WZWCTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_WZWCImport
                    RF = New ZT_WZWCImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_WZWCUpdateTender
                    RF = New ZT_WZWCUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then

                    Dim RF As ZT_WZWCBid
                    RF = New ZT_WZWCBid
                    RF.Button_Click()
                    RF = Nothing
                End If
            Case 116
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_WZTender
                    RF = New ZT_WZTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_WZImport
                    RF = New ZT_WZImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_WZUpdateTender
                    RF = New ZT_WZUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then

                    Dim RF As ZT_WZBid
                    RF = New ZT_WZBid
                    RF.Button_Click()
                    RF = Nothing
                End If

            Case 118
                If ZT_FormType = 1 Then
                    '招标单位
                    Dim RF As ZT_HuZDQTender
                    RF = New ZT_HuZDQTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 2 Then
                    Dim RF As ZT_HuZDQImport
                    RF = New ZT_HuZDQImport
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 3 Then
                    Dim RF As ZT_HuZDQUpdateTender
                    RF = New ZT_HuZDQUpdateTender
                    RF.Button_Click()
                    RF = Nothing

                ElseIf ZT_FormType = 4 Then

                    Dim RF As ZT_HuZDQBid
                    RF = New ZT_HuZDQBid
                    RF.Button_Click()
                    RF = Nothing
                End If
        End Select
    End Sub

End Module
