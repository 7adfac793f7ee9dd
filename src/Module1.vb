' Holds the program's shared global state and a set of helpers that read from and write to forms
' and Jet databases. Recently opened files are kept in a five-slot ring in the user's registry
' settings, and the menu shows them through LSJL. The lookup helpers open the shared CNN
' connection on a quota library, fetch one record by its 电算号, and fill the last row of a grid on
' FJXK, FHNTK or FCLK. ZJJX and ZJHNT then price that row from the material rows already held in
' FCLK.GRID1, and ZJHNT calls ZJCL to load a missing material first. Fixed strings, including the
' password used in every connection string, come from the mGetString_ functions.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Module Module1

    Public Const FileVersion As Integer = 241
    Public Const SoftVersion As String = "1.0.8.12"
    ''' <summary>
    ''' Application name passed to GetSetting and SaveSetting; together with S_Name it picks the
    ''' registry section that holds the recent-file ring.
    ''' </summary>
    Public A_Name As String = "擎洲水利造价"
    Public S_Name As String = "最近文件"
    ''' <summary>
    ''' Ring size for the recent-file list. It is declared as Double, so IIf results and index
    ''' arithmetic that use it produce Double values, which Option Strict Off narrows back to Short
    ''' or Integer.
    ''' </summary>
    Public Const MaxRFiles As Double = 5
    Public DJFXB As SYDJFXB_ZS = New SYDJFXB_ZS
    Public DJFXB_bs As DJFXB_BBSL = New DJFXB_BBSL
    Public DJFXB_SX As SYDJFXB_SXSL = New SYDJFXB_SXSL
    Public DJFXB_CQ As DJFXB_CQSL = New DJFXB_CQSL
    Public ADMUSER As Boolean
    Public COPYDATA As String

    Public BDSEXCEL As Boolean
    Public BDSEXCELLX As Int16

    Public sfdk As Int16
    Public SEVERORDJ As Int16

    Public DeveloperSign As Boolean
    Public CGSC As CG_QD = New CG_QD

    Public WLBDWMC As String
    Public WLBZCDWMM As String


    Public GCBBH As Int16
    Public XTGZMS As Int16
    ''' <summary>
    ''' Has six elements (0 to 5), but ReadRecentFiles fills only 0 to 4 and InRecentFiles compares
    ''' only those.
    ''' </summary>
    Public LSJL(5) As String
    Public DEXS As Double
    Public TQDErow As Int16
    Public TQDETOPROW As Int16
    Public OLDTOPROW As Int16

    Public XTSJ As Double

    ''' <summary>
    ''' Shared counters. InRecentFiles, ZJJX and ZJHNT use i, j and k as loop variables, so a call
    ''' to any of them changes these values for every other caller.
    ''' </summary>
    Public i, j, k, l, m, n, t, z, x As Short

    Private Declare Function timeGetTime Lib "winmm.dll" () As Integer
    Public ZCMS As Int16 = 0
    Public Stpath As String
    Public Stpath1 As String
    Public GSYS As Int16
    Public strSQL As String
    Public cxjsing As Boolean
    Public XWSM As String
    ''' <summary>
    ''' Folder of the quota databases; a library name plus ".xdh" is appended to it to build a data
    ''' source path.
    ''' </summary>
    Public DEStpath As String = System.Windows.Forms.Application.StartupPath & "\定额库\"
    ''' <summary>
    ''' Database file for codes that begin with "JB" (machines and concrete) or material codes
    ''' numbered 9000 and above.
    ''' </summary>
    Public BCDEStpath As String = System.Windows.Forms.Application.StartupPath & "\定额库\补充定额.xdh"
    Public qdkpath As String = System.Windows.Forms.Application.StartupPath & "\清单库\qdb.xdt"
    Public TQDEMS As Int16 = 1
    Public CGLASTROW As Int16
    Public QDCGLASTROW As Int16
    Public CGSCDELX As Int16
    Public CGFLROW As Int16
    Public gd As Double
    Public pToEncrypt As String
    Public pToDeCrypt As String
    Public CZ As Int16
    Public CZ1 As Int16
    Public CZ2 As Int16
    Public CZ3 As Int16
    Public NOID() As String

    Public dk As DKGC = New DKGC
    Public CLBCGC As BCGC = New BCGC
    Public CLIniF As CLASS_DUINI = New CLASS_DUINI
    Public CLstsx As STCZ = New STCZ
    Public CLdecl As CLASSDECL = New CLASSDECL
    Public CLCXJS As CXJS = New CXJS
    Public CLSJCL As sjcl = New sjcl
    Public DM As GLJFL = New GLJFL
    Public CLDX As DX = New DX
    Public CLJMJM As JMJM = New JMJM
    Public CLDRDCCLJG As DCDRCLJG = New DCDRCLJG
    Public CLCLXZ As DEJZCLXZ = New DEJZCLXZ
    Public YNsrdeh As Boolean = True
    Public MWQ As WQ = New WQ

    Public RJDQ As String
    Public DFA As String
    Public DLFKEY As String
    Public HFCXSJ As String

    Public dqdemc As String
    Public MM As String
    Public YZMM As String
    Public SVMM As String
    Public SRMM As String
    Public MBLJ As String
    Public PSFA As String
    Public stxml() As String

    Public TOPROW As Int16

    Public XMQDEXPAND() As String
    Public SZJ_RG As Double
    Public SZJ_CL As Double
    Public SZJ_JX As Double
    Public ZJ_JZGC As Double
    Public ZJGCF As String
    Public YZSFBHJ As Double
    Public SBFHJ As Double
    Public LSGCJS As Double
    Public BELBENIX_LS As Double

    Public CSXMHJ As Double
    Public Y2SSFBHJ As Double
    Public HBRG As Double = 1
    Public HBJX As Double = 1
    Public TYXS_CL As Double
    Public TYXS_CL_YN As Boolean
    Public DEJSCOLXS As Boolean

    Public WJBB As Int16 = 0
    Public JG As Int16 = 0
    Public DOGNUMBER As String

    Public bxxmcost As Double

    Public DDBH_yyr, DDBH_ksscsj As Object

    Public ZBJCOST As Double

    Public DJYHXS As Double

    Public FYTJ_RGF As Double
    Public FYTJ_CLF As Double
    Public FYTJ_JXF As Double
    Public FYTJ_JJF As Double
    Public FYTJ_CSF As Double
    Public FYTJ_LRF As Double
    Public FYTJ_SJF As Double
    Public FYTJ_CLBC As Double
    Public FYTJ_RGBC As Double
    Public GSLB As Int16
    Public CHECKXML As Boolean

    Public mmzqyf As Boolean = True
    Public XMQDmovel As Boolean = False
    Public XMLCHECK As Chekxml = New Chekxml
    Public UNLOCK As UNLOCKED = New UNLOCKED
    ''' <summary>
    ''' Single connection shared by all the lookup helpers. Each helper closes it if it is open,
    ''' reopens it on the file it needs, and closes it again, so no two lookups can hold it at once.
    ''' </summary>
    Public CNN As ADODB.Connection = New ADODB.Connection
    Public CNNBC As ADODB.Connection = New ADODB.Connection
    Public CNNQD As ADODB.Connection = New ADODB.Connection
    Public RST As ADODB.Recordset = New ADODB.Recordset
    Public GBLX As Int16 = 0
    Public OPENING As Boolean = False
    Public gy As Double = 1
    Public ROWCELL(40) As String
    Public SFPJ As Boolean = False
    Public stpathw As String = System.Windows.Forms.Application.StartupPath & "\编制说明.doc"
    Public hc As Double = 0
    Public XT_CLLJ1 As String = ""
    Public XT_CLLJ2 As String = ""
    Public XJROW As String = ""
    Public NetDog As New Dog
    Public DZCHECKED As Short = 0
    Public SF_SPHNT As Boolean = False

    ''' <summary>
    ''' Pushes a file onto the front of the ring. The front moves back one slot and the name is
    ''' written there, which overwrites the oldest entry once all five slots are in use.
    ''' </summary>
    Public Sub WriteRecentFiles(ByVal FileName As String)

        On Error Resume Next

        Dim FirstFile As Short

        ' A blank or whitespace-only name leaves both the registry and the menu unchanged.
        If Len(Trim$(FileName)) Then
            'Get the first file
            FirstFile = Val(GetSetting(A_Name, S_Name, "FirstFile", "0"))
            ' Steps back with wrap-around, e.g. a stored FirstFile of 0 becomes 4 and a stored 3
            ' becomes 2.
            FirstFile = IIf(FirstFile - 1 >= 0, FirstFile - 1, MaxRFiles - 1)

            ' The new front index is saved before the name is stored under "File" & FirstFile;
            ' ReadRecentFiles then starts from this slot.
            SaveSetting(A_Name, S_Name, "FirstFile", FirstFile & "")
            SaveSetting(A_Name, S_Name, "File" & FirstFile, FileName)
            'Read in the recent files list.
            ReadRecentFiles()
        End If

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : ReadRecentFiles
    ' Description: Displays a list of recent files.
    '---------------------------------------------------------------------------------------
    '
    Public Sub ReadRecentFiles()

        On Error Resume Next

        Dim s As String
        Dim i As Short, fIndex As Integer

        'Get the first file
        fIndex = Val(GetSetting(A_Name, S_Name, "FirstFile", "0"))

        ' Walks the ring forward from the stored front slot. It stops at the first empty slot or
        ' after five entries, so a ring with gaps lists only the names before the first gap.
        s = GetSetting(A_Name, S_Name, "File" & fIndex, "")
        i = 0
        While Len(s) And (i < MaxRFiles)
            '
            LSJL(i) = s
            ' Wraps forward, e.g. with a front of 3 the slots are read in the order 3, 4, 0, 1, 2.
            fIndex = IIf(fIndex + 1 < MaxRFiles, fIndex + 1, CInt(0))
            '
            s = GetSetting(A_Name, S_Name, "File" & fIndex, "")
            '
            i = i + 1

        End While

        'Once we have read the data then set the caption.
        '主菜单中管理和规划的子菜单内容更改为最近使用的历史项目
        FrmMAIN.ToolStripMenuItem6.Text = LSJL(0)
        ' LSJL is never cleared, so when fewer than five names are read, the later menu items keep
        ' whatever text those elements held before.
        FrmMAIN.ToolStripMenuItem7.Text = LSJL(1)
        FrmMAIN.ToolStripMenuItem8.Text = LSJL(2)
        FrmMAIN.ToolStripMenuItem9.Text = LSJL(3)
        FrmMAIN.ToolStripMenuItem10.Text = LSJL(4)

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : InRecentFiles
    ' Description: Takes a file name and returns the index of that file in the file list
    ' then returns 6 if the file does not appear in the list
    '---------------------------------------------------------------------------------------
    '
    Public Function InRecentFiles(ByVal strFile As String) As Integer
        ' Searches only the in-memory LSJL list, not the registry, so its result matches the last
        ' ReadRecentFiles call. The counter is the module-level i rather than a local.
        On Error Resume Next

        i = 0
        While i < MaxRFiles
            '
            If strFile = LSJL(i) Then
                InRecentFiles = i
                Exit Function
            End If

            i = i + 1

        End While

        ' A name not in the list gives MaxRFiles + 1, which is 6; a found name gives its menu
        ' position, 0 to 4.
        InRecentFiles = MaxRFiles + 1

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : UpdateRecentFiles
    ' Description:  Reorders the recent files.
    '---------------------------------------------------------------------------------------
    '
    Public Sub UpdateRecentFiles(ByVal fIndex As Integer)

        On Error Resume Next

        Dim i, j, F1 As Short
        Dim s, s2 As String

        ' A position of 0 is already at the front, so nothing is written.
        If fIndex Then
            '
            F1 = Val(GetSetting(A_Name, S_Name, "FirstFile", "0"))
            '
            If fIndex = MaxRFiles - 1 Then
                ' The last position is the slot just before the front, so moving the front back
                ' one slot puts it first and shifts the others down in one write.
                F1 = IIf(F1 - 1 >= 0, F1 - 1, MaxRFiles - 1)
                SaveSetting(A_Name, S_Name, "FirstFile", CStr(F1))
                '
                'Once we've read the file names base on the info in the Reg then display them
                ReadRecentFiles()
                Exit Sub
            End If

            ' Converts a menu position to a ring slot, e.g. a front of 2 and position 1 give slot
            ' 3, and a front of 4 and position 3 give 7, wrapped to 2.
            i = fIndex + F1

            If i >= MaxRFiles Then i -= MaxRFiles

            s = GetSetting(A_Name, S_Name, "File" & i, "")

            j = IIf(i - 1 >= 0, i - 1, MaxRFiles - 1)
            s2 = GetSetting(A_Name, S_Name, "File" & j, "")
            '
            While F1 <> i And Len(s2) > 0
                ' Copies each earlier name one slot later, moving toward the front. With a front
                ' of 2 and a chosen slot of 3, File3 receives File2 and the loop ends because i
                ' has reached the front; the saved name then goes into File2. The loop also stops
                ' at an empty slot.
                SaveSetting(A_Name, S_Name, "File" & i, s2)
                i = j
                j = IIf(i - 1 >= 0, i - 1, MaxRFiles - 1)
                s2 = GetSetting(A_Name, S_Name, "File" & j, "")
            End While

            '
            SaveSetting(A_Name, S_Name, "File" & F1, s)

            'Once we've read the file names base on the info in the Reg then display them
            ReadRecentFiles()
        End If

    End Sub

    ''' <summary>
    ''' Adds one machine from the 机械库 table as the last row of FJXK.GRID1 and prices it. Column 11
    ''' is read as a list of cost values, and column 12 as code,quantity pairs that are priced from
    ''' FCLK.GRID1. Materials not already in that grid count at 0, so they have to be loaded before
    ''' this runs. Redraw is turned off while the cells are written and turned back on at the end.
    ''' </summary>
    Public Function ZJJX(ByVal dsh As String, ByRef DELB As String) As Integer
        On Error Resume Next

        Dim rs As New ADODB.Recordset
        Dim jxk As New Dog
        Dim jgth As String = ""
        Dim wljg As Double = 0, zhf As Double, jjhj As Double
        Dim DC() As String
        Dim DE_JJF_ As Double
        Dim DEMc1 As String
        Dim JZ1, jz2 As Double
        Dim Grid As FlexCell.Grid
        Grid = FJXK.GRID1
        Grid.AutoRedraw = False
        ' Single quotes in the code are doubled, so a quote in dsh stays inside the SQL literal.
        strSQL = "select * from  机械库   where   电算号='" & Replace(Trim(dsh), "'", "''") & "'"

        If CNN.State = 1 Then CNN.Close()
        ' A code that begins with "JB" is read from the supplementary database; any other code is
        ' read from the library named by DELB.
        If Microsoft.VisualBasic.Left(Trim(dsh), 2) = "JB" Then ' 从补充定额里面找
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        Else
            ' DELB is passed ByRef, so when it names the supplementary library, the library chosen
            ' by XTGZMS (1 or 2) is also returned to the caller. Any other XTGZMS leaves DELB
            ' unchanged.
            If DELB = "补充定额" Then
                Select Case XTGZMS
                    Case 1
                        DELB = "浙江水利建筑"
                    Case 2
                        DELB = "02部水建筑预算"
                End Select
            End If
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & DELB & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        End If

        If rs.State = 1 Then rs.Close()
        rs.Open(strSQL, CNN)
        ' When no record is found, a message is shown and the method carries on under On Error
        ' Resume Next.
        If rs.State <> 1 OrElse rs.EOF Then MsgBox("对不起，没有该机械，请新增" & dsh, MsgBoxStyle.Information, "提示")

        ' An empty last row is filled in place; otherwise a new row is appended first, so repeated
        ' calls never leave blank rows between entries.
        If Grid.Cell(Grid.Rows - 1, 1).Text <> "" Then
            Grid.AddItem("")
        End If
        Grid.Cell(Grid.Rows - 1, 1).Text = dsh
        Grid.Cell(Grid.Rows - 1, 2).Text = rs.Fields("名称").Value
        Grid.Cell(Grid.Rows - 1, 3).Text = IIf(IsDBNull(rs.Fields("规格").Value), "", rs.Fields("规格").Value)
        Grid.Cell(Grid.Rows - 1, 4).Text = rs.Fields("单位").Value
        ' Both cost-data fields are passed through Lglp with a fixed second argument before they
        ' are stored; a null field becomes an empty cell.
        Grid.Cell(Grid.Rows - 1, 11).Text = IIf(IsDBNull(rs.Fields("一类费用数据").Value), "", Lglp(rs.Fields("一类费用数据").Value, "<JXKMM>_"))
        Grid.Cell(Grid.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("二类费用数据").Value), "", Lglp(rs.Fields("二类费用数据").Value, "<JXKMM>_"))
        '  按定额号处理，
        If CDbl(dsh.Replace("J", "").Replace("B", "")) < 200 Then
            ' The category is copied only when the code, with every "J" and "B" removed, is
            ' numerically below 200.
            Grid.Cell(Grid.Rows - 1, 14).Text = IIf(IsDBNull(rs.Fields("类别").Value), "", rs.Fields("类别").Value)
        End If
        If Microsoft.VisualBasic.Left(dsh, 1) = "K" Then
            ' For codes that begin with "K", the material codes in the second-class data are
            ' replaced one by one before pricing. Each Replace works on the text left by the
            ' previous one.
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0004", "C0002")
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0100", "C0100")
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0101", "C0101")
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0102", "C0102")
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0103", "C0104")
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0104", "C0105")
            Grid.Cell(Grid.Rows - 1, 12).Text = Replace(Grid.Cell(Grid.Rows - 1, 12).Text, "D0105", "C0106")
        End If


        ' The connection is released before the pricing loops, which read only grid cells.
        rs.Close()
        CNN.Close()

        '机械费合计
        zhf = 0
        ' Column 11 is summed as comma-separated numbers; Val turns a non-numeric piece into 0.
        For Each zcc As String In Grid.Cell(Grid.Rows - 1, 11).Text.Split(",")
            zhf = zhf + Val(zcc)
        Next
        ' The summed first-class cost is scaled by the YLFYXS parameter, e.g. a sum of 40 and a
        ' factor of 1.5 give 60 in column 9.
        jjhj = Val(GetPValuebyCode("YLFYXS")) * zhf
        Grid.Cell(Grid.Rows - 1, 9).Text = jjhj

        '计算其他费用值---
        wljg = 0
        DE_JJF_ = 0
        If Grid.Cell(Grid.Rows - 1, 12).Text <> "" Then
            wljg = 0
            DE_JJF_ = 0
            ' Column 12 alternates code and quantity, so element j*2 is a code and element j*2+1
            ' is its quantity.
            DC = Split(Grid.Cell(Grid.Rows - 1, 12).Text, ",")
            For j = 0 To DC.Length / 2 - 1
                DEMc1 = DC(j * 2)
                JZ1 = 0
                jz2 = 0
                ' Takes the first FCLK.GRID1 row whose column 1 equals the code, reading column 5
                ' as price and column 6 as price difference. When no row matches, both stay 0.
                For k = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(k, 1).Text = DEMc1 Then
                        JZ1 = FCLK.GRID1.Cell(k, 5).DoubleValue
                        jz2 = FCLK.GRID1.Cell(k, 6).DoubleValue
                        Exit For
                    End If
                Next
                ' Each product is rounded to two decimals before it is added, so the totals are
                ' sums of rounded items. For example, "C0002,2.5" with a price of 4.00 and a
                ' difference of 0.3 adds 10.00 and 0.75.
                wljg = Val(wljg) + FormatNumber(Val(JZ1) * Val(DC(j * 2 + 1)), 2, TriState.True, TriState.False, TriState.False)
                DE_JJF_ = Val(DE_JJF_) + FormatNumber(Val(jz2) * Val(DC(j * 2 + 1)), 2, TriState.True, TriState.False, TriState.False)
            Next
        End If

        Grid.Cell(Grid.Rows - 1, 10).Text = wljg
        '

        Grid.Cell(Grid.Rows - 1, 5).Text = wljg + jjhj
        Grid.Cell(Grid.Rows - 1, 6).Text = DE_JJF_
        ' Column 5 holds wljg + jjhj and column 8 adds DE_JJF_ as well; with wljg 10, jjhj 60 and
        ' DE_JJF_ 0.75, they hold 70 and 70.75.
        Grid.Cell(Grid.Rows - 1, 8).Text = wljg + jjhj + DE_JJF_
        Grid.AutoRedraw = True
        Grid.Refresh()
        Grid = Nothing
    End Function

    ''' <summary>
    ''' Uses the same lookup and row-reuse rules as ZJJX, but copies the stored budget price
    ''' directly instead of building it from cost data. It does not touch AutoRedraw.
    ''' </summary>
    Public Function ZJJXZJF(ByVal dsh As String, ByRef DELB As String) As Integer
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        Dim jxk As New Dog
        Dim jgth As String = ""
        Dim wljg As Double = 0
        Dim Grid As FlexCell.Grid
        Grid = FJXK.GRID1
        strSQL = "select * from  机械库   where   电算号='" & Replace(Trim(dsh), "'", "''") & "'"

        If CNN.State = 1 Then CNN.Close()

        If Microsoft.VisualBasic.Left(Trim(dsh), 2) = "JB" Then ' 从补充定额里面找
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        Else
            If DELB = "补充定额" Then
                Select Case XTGZMS
                    Case 1
                        DELB = "浙江水利建筑"
                    Case 2
                        DELB = "02部水建筑预算"
                End Select
            End If
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & DELB & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        End If


        If rs.State = 1 Then rs.Close()
        rs.Open(strSQL, CNN)
        If rs.State <> 1 OrElse rs.EOF Then MsgBox("对不起，没有该机械，请新增" & dsh, MsgBoxStyle.Information, "提示")

        If Grid.Cell(Grid.Rows - 1, 1).Text <> "" Then
            Grid.AddItem("")
        End If
        Grid.Cell(Grid.Rows - 1, 1).Text = dsh
        Grid.Cell(Grid.Rows - 1, 2).Text = rs.Fields("名称").Value
        Grid.Cell(Grid.Rows - 1, 3).Text = IIf(IsDBNull(rs.Fields("规格").Value), "", rs.Fields("规格").Value)
        Grid.Cell(Grid.Rows - 1, 4).Text = rs.Fields("单位").Value
        ' The same 预算价 is written to both column 5 and column 8, so the row's total starts equal
        ' to its base price.
        Grid.Cell(Grid.Rows - 1, 5).Text = rs.Fields("预算价").Value
        Grid.Cell(Grid.Rows - 1, 8).Text = rs.Fields("预算价").Value

        '
        rs.Close()
        CNN.Close()
        '
        Grid = Nothing
    End Function

    ''' <summary>
    ''' Adds one concrete mix from the 混凝土库 table to FHNTK.BG_HNT and reprices it from its 工料机 list
    ''' of code,a,b triples. Each material comes from CGCLCX, and ZJCL is called to load any
    ''' material it cannot find.
    ''' </summary>
    Public Function ZJHNT(ByVal dsh As String, ByRef DELB As String)
        On Error Resume Next
        Dim wlzl() As String
        Dim dcs As String
        Dim cldc As String
        Dim rs As New ADODB.Recordset
        Dim jxk As New Dog
        Dim clf As Double = 0
        Dim clf_, wljg_, clf_1, wljg_1 As Double

        strSQL = "select * from  混凝土库   where   电算号='" & Replace(Trim(dsh), "'", "''") & "'"

        If CNN.State = 1 Then CNN.Close()
        If Microsoft.VisualBasic.Left(Trim(dsh), 2) = "JB" Then ' 从补充定额里面找
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        Else
            If DELB = "补充定额" Then
                Select Case XTGZMS
                    Case 1
                        DELB = "浙江水利建筑"
                    Case 2
                        DELB = "02部水建筑预算"
                End Select
            End If
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & DELB & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        End If

        If rs.State = 1 Then rs.Close()
        rs.Open(strSQL, CNN)

        With FHNTK.BG_HNT
            If .Cell(.Rows - 1, 1).Text <> "" Then
                .AddItem("")
            End If
            .Cell(.Rows - 1, 1).Text = dsh
            .Cell(.Rows - 1, 3).Text = rs.Fields("混凝土类别").Value
            .Cell(.Rows - 1, 4).Text = IIf(IsDBNull(rs.Fields("强度等级").Value), "", rs.Fields("强度等级").Value)
            .Cell(.Rows - 1, 8).Text = rs.Fields("单位").Value
            .Cell(.Rows - 1, 9).Text = rs.Fields("预算价").Value
            .Cell(.Rows - 1, 11).Text = rs.Fields("预算价").Value
            .Cell(.Rows - 1, 12).Text = rs.Fields("工料机").Value

        End With


        ' The connection must be closed here because ZJCL, called inside the loop, reopens the
        ' shared CNN itself.
        rs.Close()
        CNN.Close()

        With FHNTK.BG_HNT
            '计算其他费用值---
            If .Cell(.Rows - 1, 12).Text = "" Then
                ' With no 工料机 data the row keeps the database 预算价 in columns 9 and 11.
                Exit Function
            End If
            wljg_ = 0
            clf_ = 0
            Dim wlzl_() As String
            wlzl_ = Split(.Cell(.Rows - 1, 12).Text, ",")
            ' Elements j*3, j*3+1 and j*3+2 are the material code and two factors whose product is
            ' the quantity.
            For j = 0 To wlzl_.Length / 3 - 1
                dcs = wlzl_(j * 3)
                ' When the first lookup returns Nothing, ZJCL appends the material to FCLK.GRID1
                ' using the library in DELB and the lookup runs again. A material that is still
                ' missing is skipped, so it adds nothing to the price.
                cldc = CGCLCX(dcs)
                If cldc Is Nothing Then
                    ZJCL(dcs, DELB)
                    cldc = CGCLCX(dcs)
                End If
                If cldc Is Nothing Then Continue For
                ' The record is split on "┆"; element 3 is used as the price and element 4 as the
                ' price difference.
                wlzl = cldc.Split("┆")
                clf_1 = wlzl(3)
                wljg_1 = wlzl(4)
                ' The quantity is rounded to three decimals, and each running total is rounded to
                ' two after every addition. For example, "C0001,2,0.5" with a price of 3.00 and a
                ' difference of 0.20 gives 3.00 and 0.20.
                wljg_ = FormatNumber(wljg_ + clf_1 * FormatNumber(Val(wlzl_(j * 3 + 1)) * Val(wlzl_(j * 3 + 2)), 3), 2, TriState.True, TriState.False, TriState.False)
                clf_ = FormatNumber(clf_ + wljg_1 * FormatNumber(Val(wlzl_(j * 3 + 1)) * Val(wlzl_(j * 3 + 2)), 3), 2, TriState.True, TriState.False, TriState.False)
            Next
            '
            .Cell(.Rows - 1, 9).Text = wljg_
            ' Column 11 is the sum of the two totals (3.2 in the example above), column 9 is the
            ' price part and column 10 is the difference part.
            .Cell(.Rows - 1, 11).Text = Val(wljg_) + Val(clf_)
            .Cell(.Rows - 1, 10).Text = clf_

        End With
    End Function

    ''' <summary>
    ''' Appends one material from the 材料库 table to FCLK.GRID1, which ZJJX and the pricing lookups
    ''' then read. The row argument is used only in the not-found message.
    ''' </summary>
    Public Function ZJCL(ByVal dsh As String, ByRef DELB As String, Optional ByVal row As Int16 = 0)
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        Dim cjk As New Dog
        Dim cljg As Double = 0
        Dim strSQL As String

        ' The row is reserved before the query, so a code that is not found still leaves an empty
        ' last row, which the next call fills in place.
        If FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 1).Text <> "" Then
            FCLK.GRID1.AddItem("")
        End If
        strSQL = "select * from 材料库 where 电算号='" & Replace(dsh, "'", "''") & "'"

        If CNN.State = 1 Then CNN.Close()

        ' "C" is removed and the rest is read with Val; 9000 or more selects the supplementary
        ' database, e.g. "C9001" goes there and "C0002" goes to the DELB library.
        If Val(dsh.Replace("C", "")) >= 9000 Then
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        Else
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & DELB & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        End If
        If rs.State = 1 Then rs.Close()
        rs.Open(strSQL, CNN)

        ' This is true unless EOF and BOF are both set, which means the recordset is empty.
        If Not rs.EOF Or Not rs.BOF Then
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 1).Text = dsh
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 2).Text = rs.Fields("名称").Value
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 3).Text = rs.Fields("规格").Value
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 4).Text = rs.Fields("单位").Value
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 5).Text = IIf(IsDBNull(rs.Fields("预算价").Value), "", rs.Fields("预算价").Value)
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 6).Text = IIf(IsDBNull(rs.Fields("补差价").Value), "", rs.Fields("补差价").Value)
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, 7).Text = IIf(IsDBNull(rs.Fields("限价").Value), "", rs.Fields("限价").Value)
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, GRID_COL("含税价")).Text = IIf(IsDBNull(rs.Fields("信息价").Value), "", rs.Fields("信息价").Value)
            ' The tax-rate and other columns are found through GRID_COL by header name. A null
            ' rate defaults to "17", while the other nulls become empty text.
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, GRID_COL("税率")).Text = IIf(IsDBNull(rs.Fields("税率").Value), "17", rs.Fields("税率").Value)
            FCLK.GRID1.Cell(FCLK.GRID1.Rows - 1, GRID_COL("其他")).Text = IIf(IsDBNull(rs.Fields("其他").Value), "", rs.Fields("其他").Value)

        Else
            ' Nothing is written to the reserved row in this case.
            MsgBox("对不起，第" & row & "行没有该材料，请新增" & dsh, MsgBoxStyle.Information, "提示")
        End If

        rs.Close()
        CNN.Close()
    End Function

    ''' <summary>
    ''' Returns True only for an exact match with one of the listed library names; any other
    ''' spelling, including extra spaces, gives False.
    ''' </summary>
    Public Function DEMC(ByVal dsh As String) As Boolean

        Select Case dsh
            Case "浙江水利", "浙江水利建筑", "浙江水利安装", "浙江建筑", "浙江市政", "浙江安装", "浙江园林", "92安装预算", "92安装概算", "补充定额", "02部水建筑预算", "02部水建筑概算", "02部水安装预算", "02部水安装概算", "水电建筑预算", "02部水建预补充", "04水电建筑预算", "03水电安装预算", "陕西水利建筑", "陕西水利安装", "重庆水利建预", "重庆水利安预"
                DEMC = True
            Case Else
                DEMC = False
        End Select
    End Function

    ''' <summary>
    ''' Returns whether any row of FFLK.BG_FL has str exactly in column 1. Any exception is shown in
    ''' a message box, and the result then keeps the False set at the start.
    ''' </summary>
    Public Function CHFLMC(ByRef str As String) As Boolean
        Dim row As Short
        Try
            CHFLMC = False

            With FFLK.BG_FL
                ' Rows before 3 are not searched, and empty cells are skipped.
                For row = 3 To .Rows - 1
                    If Not .Cell(row, 1).Text = "" Then
                        If .Cell(row, 1).Text = str Then
                            CHFLMC = True
                            Exit For
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Maps each of the four arithmetic operators to its inverse. Any other input leaves the result
    ''' unset, so Nothing is returned.
    ''' </summary>
    Public Function XFHS(ByVal dsh As String) As String
        Select Case dsh
            Case "+"
                XFHS = "-"
            Case "-"
                XFHS = "+"
            Case "*"
                XFHS = "/"
            Case "/"
                XFHS = "*"

        End Select
    End Function
    ''' <summary>
    ''' Each of these functions returns a fixed string cut to a set length with Left (6, 8 or 32
    ''' characters). The byte round trip through UTF-8 returns the same text.
    ''' </summary>
    Public Function mGetString_mStrs() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<KEY1>")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_mStrs = Microsoft.VisualBasic.Left(str, 6)
    End Function
    ''' <summary>
    ''' This value is the database password in every CNN connection string built above.
    ''' </summary>
    Public Function mGetString_mSst() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<DB_PASSWORD>")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_mSst = str

    End Function
    Public Function mGetString_DEMM() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<DEMM>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_DEMM = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_NMM() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<NMM>___")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_NMM = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_JXKMM() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<JXKMM>_")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_JXKMM = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_wldog() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<WLDOG>_")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_wldog = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_SAVE() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<SAVE>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_SAVE = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_mStrsmmmm() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<MMMM>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_mStrsmmmm = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_m_zjsl() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<ZJSL>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_m_zjsl = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_BBSL() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<BBSL>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_BBSL = Microsoft.VisualBasic.Left(str, 8)

    End Function
    Public Function mGetString_BBSD() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<BBSD>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_BBSD = Microsoft.VisualBasic.Left(str, 8)
    End Function
    Public Function mGetString_CQSL() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<CQSL>__")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_CQSL = Microsoft.VisualBasic.Left(str, 8)
    End Function
    ''' <summary>
    ''' The string is decoded from a fixed UTF-8 byte table. The final 0 byte becomes a trailing NUL
    ''' character in the result.
    ''' </summary>
    Public Function mGetString_mStrs_reg() As String
        Dim bytes() As Byte = {229, 189, 147, 229, 137, 141, 229, 183, 165, 231, 168, 139, 228, 184, 186, 232, _
                               175, 149, 231, 148, 168, 231, 137, 136, 231, 148, 159, 230, 136, 144, 231, 154, _
                               132, 230, 150, 135, 228, 187, 182, 239, 188, 140, 229, 156, 168, 230, 179, 168, _
                               229, 134, 140, 231, 137, 136, 233, 135, 140, 233, 157, 162, 228, 184, 141, 232, _
                               131, 189, 230, 137, 147, 229, 141, 176, 230, 136, 144, 230, 158, 156, 227, 128, _
                               130, 0}

        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_mStrs_reg = str
    End Function
    Public Function mGetString_mStrsMYJMG() As String
        Dim bytes() As Byte = {229, 189, 147, 229, 137, 141, 230, 178, 161, 230, 156, 137, 230, 163, 128, 230, _
                               181, 139, 229, 136, 176, 229, 138, 160, 229, 175, 134, 231, 139, 151, 239, 188, _
                               140, 232, 175, 183, 229, 138, 160, 229, 133, 165, 229, 138, 160, 229, 175, 134, _
                               231, 139, 151, 239, 188, 129, 0}
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_mStrsMYJMG = str
    End Function
    Public Function mGetString_HYAH() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("<HYAH_KEY>")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_HYAH = Microsoft.VisualBasic.Left(str, 32)
    End Function
    ''' <summary>
    ''' Returns a fixed message text unchanged.
    ''' </summary>
    Public Function mGetString_DYDC() As String
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes("未检测到加密狗，不能导出报表")
        Dim str = System.Text.Encoding.UTF8.GetString(bytes)
        mGetString_DYDC = str
    End Function
    ''' <summary>
    ''' Sets DOGNUMBER only when Dog.f1 returns 1. In that case, after Dog.f26 is called with 4 and
    ''' the new object's dogCode, that dogCode is copied. Otherwise DOGNUMBER keeps its earlier
    ''' value.
    ''' </summary>
    Public Sub DOGN()
        Dim dogObj As New Dog
        If Dog.f1() = 1 Then
            Dog.f26(4, dogObj.dogCode)
            DOGNUMBER = dogObj.dogCode
        End If
        dogObj = Nothing
    End Sub
End Module
