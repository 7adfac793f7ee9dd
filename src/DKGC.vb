' Opens a saved project XML file and loads it into the application's forms. MSBEL stops unless
' Dog.f1 returns 1 and the file exists, then gives the project an ID and lets jcbb back up and
' upgrade older file versions. It then calls newdk, which runs a fixed series of loaders. Each
' loader reads one section under the work-mode node nd chosen in wjset and fills grids, check
' boxes and text boxes on other forms, mostly from "|"-separated text turned into tab-separated
' grid rows. The loaders depend on their order: rjsz sets the mode flags XTGZMS, GSYS and bbzhlx
' that later loaders branch on, and several loaders read grids that earlier ones filled.
Imports System.Xml
Imports garvidor.ModuleZTcontrol
Public Class DKGC
    ''' <summary>
    ''' Scratch holder for the stored text of the row being read. Every loader overwrites it before
    ''' use, so it carries nothing from one loader to the next.
    ''' </summary>
    Dim ZJSJ As String
    ''' <summary>
    ''' Shared split buffer. Each loader replaces it with the result of Split on a "|" string, so
    ''' the declared size of 61 holds only until the first assignment; after that, each section's
    ''' field count decides its length.
    ''' </summary>
    Dim xta(60) As String
    Private M As Integer
    Private PPP As Integer, bbb As Short
    Dim XX As String

    ''' <summary>
    ''' The project document. MSBEL loads it, reloads it after a version upgrade, and newdk loads it
    ''' once more from Stpath, so any change must be saved to disk before those loads to survive
    ''' them.
    ''' </summary>
    Dim xmldoc As New XmlDocument
    ''' <summary>
    ''' Section node for the current work mode, chosen in wjset by the text of 文件保存说明/工作类型. Every
    ''' loader run by newdk reads its data from children of this node.
    ''' </summary>
    Public nd As XmlNode = Nothing
    Dim ndx As XmlNode = Nothing
    ''' <summary>
    ''' Text of 文件保存说明/密码. A non-empty value makes wjset show Dialogmm.
    ''' </summary>
    Dim sk As String = "" '密码
    ''' <summary>
    ''' Version number taken from the 软件版本 text; jcbb uses it to pick the upgrade chain.
    ''' </summary>
    Private bbh As Short '文件版本号
    ''' <summary>
    ''' Layout selector passed to clk, jxk and hntk. rjsz sets it to 0 when the first 软件参数 field is
    ''' "229" and to 1 otherwise.
    ''' </summary>
    Public bbzhlx As Short = 1
    ''' <summary>
    ''' Set by jcbb when the file version is above 241; MSBEL then refuses to open the file.
    ''' </summary>
    Dim bbver As Boolean
    ''' <summary>
    ''' Copy of field 19 of 软件设置/其他设置, set in rjsz together with CheckBox9.
    ''' </summary>
    Dim fmqy As Boolean
    ''' <summary>
    ''' Runs the whole open sequence by calling MSBEL.
    ''' </summary>
    Sub h()
        MSBEL()
    End Sub
    ''' <summary>
    ''' Opens the project at Stpath. It checks Dog.f1 and the file, loads the file, and runs wjset
    ''' for the password and header values. It then adds a project ID if needed, upgrades through
    ''' jcbb and reloads, and refuses versions above 241. Finally it prepares the bid grid, runs
    ''' newdk and sets up the UI. Errors raised directly here land in the single Catch; the loaders
    ''' inside newdk swallow their own.
    ''' </summary>
    Sub MSBEL()
        If Dog.f1() <> 1 Then MsgBox("当前没有检测到加密狗，请插入加密狗，") : Exit Sub
        Try
            Dim ele As XmlElement

            ' Dir returns an empty string when no file matches Stpath, so a missing file ends the
            ' open here with a message.
            If Dir(Stpath) = "" Then MsgBox("你打开的文件不存在，请检查。", vbInformation) : Exit Sub
            ' Held False while the project loads. Only the last step of the successful path sets
            ' it back to True, so any early Exit Sub or exception leaves it False.
            XMQDmovel = False
            xmldoc.Load(Stpath)
            ' wjset resets mmzqyf to True before its password step, and the open stops here when
            ' the flag is False afterwards.
            wjset()
            If mmzqyf = False Then Exit Sub
            ' A missing 项目ID is created with a new upper-case GUID and saved at once. If 文件保存说明
            ' itself is missing, the chained SelectSingleNode call throws and the Catch reports
            ' it. The ID is written before the version check below, so a file that is later
            ' refused for its version still gets one.
            If xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("项目ID") Is Nothing Then
                ele = xmldoc.CreateElement("项目ID")
                ele.InnerText = Guid.NewGuid.ToString.ToUpper
                xmldoc.DocumentElement.SelectSingleNode("文件保存说明").AppendChild(ele)
                xmldoc.Save(Stpath)
            Else

                ' An existing but empty 项目ID is filled the same way; a non-empty ID is never
                ' replaced.
                If xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("项目ID").InnerText = "" Then
                    xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("项目ID").InnerText = Guid.NewGuid.ToString.ToUpper
                    xmldoc.Save(Stpath)
                End If
            End If
            ' jcbb returns True only after an upgrade chain has run. The document is then reloaded
            ' from disk and wjset runs again, so nd and the header globals match the upgraded
            ' file. This means the password step in wjset can run a second time.
            If jcbb() = True Then
                xmldoc.Load(Stpath)
                wjset()
            End If
            ' bbver was set by jcbb for versions above 241. No upgrade runs in that case, so the
            ' file is left as it was apart from the 项目ID step.
            If bbver = True Then MsgBox("当前打开的工程文件版本太高，请升级擎洲水利造价软件后再打开。") : Exit Sub

            ' GCBBH gets 2 here, but rjsz inside newdk later replaces it with field 3 of 软件参数.
            GCBBH = 2
            ' For project type 3, the bid information grid is opened from a template named by area
            ' ID; for example, AreaID "57" gives 招标信息表57.flx under FLEXGRID\DEAF\电子标. This has to
            ' happen before newdk, because gcsz writes the 招标参数 values into this grid.
            If ZT_PType = 3 Then
                FrmMAIN.TabControl1.Visible = True

                With FrmMAIN.GridZB
                    .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\电子标\招标信息表" & ZT_AreaID & ".flx")
                    .Column(4).Visible = False
                    If PublicValue.RunOnVista Then
                        .FixedRowColStyle = 2
                    End If
                    ' Merges the header cells of columns 1 and 2 in row 0.
                    .Range(0, 1, 0, 2).MergeCells = True
                End With

            Else
                FrmMAIN.TabControl1.Visible = False
            End If

            ' newdk does all of the section loading, and the lines after it rely on grids it has
            ' filled.
            newdk()
            FrmMAIN.TabControl3.Visible = True
            ' rjsz filled Grid3 with the 定额库排序 entries, so row 1 column 1 holds the first of them.
            ' The same text is preselected in the combo boxes of all four forms.
            FXMQD.ComboBox1.Text = FrmMAIN.Grid3.Cell(1, 1).Text
            FJCDJ.ComboBox1.Text = FrmMAIN.Grid3.Cell(1, 1).Text
            F_DEBJCLJX.ComboBox1.Text = FrmMAIN.Grid3.Cell(1, 1).Text
            F_TQDE.ComboBox1.Text = FrmMAIN.Grid3.Cell(1, 1).Text
            ' Only work modes 1 and 2 change the labor price tab and menu item; any other mode
            ' leaves them as they were.
            If XTGZMS = 1 Then
                FrmMAIN.TabStripButton4.Visible = False
                FrmMAIN.人工价格ToolStripMenuItem.Enabled = False
            ElseIf XTGZMS = 2 Then
                FrmMAIN.TabStripButton4.Visible = True
                FrmMAIN.人工价格ToolStripMenuItem.Enabled = True
            End If
            FXMQD.jzdetm()
            FJCDJ.jzdetm()
            ' GSYS comes from field 5 of 软件参数 and is 0 when that field is empty. Panel9 is hidden
            ' for every value; only the button's visibility changes.
            If GSYS = 0 Then
                FrmMAIN.TabStripButton9.Visible = False
                FrmMAIN.Panel9.Visible = False
            Else
                FrmMAIN.TabStripButton9.Visible = True
                FrmMAIN.Panel9.Visible = False
            End If

            FrmMAIN.TabControl3.SelectTab(0)
            FrmMAIN.CheckBox18.Checked = True  '显示重点
            ' DDBH_ksscsj is DDBH_yyr written as eight digits: the year, then the month and day
            ' padded to two digits each, so month 3 and day 7 become "03" and "07".
            DDBH_yyr = DateAdd(DateInterval.Day, -10, Today()) '间隔10天
            DDBH_ksscsj = DDBH_yyr.Year & Format(DDBH_yyr.Month, "00") & Format(DDBH_yyr.Day, "00")
            TOSTR(3)
            myAL.Add(3 & "┇" & HFCXSJ)
            XMQDmovel = True
        Catch ex As Exception
            ' Errors are only reported here. XMQDmovel stays False because the line that sets it
            ' was not reached.
            MsgBox(DateString & "" & TimeString & Err.Description & ex.ToString)
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Upgrades older project files on disk and reports whether it did so. It reads the 软件版本 number
    ''' into bbh and sets bbver for versions above 241. For version 240 or below, it copies the file
    ''' to the 备份 folder under the program directory, overwriting any backup with the same name. It
    ''' then points XMLupdate.lj at Stpath and runs each step from the file's version up to
    ''' A240to241. It returns False for 241 and above, and also after an error, because the Catch
    ''' only shows a message and the function then returns its default.
    ''' </summary>
    Public Function jcbb() As Boolean
        Try
            Dim yesup As Boolean = False
            ' The text is converted to Short; a non-numeric value throws and ends in the Catch
            ' with False returned.
            bbh = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText
            bbver = bbh > 241
            ' The backup name is the text after the last \ or /, so a\b\工程.xml gives 工程.xml.
            Dim pp() As String = Stpath.Split("\"c, "/"c)
            Dim myFileName As String = pp(pp.Length - 1)
            Dim su As String = Application.StartupPath & "\备份\" & myFileName
            ' The branches are tested from the lowest version up, so a file enters the first
            ' branch whose limit it does not exceed. For example, bbh 235 falls into the 236
            ' branch and runs A236to237 through A240to241, and bbh 237 runs A237to238 through
            ' A240to241.
            If bbh <= 231 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A231TO232()
                XMLupdate.A234to235()
                XMLupdate.A236to237()
                XMLupdate.A237to238()
                XMLupdate.A238to239()
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 233 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                sjbb233up()
                XMLupdate.A234to235()
                XMLupdate.A236to237()
                XMLupdate.A237to238()
                XMLupdate.A238to239()
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 234 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A234to235()
                XMLupdate.A236to237()
                XMLupdate.A237to238()
                XMLupdate.A238to239()
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 236 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A236to237()
                XMLupdate.A237to238()
                XMLupdate.A238to239()
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 237 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A237to238()
                XMLupdate.A238to239()
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 238 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A238to239()
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 239 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A239to240()
                XMLupdate.A240to241()
                yesup = True
            ElseIf bbh <= 240 Then
                XMLupdate.lj = Stpath
                My.Computer.FileSystem.CopyFile(Stpath, su, True)
                XMLupdate.A240to241()
                yesup = True
            End If

            ' True means the file on disk went through an upgrade chain, so MSBEL must reload it.
            Return yesup
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Works on a separate XmlDocument loaded from Stpath, using the fixed 一般模式 path rather than
    ''' nd. It overwrites 软件设置/列显示设置 with a fixed six-field string and saves. Unless 插件集 already has
    ''' a 造价审核 element, it then adds one and sets the version text to 232. xmldoc is reloaded after
    ''' each save so that it matches the file.
    ''' </summary>
    Sub sjbb()
        Try
            Dim shishi As XmlDocument = New XmlDocument
            shishi.Load(Stpath)
            shishi.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("软件设置").SelectSingleNode("列显示设置").InnerText = "True|False|True|false|True|True"
            shishi.Save(Stpath)
            xmldoc.Load(Stpath)
            Dim yslmm As XmlNode = shishi.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("插件集")
            For i = 0 To yslmm.ChildNodes.Count - 1
                ' When 造价审核 is already present, the method returns after the first save. The
                ' column setting is still rewritten, but the version text is not touched.
                If yslmm.ChildNodes.Item(i).Name = "造价审核" Then Exit Sub
            Next
            Dim ele As XmlElement
            ele = shishi.CreateElement("造价审核")
            ' InsertAfter with the last child as reference appends the new element at the end of
            ' 插件集.
            yslmm.InsertAfter(ele, yslmm.LastChild)
            shishi.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "232"
            shishi.Save(Stpath)
            xmldoc.Load(Stpath)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows XMLupdate as a modal dialog for the file at Stpath, then shows a message once the
    ''' dialog closes.
    ''' </summary>
    Sub sjbb233()
        XMLupdate.lj = Stpath
        XMLupdate.ShowDialog()

        MsgBox("需要升级")
    End Sub
    ''' <summary>
    ''' Adds an empty 工作笔记 element under 一般模式/工程设置 and saves the file; gcsz later reads this
    ''' element. Under On Error Resume Next, a missing 工程设置 skips the insert but the save still
    ''' runs. The InnerText write reaches the first 工作笔记 child, which is the new one when none
    ''' existed before.
    ''' </summary>
    Sub sjbb233up()
        On Error Resume Next
        Dim ele As XmlElement
        Dim shishi As XmlDocument = New XmlDocument
        shishi.Load(Stpath)

        Dim yslmm As XmlNode = shishi.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("工程设置")

        ele = shishi.CreateElement("工作笔记")
        yslmm.InsertAfter(ele, yslmm.LastChild)
        yslmm.SelectSingleNode("工作笔记").InnerText = ""
        shishi.Save(Stpath)

    End Sub
    ''' <summary>
    ''' Loads every section of the project into the forms in a fixed order and reports the time
    ''' taken. Because of On Error Resume Next, a failure inside a step ends that loader and loading
    ''' continues with the next one; this includes called loaders that have no handler of their own.
    ''' rjsz must come first, since it sets XTGZMS, GSYS, bbzhlx and CheckBox19, which later loaders
    ''' read. clk fills FCLK.GRID1 before hntk reads it. jxk fills FJXK.GRID1 before fj and shuijia
    ''' read its column 14.
    ''' </summary>
    Sub newdk()
        On Error Resume Next
        ' T is the number of progress steps, and step k shows Int(k / 19 * 100): step 1 shows 5,
        ' step 10 shows 52 and step 19 shows 100.
        Dim T As Short = 19, Q1 As Object
        Q1 = DateAndTime.Timer
        hc = 0
        ' YNsrdeh and YNCX stay False while loading and are set back to True only at the end.
        YNsrdeh = False
        YNCX = False
        FrmMAIN.ToolStripProgressBar1.Visible = True
        ' nd was set by wjset before this load and is not reselected here.
        xmldoc.Load(Stpath)
        ' mmzqyf is checked before and after rjsz, and loading stops at whichever check finds it
        ' False.
        If mmzqyf = False Then Exit Sub
        FrmMAIN.ToolStripProgressBar1.Value = Int((1 / T) * 100)
        rjsz()
        If mmzqyf = False Then Exit Sub
        FrmMAIN.ToolStripProgressBar1.Value = Int((2 / T) * 100)
        gcsz()
        FrmMAIN.ToolStripProgressBar1.Value = Int((3 / T) * 100)
        flk()
        FrmMAIN.ToolStripProgressBar1.Value = Int((4 / T) * 100)
        clk(bbzhlx) '用于判断集多版本 
        FrmMAIN.ToolStripProgressBar1.Value = Int((5 / T) * 100)
        jxk(bbzhlx) '用于判断集多版本
        FrmMAIN.ToolStripProgressBar1.Value = Int((6 / T) * 100)
        hntk(bbzhlx) '用于判断集多版本
        FrmMAIN.ToolStripProgressBar1.Value = Int((7 / T) * 100)
        ' Work modes 2 and 5 load the labor prices into FSLRG, and mode 3 loads them into FSDRG.
        ' Other modes load neither form. Both forms are embedded in FrmMAIN.Panel1.
        Select Case XTGZMS
            Case 2, 5
                rgjg()
            Case 3
                sdrgdj()
        End Select

        FrmMAIN.ToolStripProgressBar1.Value = Int((8 / T) * 100)
        dj()
        FrmMAIN.ToolStripProgressBar1.Value = Int((9 / T) * 100)
        fj()
        FrmMAIN.ToolStripProgressBar1.Value = Int((10 / T) * 100)
        shuijia()

        ' Progress steps 11 and 12 are shown back to back, before the three 附表 grids load.
        FrmMAIN.ToolStripProgressBar1.Value = Int((11 / T) * 100)
        FrmMAIN.ToolStripProgressBar1.Value = Int((12 / T) * 100)
        jgcl()
        jgjx()
        jrg()

        FrmMAIN.ToolStripProgressBar1.Value = Int((13 / T) * 100)
        xmqd()
        FrmMAIN.ToolStripProgressBar1.Value = Int((14 / T) * 100)
        jcdj()
        FrmMAIN.ToolStripProgressBar1.Value = Int((15 / T) * 100)
        CLstsx.Sxym()
        CLstsx.Sxjcdyym()
        FrmMAIN.ToolStripProgressBar1.Value = Int((16 / T) * 100)
        bgsl()

        FrmMAIN.ToolStripProgressBar1.Value = Int((17 / T) * 100)
        sm()
        FrmMAIN.ToolStripProgressBar1.Value = Int((18 / T) * 100)
        ' The financing interest table is loaded only when GSYS is 1.
        If GSYS = 1 Then
            rzlx()
        End If
        fntz()
        zjsh()
        CDZL()
        lockcell()
        FrmMAIN.ToolStripProgressBar1.Value = Int((19 / T) * 100)
        ' DateAndTime.Timer counts seconds since midnight, so the difference is the elapsed load
        ' time, rounded to two decimals.
        Q1 = Math.Round(DateAndTime.Timer - Q1, 2)
        FrmMAIN.ToolStripStatusLabel5.Text = "工程已经打开,耗时：" & Q1 & "秒"
        FrmMAIN.ToolStripProgressBar1.Visible = False
        FrmMAIN.Text = "garvidor [" & Stpath & "]  " & WLBZCDWMM
        YNCX = True
        YNsrdeh = True '设置完成
        ffcx()
    End Sub
    ''' <summary>
    ''' Reads the header of the loaded document: it handles the password, picks nd, and copies the
    ''' 软件版本 attributes into globals and column settings. Under On Error Resume Next, a missing
    ''' attribute or node skips only its own statement, so the related global keeps its earlier
    ''' value. DFA is cleared first, so a missing DBD attribute leaves it empty rather than holding
    ''' a value from an earlier file.
    ''' </summary>
    Sub wjset()
        On Error Resume Next
        ' mmzqyf starts as True on every call; MSBEL and newdk stop when it is False after this
        ' call.
        mmzqyf = True
        sk = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("密码").InnerText
        ' With a password, YZMM is set from Lglp of the stored text and Dialogmm is shown modally.
        ' Without one, SoKEY becomes key2. SoKEY is the key that xmqd and jcdj pass to Lglp for
        ' their rows, and this branch is the only place in this class that sets it.
        If sk <> "" Then
            YZMM = Lglp(sk, mGetString_mStrsmmmm()) '密码
            Dialogmm.ShowDialog()
        Else
            SoKEY = key2
        End If
        ' The text of 工作类型 names the section to use; for example, if it holds 一般模式, nd is the
        ' root's 一般模式 child.
        nd = xmldoc.DocumentElement.SelectSingleNode(xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("工作类型").InnerText)
        RJDQ = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("Area").Value '取地区
        ' Columns 46 and 47 of the bill grid are shown only for the area 诸暨.
        If RJDQ = "诸暨" Then
            FXMQD.GridM.Column(46).Visible = True
            FXMQD.GridM.Column(47).Visible = True
        Else
            FXMQD.GridM.Column(46).Visible = False
            FXMQD.GridM.Column(47).Visible = False
        End If
        DFA = ""


        DFA = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("DBD").Value
        ZT_AreaID = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("AreaID").Value
        ZT_PType = CInt(xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("PType").Value)
        ZT_PGuid = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("PGuid").Value
        ZT_ZBVersion = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("ZBVersion").Value
        Mod_QDMS = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("QDMS").Value
        GSLB = CShort(xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").Attributes("GSLB").Value)

        Dim myxmlNode As XmlNode = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本")
        Dim ver1 As Short = 0
        ' ver1 starts at 0, so a missing NEW attribute leaves CheckBox15 enabled; only the value 1
        ' disables it.
        ver1 = CShort(myxmlNode.Attributes("NEW").Value)
        If ver1 = 1 Then
            FrmMAIN.CheckBox15.Enabled = False
        Else
            FrmMAIN.CheckBox15.Enabled = True
        End If

        ' IniplugConfige runs for every project type except 1.
        If ZT_PType <> 1 Then
            IniplugConfige()
        End If
        ' Column 48 is shown only for area ID 57. It is editable for type 2 and locked for type 3;
        ' for type 1 its lock state is left as it was.
        If ZT_AreaID = "57" Then
            FXMQD.GridM.Column(48).Visible = True
            If ZT_PType = 2 Then
                FXMQD.GridM.Column(48).Locked = False
            ElseIf ZT_PType = 3 Then
                FXMQD.GridM.Column(48).Locked = True
            End If
        Else
            FXMQD.GridM.Column(48).Visible = False
        End If
        UpdateZTMenuItem()
        SetProjectTypeHind()
    End Sub
    ''' <summary>
    ''' Loads 软件设置 into the UI and globals: the 软件参数 fields into RJCSGRID and the mode globals, then
    ''' the column display flags, the other option check boxes, the 定额库排序 list and the 单元格锁定 list.
    ''' Values are indexed by position in each "|" string, so the stored field order must match
    ''' these indexes. Under On Error Resume Next, a string with too few fields leaves the controls
    ''' for the missing positions unchanged.
    ''' </summary>
    Sub rjsz()
        On Error Resume Next
        ' The 软件参数 text goes through Lglp with the mGetString_SAVE() key before it is split.
        xta = Module3.Lglp(nd.SelectSingleNode("软件设置").SelectSingleNode("软件参数").InnerText, mGetString_SAVE()).Split("|")

        ' Row i of column 2 gets field i-1, so field 9 lands in row 10, the row flk uses for the
        ' fee table folder.
        For i = 1 To (FrmMAIN.RJCSGRID.Rows - 1)
            FrmMAIN.RJCSGRID.Cell(i, 2).Text = xta(i - 1)
        Next
        ' Row 12 is then overwritten with the area read by wjset, whatever field 11 held.
        FrmMAIN.RJCSGRID.Cell(12, 2).Text = RJDQ
        ' bbzhlx is 0 only when field 0 is exactly "229".
        If FrmMAIN.RJCSGRID.Cell(1, 2).Text = "229" Then bbzhlx = 0 Else bbzhlx = 1
        ' Fields 1 to 4 become JG, XTGZMS, GCBBH and WJBB. CShort throws on non-numeric text; that
        ' error is skipped and the global keeps its earlier value.
        JG = CShort(xta(1))
        XTGZMS = CShort(xta(2))
        GCBBH = CShort(xta(3))
        WJBB = CShort(xta(4))

        ' An empty field 5 gives GSYS 0, and the grid shows 0. Otherwise Val takes the leading
        ' number, so "1" gives 1 and text with no leading number gives 0.
        If xta(5) = "" Then
            GSYS = 0
            FrmMAIN.RJCSGRID.Cell(6, 2).Text = 0

        Else
            GSYS = Val(xta(5))
        End If

        ' Nine flags for CheckedListBox1 items 0 to 8. A shorter string, such as the six fields
        ' sjbb writes, leaves items 6 to 8 as they were, because the failing calls are skipped.
        xta = nd.SelectSingleNode("软件设置").SelectSingleNode("列显示设置").InnerText.Split("|")

        Dim mySHOW As CheckedListBox = FrmMAIN.CheckedListBox1
        For i = 0 To 8
            mySHOW.SetItemChecked(i, CBool(xta(i)))
        Next
        ' Item 1 drives both columns 16 and 18, and item 8 drives columns 43 and 44.
        FXMQD.GridM.Column(7).Visible = mySHOW.GetItemChecked(0)
        FXMQD.GridM.Column(16).Visible = mySHOW.GetItemChecked(1)
        FXMQD.GridM.Column(18).Visible = mySHOW.GetItemChecked(1)
        FXMQD.GridM.Column(19).Visible = mySHOW.GetItemChecked(2)
        FXMQD.GridM.Column(20).Visible = mySHOW.GetItemChecked(3)
        FXMQD.GridM.Column(21).Visible = mySHOW.GetItemChecked(4)
        FXMQD.GridM.Column(23).Visible = mySHOW.GetItemChecked(5)
        FXMQD.GridM.Column(24).Visible = mySHOW.GetItemChecked(6)
        FXMQD.GridM.Column(42).Visible = mySHOW.GetItemChecked(7)
        FXMQD.GridM.Column(43).Visible = mySHOW.GetItemChecked(8)
        FXMQD.GridM.Column(44).Visible = mySHOW.GetItemChecked(8)
        ' Multiplying Booleans uses True = -1, so True times True gives 1, which reads back as
        ' True, and any False gives 0. Column 45 is therefore shown only when items 8 and 1 are
        ' both checked.
        FXMQD.GridM.Column(45).Visible = mySHOW.GetItemChecked(8) * mySHOW.GetItemChecked(1) '造价等级
        mySHOW = Nothing

        ' Positions 2, 10 and 11 of 其他设置 are not read. Field 19 sets both CheckBox9 and fmqy, and
        ' field 23 sets both CheckBox14 and TYXS_CL_YN.
        xta = nd.SelectSingleNode("软件设置").SelectSingleNode("其他设置").InnerText.Split("|")
        With FrmMAIN
            .CheckBox2.Checked = CBool(xta(0))
            .CheckBox12.Checked = CBool(xta(1))
            .CheckBox16.Checked = CBool(xta(3))
            .CheckBox18.Checked = CBool(xta(4))
            .CheckBox19.Checked = CBool(xta(5))
            .CheckBox20.Checked = CBool(xta(6))
            .CheckBox21.Checked = CBool(xta(7))
            .CheckBox1.Checked = CBool(xta(8))
            .ComboBox1.Text = xta(9)
            .CheckBox4.Checked = CBool(xta(12))
            .CheckBox5.Checked = CBool(xta(13))
            .CheckBox6.Checked = CBool(xta(14))
            .CheckBox7.Checked = CBool(xta(15))
            .CheckBox8.Checked = CBool(xta(16))
            .ComboBox3.Text = xta(17)
            .CheckBox3.Checked = CBool(xta(18))

            .CheckBox9.Checked = CBool(xta(19))
            fmqy = CBool(xta(19))
            .CheckBox10.Checked = CBool(xta(20))
            ' Only type 1 takes CheckBox11 from the file; checking it enables TextBox3, while an
            ' unchecked box leaves TextBox3's state alone. Other types force CheckBox11 off and
            ' set TextBox3 to "1" and disabled. gcsz runs later and writes field 3 of 下浮设置 into
            ' TextBox3, replacing that "1".
            If ZT_PType = 1 Then
                .CheckBox11.Checked = CBool(xta(21))
                If .CheckBox11.Checked = True Then .TextBox3.Enabled = True
            Else
                .CheckBox11.Checked = False
                .CheckBox11.Enabled = False
                .TextBox3.Text = "1"
                .TextBox3.Enabled = False
            End If
            .CheckBox13.Checked = CBool(xta(22))
            .CheckBox14.Checked = CBool(xta(23))
            .CheckBox15.Checked = CBool(xta(24))
            TYXS_CL_YN = CBool(xta(23))

        End With

        ' dekpx keeps this list because xta is replaced by the 单元格锁定 split below, and F_TQDE's
        ' combo box is filled from it after the form is disposed.
        xta = nd.SelectSingleNode("软件设置").SelectSingleNode("定额库排序").InnerText.Split("|")
        Dim dekpx() As String = xta

        With FrmMAIN.Grid3
            ' Setting Rows to 1 keeps only the header row, so each AddItem appends one entry per
            ' row in stored order.
            .Rows = 1
            For i = 0 To xta.Length - 1
                .AddItem(xta(i), True)
            Next
        End With
        ' The 单元格锁定 entries go to Grid5; lockcell reads them after the bill grid has been filled.
        xta = nd.SelectSingleNode("软件设置").SelectSingleNode("单元格锁定").InnerText.Split("|")

        With FrmMAIN.Grid5
            .Rows = 1
            For i = 0 To xta.Length - 1
                .AddItem(xta(i), True)
            Next
        End With

        ' F_TQDE lays out its fee rows (Grid2) for the 工作模式 it is made in: made again for this project's.
        F_TQDE.Dispose()
        ' The combo box lists the same entries in the same order as Grid3, which lets MSBEL
        ' preselect Grid3's first entry.
        With F_TQDE.ComboBox1
            .Items.Clear()
            For i = 0 To dekpx.Length - 1
                .Items.Add(dekpx(i))
            Next
        End With
    End Sub
    ''' <summary>
    ''' Loads 工程设置 into the UI and globals. This covers the project attributes in Grid8, row locks
    ''' and the HBRG and HBJX factors that depend on work mode, and the discount and decimal
    ''' settings. It also loads the material option, the work note, the tax rule and, for type 3,
    ''' the bid parameters. It reads XTGZMS and ZT_PType, so it must run after rjsz and wjset.
    ''' </summary>
    Sub gcsz()
        On Error Resume Next
        Dim ss As String, haha As Integer
        xta = nd.SelectSingleNode("工程设置").SelectSingleNode("属性设置").InnerText.Split("|")

        With FrmMAIN.Grid8
            ' Attribute field k goes to row k+3, and the loop ends after the last field; for
            ' example, five fields fill rows 3 to 7 even when the grid has more rows.
            For i = 3 To (.Rows - 1)
                If i > xta.Length + 2 Then Exit For
                .Cell(i, 2).Text = xta(i - 3)
            Next
        End With

        '将没锁定的解锁 
        Select Case XTGZMS
            ' Mode 1 locks the GCHB and GZQS rows, and modes 2 and 5 unlock them. A row number of
            ' -1 from GetPRowbyCode skips that row, and other modes change neither row.
            Case 1
                haha = GetPRowbyCode("GCHB")
                If haha > -1 Then
                    FrmMAIN.Grid8.Row(haha).Locked = True
                End If
                haha = GetPRowbyCode("GZQS")
                If haha > -1 Then
                    FrmMAIN.Grid8.Row(haha).Locked = True
                End If
            Case 2, 5
                haha = GetPRowbyCode("GCHB")
                If haha > -1 Then
                    FrmMAIN.Grid8.Row(haha).Locked = False
                End If
                haha = GetPRowbyCode("GZQS")
                If haha > -1 Then
                    FrmMAIN.Grid8.Row(haha).Locked = False
                End If

        End Select

        ' Both factors start at 1, so any mode or text not listed below keeps 1 and 1.
        HBRG = 1
        HBJX = 1
        ' Field 7, shown in row 10 of Grid8, holds the band text compared below.
        ss = xta(7).Trim

        Select Case XTGZMS
            Case 2  '采用经济开发区文件
                ' The mode 2 bands raise the two factors in steps; for example, "3000-3500" gives
                ' HBRG 1.2 and HBJX 1.45. Text matching no band keeps 1 and 1.
                If ss = "2000及以下" Then
                    HBRG = 1
                    HBJX = 1
                ElseIf ss = "2000-2500" Then
                    HBRG = 1.1
                    HBJX = 1.25
                ElseIf ss = "2500-3000" Then
                    HBRG = 1.15
                    HBJX = 1.35
                ElseIf ss = "3000-3500" Then
                    HBRG = 1.2
                    HBJX = 1.45
                ElseIf ss = "3500-4000" Then
                    HBRG = 1.25
                    HBJX = 1.55
                ElseIf ss = "4000-4500" Then
                    HBRG = 1.3
                    HBJX = 1.65
                ElseIf ss = "4500-5000" Then
                    HBRG = 1.35
                    HBJX = 1.75
                End If


            Case 5 '采用浙江省定额
                ' Mode 5 has only two outcomes: "2000及以下" keeps 1 and 1, and any other text, even
                ' one outside the mode 2 bands, gives 1.1 and 1.25.
                If ss = "2000及以下" Then
                    HBRG = 1
                    HBJX = 1
                Else
                    HBRG = 1.1
                    HBJX = 1.25
                End If
        End Select



        xta = nd.SelectSingleNode("工程设置").SelectSingleNode("下浮设置").InnerText.Split("|")
        With FrmMAIN
            .TextBox19.Text = xta(0)
            .TextBox20.Text = xta(1)
            .TextBox21.Text = xta(2)
            .TextBox3.Text = xta(3)
            ' DJYHXS takes the leading number of field 3 through Val, so "0.95" gives 0.95 and an
            ' empty field gives 0.
            DJYHXS = Val(xta(3))
        End With

        xta = nd.SelectSingleNode("工程设置").SelectSingleNode("小数点位设置").InnerText.Split("|")

        With FrmMAIN
            .DomainUpDown1.Text = xta(0)
            .DomainUpDown4.Text = xta(1)
            .DomainUpDown5.Text = xta(2)
            .DomainUpDown6.Text = xta(3)
        End With

        ' DomainUpDown4 and DomainUpDown5 are disabled for types 2 and 3; this method does not
        ' enable them again for type 1.
        If ZT_PType = "2" Or ZT_PType = "3" Then
            FrmMAIN.DomainUpDown4.Enabled = False
            FrmMAIN.DomainUpDown5.Enabled = False
        End If

        xta = nd.SelectSingleNode("工程设置").SelectSingleNode("其他设置").InnerText.Split("|")
        FCLK.CheckBox11.Enabled = True
        ' Field 0 is converted implicitly from text to Boolean, and text that does not convert
        ' throws and is skipped under On Error Resume Next.
        FCLK.CheckBox11.Checked = xta(0)
        FCLK.TextBox13.Text = xta(1)
        If CBool(xta(0)) = True Then
            FCLK.GroupBox18.Visible = True
        Else
            FCLK.GroupBox18.Visible = False

        End If
        LockProjectInfo()
        ' The note text passes through Lglp with a fixed key. For files upgraded from versions 232
        ' and 233, sjbb233up is what creates this element.
        FrmMAIN.TextBox1.Text = Lglp(nd.SelectSingleNode("工程设置").SelectSingleNode("工作笔记").InnerText, "123asd99")
        ' clk reads the tax rule chosen here and runs FCLK.hsj when it is 营业税.
        FrmMAIN.ComboBox2.Text = nd.SelectSingleNode("工程设置").SelectSingleNode("计税规则").InnerText
        ' A LOCK attribute of "1" freezes the tax rule; any other value leaves it editable.
        If nd.SelectSingleNode("工程设置").SelectSingleNode("计税规则").Attributes("LOCK").Value = "1" Then
            FrmMAIN.ComboBox2.Enabled = False
        Else
            FrmMAIN.ComboBox2.Enabled = True
        End If
        ' For type 3, the 招标参数 children R1 to Rn fill column 3 of the bid grid. A value holding
        ' "|" is split, with the first part in column 3 and the second in column 4; for example,
        ' "10|天" gives 10 and 天, and any further parts are dropped. The grid is then locked as a
        ' whole.
        If ZT_PType = 3 Then
            With FrmMAIN.GridZB
                .AutoRedraw = False
                For i = 1 To nd.SelectSingleNode("工程设置").SelectSingleNode("招标参数").ChildNodes.Count
                    ss = nd.SelectSingleNode("工程设置").SelectSingleNode("招标参数").SelectSingleNode("R" & i).InnerText.ToString()
                    ' InStr returns the position of "|", and any non-zero position counts as True.
                    If InStr(1, ss, "|") Then
                        .Cell(i, 3).Text = (nd.SelectSingleNode("工程设置").SelectSingleNode("招标参数").SelectSingleNode("R" & i).InnerText.ToString().Split("|").GetValue(0))
                        .Cell(i, 4).Text = (nd.SelectSingleNode("工程设置").SelectSingleNode("招标参数").SelectSingleNode("R" & i).InnerText.ToString().Split("|").GetValue(1))
                    Else
                        .Cell(i, 3).Text = nd.SelectSingleNode("工程设置").SelectSingleNode("招标参数").SelectSingleNode("R" & i).InnerText.ToString()
                    End If
                Next
                .Locked = True
                .AutoRedraw = True
                .Refresh()
            End With
            ' 招标说明 goes through Lglp with the same fixed key as the work note.
            FrmMAIN.RichTextBoxPrintCtrl1.Text = Lglp(nd.SelectSingleNode("工程设置").SelectSingleNode("招标说明").InnerText, "123asd99")


        End If

    End Sub
    ''' <summary>
    ''' Loads 费率库. It sets the fee option check boxes and text boxes, then fills the fee table grid
    ''' BG_FL from a template file plus the stored rows, hidden columns and row 1 texts. It then
    ''' sets the enable chain of the fee panel and F_TQDE's fee list. Last, it rebuilds the fee
    ''' summary grids through Setdbfl, which reads the FFLK values set here.
    ''' </summary>
    Sub flk()
        On Error Resume Next
        Dim kk() As String
        xta = nd.SelectSingleNode("费率库").SelectSingleNode("费率设置").InnerText.Split("|")
        With FFLK
            .CheckBox1.Checked = CBool(xta(0))
            .CheckBox5.Checked = CBool(xta(1))
            .CheckBox8.Checked = CBool(xta(2))
            .CheckBox6.Checked = CBool(xta(3))
            .CheckBox9.Checked = CBool(xta(4))
            .TextBox4.Text = xta(5)
            .TextBox3.Text = xta(6)
            .TextBox11.Text = xta(7)
            .TextBox1.Text = xta(8)
            .TextBox2.Text = xta(9)
            .TextBox5.Text = xta(10)
            ' An empty file field falls back to \费率表.flx.
            If xta(10) = "" Then
                .TextBox5.Text = "\费率表.flx"
            End If

        End With

        With FFLK.BG_FL '费率表
            ' The template path joins the program folder, FLEXGRID, the folder text in RJCSGRID
            ' row 10 (field 9 of 软件参数, set by rjsz) and TextBox5. TextBox5 therefore has to begin
            ' with a backslash, as the default does.
            .OpenFile(Application.StartupPath & "\" & "FLEXGRID\" & FrmMAIN.RJCSGRID.Cell(10, 2).Text & FFLK.TextBox5.Text)
            .SelectionBorderColor = Color.Indigo
            .BackColorFixedSel = Color.LightBlue

            ' Row 0 is hidden, and Rows = 3 keeps rows 1 and 2 from the template. Stored rows are
            ' appended after them without going through Lglp.
            .Row(0).Visible = False
            .Rows = 3
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = 2
            End If
            .AutoRedraw = False
            For i = 1 To nd.SelectSingleNode("费率库").SelectSingleNode("费率数据").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("费率库").SelectSingleNode("费率数据").ChildNodes(i - 1).InnerText.ToString()
                .AddItem(Replace(ZJSJ, "|", vbTab), False)
            Next

            ' Field 8 lists the columns to hide, comma-separated; for example, "3,5" hides columns
            ' 3 and 5.
            If xta(8) <> "" Then '隐藏列
                kk = xta(8).Split(",")
                For i = 0 To kk.Length - 1
                    .Column(CInt(kk(i))).Visible = False
                Next

            End If
            ' Field 9 holds column and text pairs written into row 1; for example, "4,基数,6,合计"
            ' sets column 4 to 基数 and column 6 to 合计. The loop bound is the item count halved
            ' minus one, so an odd last item without a partner is not used: five items give only
            ' the pairs 0-1 and 2-3.
            If xta(9) <> "" Then  '锁定单元格
                kk = xta(9).Split(",")
                For i = 0 To (kk.Length / 2 - 1)
                    .Cell(1, CInt(kk(i * 2))).Text = kk(i * 2 + 1)
                    .Cell(1, CInt(kk(i * 2))).WrapText = True '长文本自动换行 
                Next

            End If

            .AutoRedraw = True
            .Refresh()
        End With


        '设置一般费率的完整形态 
        With FFLK
            '控制一般费率面板 
            If .CheckBox1.Checked = False Then

                .TextBox4.Enabled = False
                .CheckBox5.Enabled = False

            Else
                .TextBox4.Enabled = True
                .CheckBox5.Enabled = True
            End If

            ' Each level's Checked value decides the next level's enabled state, even when the
            ' level above has disabled that check box.
            If .CheckBox5.Checked = False Then
                .CheckBox8.Enabled = False
                .TextBox3.Enabled = False
                .CheckBox6.Enabled = False

            Else

                .CheckBox8.Enabled = True
                .TextBox3.Enabled = True
                .CheckBox6.Enabled = True
            End If

            If .CheckBox6.Checked = False Then
                .CheckBox9.Enabled = False
                .TextBox11.Enabled = False

            Else

                .CheckBox9.Enabled = True
                .TextBox11.Enabled = True
            End If

        End With

        ' The list takes column 1 of every BG_FL row starting at row 0, so the hidden header row's
        ' text is the first item.
        With F_TQDE.ComboBox4
            .Items.Clear()
            For i = 0 To (FFLK.BG_FL.Rows - 1)
                .Items.Add(FFLK.BG_FL.Cell(i, 1).Text)
            Next
        End With

        Setdbfl()
    End Sub

    ''' <summary>
    ''' Rebuilds the fee summary in FXMQD.Grid3 and FJCDJ.Grid3 with the same layout, so the two
    ''' blocks must be kept in step. Modes 1 to 5 use rows 1 to 12, as KZJ.dibugrid1 lays them out
    ''' and the analysis writes them. Any other mode leaves both grids as they are.
    ''' </summary>
    Sub Setdbfl()
        '设置表格信息 
        Select Case XTGZMS
            Case 1, 3, 4
                With FXMQD.Grid3
                    .AutoRedraw = False
                    .Rows = 1 : .Cols = 7 : .Rows = 13
                    .Cell(0, 1).Text = "序号"
                    .Cell(0, 2).Text = "项目名称" : .Cell(0, 3).Text = "单位"
                    .Cell(0, 4).Text = "费率" : .Cell(0, 5).Text = "取费基数"
                    .Cell(0, 6).Text = "合计" : .Cell(1, 2).Text = "直接工程费小计"

                    ' Mode 4 writes no name into row 2.
                    If XTGZMS = 1 Then
                        .Cell(2, 2).Text = "措施费"
                    ElseIf XTGZMS = 3 Then
                        .Cell(2, 2).Text = "其他直接费"
                    End If
                    .Cell(3, 2).Text = "间接费" : .Cell(4, 2).Text = "利润"
                    .Cell(5, 2).Text = "人工补差" : .Cell(6, 2).Text = "材料补差" : .Cell(7, 2).Text = "税金"
                    ' In the 单价 row, the base cell in column 5 is locked and aligned.
                    .Cell(12, 5).Locked = True
                    .Cell(12, 5).Alignment = 10
                    If FFLK.CheckBox1.Checked = True Then
                        .Cell(8, 2).Text = FFLK.TextBox4.Text
                    Else
                        .Cell(8, 2).Text = "自定义费率1"
                    End If
                    If FFLK.CheckBox5.Checked = True Then
                        .Cell(9, 2).Text = FFLK.TextBox3.Text

                    Else
                        .Cell(9, 2).Text = "自定义费率2"
                    End If
                    If FFLK.CheckBox6.Checked = True Then
                        .Cell(10, 2).Text = FFLK.TextBox11.Text
                    Else
                        .Cell(10, 2).Text = "自定义费率3"
                    End If
                    .Cell(11, 2).Text = "合计" : .Cell(12, 2).Text = "单价"


                    ' Rows 5 and 6 get no cell type, value or lock here.
                    .Cell(2, 3).CellType = 2 : .Cell(3, 3).CellType = 2
                    .Cell(4, 3).CellType = 2 : .Cell(7, 3).CellType = 2
                    .Cell(8, 3).CellType = 2 : .Cell(9, 3).CellType = 2
                    .Cell(10, 3).CellType = 2
                    .Cell(2, 3).Text = 1 : .Cell(3, 3).Text = 1
                    .Cell(4, 3).Text = 1 : .Cell(7, 3).Text = 1
                    .Cell(8, 3).Text = 1 : .Cell(9, 3).Text = 1
                    .Cell(10, 3).Text = 1
                    .Cell(2, 4).Locked = True
                    .Cell(3, 4).Locked = True
                    .Cell(4, 4).Locked = True : .Cell(7, 4).Locked = True
                    .Cell(8, 4).Locked = True : .Cell(9, 4).Locked = True
                    .Cell(10, 4).Locked = True
                    .Column(1).Alignment = 10
                    .AutoRedraw = True
                    .Refresh()
                End With
                With FJCDJ.Grid3
                    .AutoRedraw = False
                    .Rows = 1 : .Cols = 7 : .Rows = 13
                    .Cell(0, 1).Text = "序号"
                    .Cell(0, 2).Text = "项目名称" : .Cell(0, 3).Text = "单位"
                    .Cell(0, 4).Text = "费率" : .Cell(0, 5).Text = "取费基数"
                    .Cell(0, 6).Text = "合计" : .Cell(1, 2).Text = "直接工程费小计"


                    If XTGZMS = 1 Then
                        .Cell(2, 2).Text = "措施费"
                    ElseIf XTGZMS = 3 Then
                        .Cell(2, 2).Text = "其他直接费"
                    End If
                    .Cell(3, 2).Text = "间接费" : .Cell(4, 2).Text = "利润"
                    .Cell(5, 2).Text = "人工补差" : .Cell(6, 2).Text = "材料补差" : .Cell(7, 2).Text = "税金"
                    .Cell(12, 5).Locked = True : .Cell(12, 5).Alignment = 10
                    If FFLK.CheckBox1.Checked = True Then
                        .Cell(8, 2).Text = FFLK.TextBox4.Text
                    Else
                        .Cell(8, 2).Text = "自定义费率1"
                    End If
                    If FFLK.CheckBox5.Checked = True Then
                        .Cell(9, 2).Text = FFLK.TextBox3.Text

                    Else
                        .Cell(9, 2).Text = "自定义费率2"
                    End If
                    If FFLK.CheckBox6.Checked = True Then
                        .Cell(10, 2).Text = FFLK.TextBox11.Text
                    Else
                        .Cell(10, 2).Text = "自定义费率3"
                    End If
                    .Cell(11, 2).Text = "合计"
                    .Cell(12, 2).Text = "单价"


                    .Cell(2, 3).CellType = 2
                    .Cell(3, 3).CellType = 2 : .Cell(4, 3).CellType = 2
                    .Cell(7, 3).CellType = 2 : .Cell(8, 3).CellType = 2
                    .Cell(9, 3).CellType = 2 : .Cell(10, 3).CellType = 2
                    .Cell(2, 3).Text = 1 : .Cell(3, 3).Text = 1
                    .Cell(4, 3).Text = 1 : .Cell(7, 3).Text = 1
                    .Cell(8, 3).Text = 1 : .Cell(9, 3).Text = 1
                    .Cell(10, 3).Text = 1 : .Cell(2, 4).Locked = True
                    .Cell(3, 4).Locked = True : .Cell(4, 4).Locked = True
                    .Cell(7, 4).Locked = True : .Cell(8, 4).Locked = True
                    .Cell(9, 4).Locked = True : .Cell(10, 4).Locked = True
                    .Column(1).Alignment = 10
                    .AutoRedraw = True : .Refresh()

                End With
            ' Modes 2 and 5 name rows 1 to 7 as unit cost items. Rows 2 to 5 and 7 to 10 get cell
            ' type 2 with value 1, and column 4 is locked on rows 2 to 5 and 8 to 10 but not on
            ' row 7. Row 6 gets neither. The column 1 alignment and the row 12 lock used by modes
            ' 1, 3 and 4 are not applied.
            Case 2, 5
                With FXMQD.Grid3
                    .AutoRedraw = False
                    .Rows = 1 : .Cols = 7 : .Rows = 13

                    .Cell(0, 1).Text = "序号" : .Cell(0, 2).Text = "项目名称"
                    .Cell(0, 3).Text = "单位" : .Cell(0, 4).Text = "费率"
                    .Cell(0, 5).Text = "基数" : .Cell(0, 6).Text = "合计"
                    .Cell(1, 2).Text = "单位基本直接费小计" : .Cell(2, 2).Text = "单位其它直接费"
                    .Cell(3, 2).Text = "单位现场经费" : .Cell(4, 2).Text = "单位间接费"
                    .Cell(5, 2).Text = "单位利润" : .Cell(6, 2).Text = "单位补差"
                    .Cell(7, 2).Text = "单位税金"
                    If FFLK.CheckBox1.Checked = True Then
                        .Cell(8, 2).Text = FFLK.TextBox4.Text

                    Else
                        .Cell(8, 2).Text = "自定义费率1"
                    End If
                    If FFLK.CheckBox5.Checked = True Then
                        .Cell(9, 2).Text = FFLK.TextBox3.Text
                    Else
                        .Cell(9, 2).Text = "自定义费率2"
                    End If
                    If FFLK.CheckBox6.Checked = True Then
                        .Cell(10, 2).Text = FFLK.TextBox11.Text
                    Else
                        .Cell(10, 2).Text = "自定义费率3"
                    End If


                    .Cell(2, 3).CellType = 2 : .Cell(3, 3).CellType = 2
                    .Cell(4, 3).CellType = 2 : .Cell(5, 3).CellType = 2
                    .Cell(7, 3).CellType = 2 : .Cell(8, 3).CellType = 2
                    .Cell(9, 3).CellType = 2
                    .Cell(10, 3).CellType = 2
                    .Cell(2, 3).Text = 1 : .Cell(3, 3).Text = 1
                    .Cell(4, 3).Text = 1 : .Cell(5, 3).Text = 1
                    .Cell(7, 3).Text = 1
                    .Cell(8, 3).Text = 1 : .Cell(9, 3).Text = 1
                    .Cell(10, 3).Text = 1
                    .Cell(2, 4).Locked = True
                    .Cell(3, 4).Locked = True
                    .Cell(4, 4).Locked = True : .Cell(5, 4).Locked = True
                    .Cell(8, 4).Locked = True : .Cell(9, 4).Locked = True
                    .Cell(10, 4).Locked = True
                    .Cell(11, 2).Text = "合计" : .Cell(12, 2).Text = "单价"
                    .AutoRedraw = True : .Refresh()

                End With
                With FJCDJ.Grid3
                    .AutoRedraw = False
                    .Rows = 1 : .Rows = 13
                    .Cols = 7
                    .Cell(0, 1).Text = "序号"
                    .Cell(0, 2).Text = "项目名称" : .Cell(0, 3).Text = "单位"
                    .Cell(0, 4).Text = "费率" : .Cell(0, 5).Text = "基数"
                    .Cell(0, 6).Text = "合计"
                    .Cell(1, 2).Text = "单位基本直接费小计" : .Cell(2, 2).Text = "单位其它直接费"
                    .Cell(3, 2).Text = "单位现场经费" : .Cell(4, 2).Text = "单位间接费"
                    .Cell(5, 2).Text = "单位利润" : .Cell(6, 2).Text = "单位补差"
                    .Cell(7, 2).Text = "单位税金"
                    If FFLK.CheckBox1.Checked = True Then
                        .Cell(8, 2).Text = FFLK.TextBox4.Text

                    Else
                        .Cell(8, 2).Text = "自定义费率1"
                    End If
                    If FFLK.CheckBox5.Checked = True Then
                        .Cell(9, 2).Text = FFLK.TextBox3.Text
                    Else
                        .Cell(9, 2).Text = "自定义费率2"
                    End If
                    If FFLK.CheckBox6.Checked = True Then
                        .Cell(10, 2).Text = FFLK.TextBox11.Text
                    Else
                        .Cell(10, 2).Text = "自定义费率3"
                    End If
                    .Cell(2, 3).CellType = 2 : .Cell(3, 3).CellType = 2
                    .Cell(4, 3).CellType = 2 : .Cell(5, 3).CellType = 2
                    .Cell(7, 3).CellType = 2 : .Cell(8, 3).CellType = 2
                    .Cell(9, 3).CellType = 2
                    .Cell(10, 3).CellType = 2
                    .Cell(2, 3).Text = 1 : .Cell(3, 3).Text = 1
                    .Cell(4, 3).Text = 1 : .Cell(5, 3).Text = 1
                    .Cell(7, 3).Text = 1
                    .Cell(8, 3).Text = 1 : .Cell(9, 3).Text = 1
                    .Cell(10, 3).Text = 1
                    .Cell(2, 4).Locked = True
                    .Cell(3, 4).Locked = True
                    .Cell(4, 4).Locked = True : .Cell(5, 4).Locked = True
                    .Cell(8, 4).Locked = True : .Cell(9, 4).Locked = True
                    .Cell(10, 4).Locked = True
                    .Cell(11, 2).Text = "合计" : .Cell(12, 2).Text = "单价"
                    .AutoRedraw = True : .Refresh()

                End With


        End Select

    End Sub

    ''' <summary>
    ''' Loads 价格库/材料库 into FCLK.GRID1. Rows are read by name R1 to Rn, where n is the child count,
    ''' and each row passes through Lglp with the mGetString_SAVE() key. Layout 0 stages the rows in
    ''' FCLK.Grid0 with 15 columns, inserts one column at 3, copies every cell to GRID1 and empties
    ''' Grid0 again. Layout 1 loads GRID1 directly.
    ''' </summary>
    Sub clk(ByVal kk As Short)
        On Error Resume Next
        Select Case kk
            Case 0
                With FCLK.Grid0
                    .AutoRedraw = False
                    .Refresh() : .Rows = 1 : .Cols = 15
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("材料库").ChildNodes.Count
                        ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).InnerText.ToString()
                        .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
                    Next
                    ' The inserted column shifts stored columns 3 onward one place to the right,
                    ' so in layout 0 a row's third field ends up in column 4 of GRID1.
                    .InsertCol(3, 1)
                    FCLK.GRID1.Rows = .Rows
                    For i = 1 To (.Rows - 1)
                        For j = 1 To (.Cols - 1)
                            FCLK.GRID1.Cell(i, j).Text = .Cell(i, j).Text
                        Next
                    Next
                    ' Grid0 serves only as a staging grid and is cut back to its header after the
                    ' copy; jxk and hntk stage in it next.
                    .Rows = 1
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case 1
                With FCLK.GRID1
                    .AutoRedraw = False
                    .Refresh() : .Rows = 1
                    ' Row i is the i-th row added because Rows was set to 1 first, and the per-row
                    ' cell writes below depend on that.
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("材料库").ChildNodes.Count
                        ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).InnerText.ToString()
                        .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
                        ' Code C0106 always gets its unit set to kg.
                        If .Cell(i, 1).Text = "C0106" Then .Cell(i, 4).Text = "kg"
                        ' The YDJ attribute is kept in the Tag of column 8.
                        .Cell(i, 8).Tag = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).Attributes("YDJ").Value
                        ' For type 3, a row with text in column 21 is locked.
                        If FCLK.GRID1.Cell(i, 21).Text <> "" And ZT_PType = 3 Then
                            FCLK.GRID1.Row(i).Locked = True
                        End If

                    Next
                    ' The tax rule set by gcsz is read here, and 营业税 runs FCLK.hsj once after all
                    ' rows are in.
                    If FrmMAIN.ComboBox2.Text = "营业税" Then FCLK.hsj()
                    .AutoRedraw = True : .Refresh()
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Loads 价格库/机械库 into FJXK.GRID1, reading children by position. It has no error handler, so an
    ''' error ends it, and newdk's On Error Resume Next carries on with hntk. Layout 0 stages the
    ''' rows in FCLK.Grid0 with 13 columns, inserts one column at 3, copies all cells, then clears
    ''' column 11 on every row. Layout 1 loads the rows directly. fj and shuijia later read column
    ''' 14 of this grid.
    ''' </summary>
    Sub jxk(ByVal kk As Short)
        Select Case kk
            Case 0
                With FCLK.Grid0
                    .AutoRedraw = False
                    .Refresh()
                    .Rows = 1 : .Cols = 13
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("机械库").ChildNodes.Count
                        ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("机械库").ChildNodes(i - 1).InnerText.ToString()
                        .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
                    Next
                    .InsertCol(3, 1)
                End With
                With FJXK.GRID1
                    .Rows = FCLK.Grid0.Rows
                    For i = 1 To (FCLK.Grid0.Rows - 1)
                        For j = 1 To (FCLK.Grid0.Cols - 1)
                            .Cell(i, j).Text = FCLK.Grid0.Cell(i, j).Text
                        Next
                    Next
                    For i = 1 To (.Rows - 1)
                        .Cell(i, 11).Text = ""
                    Next
                    FCLK.Grid0.Rows = 1
                    FCLK.Grid0.AutoRedraw = True : FCLK.Grid0.Refresh()

                End With
            Case 1
                With FJXK.GRID1
                    .AutoRedraw = False
                    .Refresh() : .Rows = 1
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("机械库").ChildNodes.Count
                        ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("机械库").ChildNodes(i - 1).InnerText.ToString()
                        .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
                    Next
                    .AutoRedraw = True : .Refresh()

                End With


        End Select
    End Sub
    ''' <summary>
    ''' Loads 价格库/混凝土库 into FHNTK.BG_HNT, then fills the material picker of BG_HNT_SJBJ from
    ''' FCLK.GRID1, so clk must have run first. Like jxk, it has no error handler of its own.
    ''' </summary>
    Sub hntk(ByVal kk As Short)
        '混凝土库
        Select Case kk
            Case 0
                With FCLK.Grid0
                    .AutoRedraw = False
                    .Refresh()
                    .Rows = 1 : .Cols = 11
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").ChildNodes.Count
                        ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").SelectSingleNode("R" & i).InnerText.ToString()
                        .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
                    Next
                    ' Layout 0 inserts one column at 2 and then three at 4, so stored columns move
                    ' right, and only columns 1 to 12 are copied.
                    .InsertCol(2, 1)
                    .InsertCol(4, 3)
                End With
                With FHNTK.BG_HNT
                    .Rows = FCLK.Grid0.Rows
                    For i = 1 To (FCLK.Grid0.Rows - 1)
                        For j = 1 To 12
                            .Cell(i, j).Text = FCLK.Grid0.Cell(i, j).Text
                        Next
                    Next
                    FCLK.Grid0.Rows = 1
                    FCLK.Grid0.AutoRedraw = True : FCLK.Grid0.Refresh()
                End With
            Case 1
                With FHNTK.BG_HNT
                    .AutoRedraw = False
                    .Refresh() : .Rows = 1
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").ChildNodes.Count
                        ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").SelectSingleNode("R" & i).InnerText.ToString()
                        .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
                    Next
                    .AutoRedraw = True : .Refresh()
                End With

        End Select

        ' Only materials whose 材料分类 column holds "1" to "6" are offered; the nested tests skip
        ' every other value, including an empty one.
        With FHNTK.BG_HNT_SJBJ
            .ComboBox(2).Items.Clear()
            For i = 1 To FCLK.GRID1.Rows - 1
                Dim myp As String = FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text
                If myp <> "1" Then
                    If myp <> "2" Then
                        If myp <> "3" Then
                            If myp <> "4" Then
                                If myp <> "5" Then
                                    If myp <> "6" Then Continue For
                                End If
                            End If
                        End If
                    End If
                End If

                .ComboBox(2).DropDownWidth = 200
                ' Each item shows the name, then the unit price in 元, then the code after the last
                ' arrow. For example, code C01, name 水泥 and price 300 give 水泥     →(300元), the
                ' padding, then →C01.
                .ComboBox(2).Items.Add(FCLK.GRID1.Cell(i, 2).Text & "     →(" & FCLK.GRID1.Cell(i, 7).Text & "元)                           →" & FCLK.GRID1.Cell(i, 1).Text)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Embeds FSLRG in FrmMAIN.Panel1 for modes 2 and 5 and hides FSDRG. A form needs TopLevel set
    ''' to False before it can be added to another control's Controls collection, so that line comes
    ''' first. The labor price data is 56 fields laid out as 14 rows of 4: field i + 4*(j-1) goes to
    ''' row j, column i+3, so row 2 column 5 takes field 6.
    ''' </summary>
    Sub rgjg()
        On Error Resume Next
        FSDRG.Visible = False
        FSLRG.TopLevel = False
        FrmMAIN.Panel1.Controls.Add(FSLRG)
        FSLRG.Dock = System.Windows.Forms.DockStyle.Fill
        FSLRG.BringToFront()
        FSLRG.Show() : FSLRG.Visible = True
        FSLRG.CheckBox17.Checked = CBool(nd.SelectSingleNode("价格库").SelectSingleNode("人工单价").SelectSingleNode("人工单价设置").InnerText.ToString())
        ' The group box visibility follows the stored setting.
        FSLRG.GroupBox15.Visible = FSLRG.CheckBox17.Checked
        With FSLRG.BG_RGDJJS
            .AutoRedraw = False
            .Refresh()
            xta = nd.SelectSingleNode("价格库").SelectSingleNode("人工单价").SelectSingleNode("人工单价数据").InnerText.ToString().Split("|")
            For j = 1 To 14
                For i = 0 To 3
                    .Cell(j, i + 3).Text = xta(i + 4 * (j - 1))
                Next
            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Does for mode 3 what rgjg does for modes 2 and 5: it embeds FSDRG, hides FSLRG, and reads
    ''' eight fields as four rows of pairs. Row j+1 takes fields 2j and 2j+1 into columns 3 and 4,
    ''' so row 3 gets fields 4 and 5. The grid is shown only when the stored setting is True.
    ''' </summary>
    Sub sdrgdj()
        On Error Resume Next
        FSLRG.Visible = False
        FSDRG.TopLevel = False
        FrmMAIN.Panel1.Controls.Add(FSDRG)
        FSDRG.Dock = System.Windows.Forms.DockStyle.Fill
        FSDRG.BringToFront()
        FSDRG.Show() : FSDRG.Visible = True
        FSDRG.CheckBox1.Checked = CBool(nd.SelectSingleNode("价格库").SelectSingleNode("人工单价").SelectSingleNode("人工单价设置").InnerText.ToString())
        FSDRG.ComboBox1.Text = nd.SelectSingleNode("价格库").SelectSingleNode("人工单价").SelectSingleNode("津贴设置").InnerText.ToString()
        FSDRG.Grid1.Visible = FSDRG.CheckBox1.Checked
        With FSDRG.Grid1
            .AutoRedraw = False
            .Refresh()
            xta = nd.SelectSingleNode("价格库").SelectSingleNode("人工单价").SelectSingleNode("人工单价数据").InnerText.ToString().Split("|")

            For j = 0 To 3
                .Cell(j + 1, 3).Text = xta(0 + 2 * j)
                .Cell(j + 1, 4).Text = xta(1 + 2 * j)
            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loads 价格库/电价 into FDJK. It sets the parameters, shows each of the two tab buttons only when
    ''' its method is 按照机械台班计算, and writes the 19 data fields into fixed cells of BG_DJJS. There is
    ''' no error handler, so an error ends only this step, through newdk.
    ''' </summary>
    Sub dj()
        xta = nd.SelectSingleNode("价格库").SelectSingleNode("电价").SelectSingleNode("电价参数").InnerText.Split("|")
        FDJK.RadioButton1.Checked = CBool(xta(0))
        FDJK.ComboBox1.Text = xta(1)
        FDJK.ComboBox2.Text = xta(2)

        Select Case xta(1)
            Case "按照机械台班计算"
                FrmMAIN.TabStripButton6.Visible = True
            Case Else
                FrmMAIN.TabStripButton6.Visible = False
        End Select

        Select Case xta(2)
            Case "按照机械台班计算"
                FrmMAIN.TabStripButton7.Visible = True
            Case Else
                FrmMAIN.TabStripButton7.Visible = False
        End Select

        With FDJK.BG_DJJS
            .AutoRedraw = False
            .Refresh()
            xta = nd.SelectSingleNode("价格库").SelectSingleNode("电价").SelectSingleNode("电价数据").InnerText.Split("|")

            ' Fields 0, 5 and 12 go to column 4 and the rest to column 3, each at a fixed row;
            ' rows in between are not filled from the file.
            .Cell(2, 4).Text = xta(0)
            .Cell(3, 3).Text = xta(1)
            .Cell(4, 3).Text = xta(2)
            .Cell(5, 3).Text = xta(3)
            .Cell(6, 3).Text = xta(4)
            .Cell(8, 4).Text = xta(5)
            .Cell(9, 3).Text = xta(6)
            .Cell(11, 3).Text = xta(7) '施工照明
            .Cell(14, 3).Text = xta(8)
            .Cell(15, 3).Text = xta(9)
            .Cell(16, 3).Text = xta(10)
            .Cell(17, 3).Text = xta(11)
            .Cell(20, 4).Text = xta(12)
            .Cell(21, 3).Text = xta(13)
            .Cell(23, 3).Text = xta(14)
            .Cell(26, 3).Text = xta(15)
            .Cell(27, 3).Text = xta(16)
            .Cell(28, 3).Text = xta(17)
            .Cell(29, 3).Text = xta(18)

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loads 价格库/风价: four parameters into FFJK and the rows of 风价数据 into BG_FJJS. The column 2
    ''' combo box lists FJXK.GRID1 rows marked F in column 14, as columns 2 and 3 joined with no
    ''' separator. An extra empty row is added after the stored rows. There is no error handler.
    ''' </summary>
    Sub fj()
        xta = nd.SelectSingleNode("价格库").SelectSingleNode("风价").SelectSingleNode("风价参数").InnerText.Split("|")
        FFJK.DomainUpDown2.Text = xta(0)
        FFJK.TextBox10.Text = xta(1)
        FFJK.TextBox18.Text = xta(2)
        FFJK.TextBox22.Text = xta(3)
        With FFJK.BG_FJJS
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            .ComboBox(2).Items.Clear()
            For i = 1 To FJXK.GRID1.Rows - 1
                If FJXK.GRID1.Cell(i, 14).Text = "F" Then
                    .ComboBox(2).Items.Add(FJXK.GRID1.Cell(i, 2).Text & FJXK.GRID1.Cell(i, 3).Text)

                End If
            Next
            For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("风价").SelectSingleNode("风价数据").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("风价").SelectSingleNode("风价数据").SelectSingleNode("R" & i).InnerText.ToString()
                .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
            Next
            .Rows += 1
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Works like fj for 价格库/水价, listing the rows marked S, but has On Error Resume Next.
    ''' </summary>
    Sub shuijia()
        On Error Resume Next
        xta = nd.SelectSingleNode("价格库").SelectSingleNode("水价").SelectSingleNode("水价参数").InnerText.Split("|")
        FSJK.DomainUpDown3.Text = xta(0)
        FSJK.TextBox25.Text = xta(1)
        FSJK.TextBox24.Text = xta(2)
        FSJK.TextBox23.Text = xta(3)

        With FSJK.BG_SJJS
            .AutoRedraw = False
            .Refresh()
            .Rows = 1

            .ComboBox(2).Items.Clear()
            For i = 1 To FJXK.GRID1.Rows - 1
                If FJXK.GRID1.Cell(i, 14).Text = "S" Then
                    .ComboBox(2).Items.Add(FJXK.GRID1.Cell(i, 2).Text & FJXK.GRID1.Cell(i, 3).Text)

                End If
            Next
            For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("水价").SelectSingleNode("水价数据").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("水价").SelectSingleNode("水价数据").SelectSingleNode("R" & i).InnerText.ToString()
                .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
            Next
            .Rows += 1
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Loads 项目清单 into FXMQD.GridM. Each row passes through Lglp with SoKEY, and its attributes are
    ''' kept in cell Tags, for example GUID in column 1, Level in column 5 and FYX in column 30.
    ''' After the rows are in, XMQDJLS runs, the saved scroll position and collapsed rows are
    ''' restored, and LockFXMQD_GridM applies the locks.
    ''' </summary>
    Sub xmqd()
        On Error Resume Next
        With FXMQD.GridM

            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("项目清单").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).InnerText.ToString()
                .AddItem(Replace(Lglp(ZJSJ, SoKEY), "|", vbTab), False)
                ' Runs of blank lines in column 7 are shortened by two passes of the replace: four
                ' line feeds become two and then one, while five end as two.
                .Cell(i, 7).Text = .Cell(i, 7).Text.Replace(vbLf & vbLf, vbLf).Replace(vbLf & vbLf, vbLf)
                .Cell(i, 1).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("GUID").Value()
                .Cell(i, 2).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("ROWID").Value()

                .Cell(i, 6).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("QDTX").Value()

                .Cell(i, 10).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Expand").Value()
                .Cell(i, 31).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Mark").Value()
                .Cell(i, 15).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("LINK").Value()
                .Cell(i, 5).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Level").Value()
                ' An empty Level copies the previous row's level, so a run of rows without one
                ' inherits from the last row that had it.
                If .Cell(i, 5).Tag = "" Then .Cell(i, 5).Tag = .Cell(i - 1, 5).Tag
                .Cell(i, 20).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Origin").Value()
                .Cell(i, 21).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("PType").Value()
                .Cell(i, 22).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Lock").Value()
                .Cell(i, 34).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("SLYY").Value()
                .Cell(i, 17).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("HPrice").Value()
                .Cell(i, 30).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("FYX").Value()

                .Cell(i, 32).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("HZBXX").Value()
                .Cell(i, 19).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("GSLB").Value()
                .Cell(i, 35).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("PMVariable").Value()
                '配套
                .Cell(i, 36).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("PMType").Value()
                .Cell(i, 38).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("PMFormulas").Value()
                '设置开办费 
                If .Cell(i, 30).Tag = "True" Then
                    ' A row whose FYX attribute is "True" gets a fixed height of 13 and has all
                    ' its cells locked. Other rows wrap column 4 and have their height adjusted
                    ' only when CheckBox19, set by rjsz, is checked.
                    .Row(i).Height = 13
                    .Range(i, 1, i, .Cols - 1).Locked = True
                Else
                    If FrmMAIN.CheckBox19.Checked = True Then
                        .Cell(i, 4).WrapText = True
                        FXMQD.hghh(i) '调整行高 
                    End If
                End If

            Next

            .Column(4).Width += 2
            .Column(4).Width += -2
            .Column(2).Alignment = 10

            XMQDJLS()
            ' The saved top row and collapse states are restored only when 项目清单 itself carries
            ' attributes.
            If nd.SelectSingleNode("项目清单").Attributes.Count > 0 Then
                TOPROW = CShort(nd.SelectSingleNode("项目清单").Attributes("TOP").Value)
                .TopRow = TOPROW
                ' Walks the rows from last to first, treating tree node k+1 as grid row k. For
                ' example, for row 5 with three children, node 6 is collapsed and rows 6 to 8 are
                ' hidden.
                For k = nd.SelectSingleNode("项目清单").ChildNodes.Count To 1 Step -1
                    Select Case nd.SelectSingleNode("项目清单").ChildNodes(k - 1).Attributes("Expand").Value
                        Case "False"
                            m_Root.FindNode(k + 1).Collapse() '首先清单
                            For j = k + 1 To (k + m_Root.FindNode(k + 1).ChildrenCount)
                                .Row(j).Visible = False
                            Next
                    End Select
                Next
            End If
            LockFXMQD_GridM()
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Applies the 单元格锁定 list from Grid5 to the bill grid, so it must run after xmqd. Each entry is
    ''' read as "(code,column)": the brackets are removed and the text is split at the comma. So
    ''' "(A12,9)" locks column 9 of the first GridM row whose column 25 equals A12.
    ''' </summary>
    Sub lockcell()
        On Error Resume Next
        Dim a() As String
        With FrmMAIN.Grid5
            For i = 1 To .Rows - 1
                a = .Cell(i, 1).Text.Replace("(", "").Replace(")", "").Split(",")

                For j = 1 To FXMQD.GridM.Rows - 1
                    If FXMQD.GridM.Cell(j, 25).Text = a(0) Then
                        Exit For
                    End If
                Next
                FXMQD.GridM.Cell(j, CInt(a(1))).Locked = True
            Next
        End With
    End Sub
    ''' <summary>
    ''' Loads 基础单价 into FJCDJ.GridM with SoKEY, keeping GUID, ROWID, Mark, Level and SLYY in Tags as
    ''' xmqd does. It then builds the tree with JCDJTREE.
    ''' </summary>
    Sub jcdj()
        On Error Resume Next
        YNCX = False
        With FJCDJ.GridM
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("基础单价").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).InnerText.ToString()
                .AddItem(Replace(Lglp(ZJSJ, SoKEY), "|", vbTab), False)
                .Cell(i, 1).Tag = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).Attributes("GUID").Value()
                .Cell(i, 2).Tag = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).Attributes("ROWID").Value()

                .Cell(i, 31).Tag = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).Attributes("Mark").Value()
                .Cell(i, 5).Tag = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).Attributes("Level").Value()
                .Cell(i, 34).Tag = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).Attributes("SLYY").Value()
                .Cell(i, 4).WrapText = True

                ' Rows with more than ten characters in column 3 are fitted to their text and then
                ' made 10 units taller.
                If .Cell(i, 3).Text.Length > 10 Then
                    .Row(i).AutoFit()
                    .Row(i).Height += 10
                End If
            Next

            JCDJTREE()
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loads the 表格算量 rows into FSL.Grid1 as stored, by name R1 to Rn, and builds the tree with
    ''' SLBGTREE. It has no error handler.
    ''' </summary>
    Sub bgsl()
        '算量表格

        With FSL.Grid1
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("插件集").SelectSingleNode("表格算量").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("插件集").SelectSingleNode("表格算量").SelectSingleNode("R" & i).InnerText.ToString()
                .AddItem(Replace(ZJSJ, "|", vbTab), False)
            Next
            SLBGTREE()
            .AutoRedraw = True
            .Refresh()

        End With

    End Sub
    ''' <summary>
    ''' Writes the 编制说明 data, after GetDecryptedData, to the file stpathw through file number 1,
    ''' then loads that file into FBZSM as rich text, so the data must be RTF. PrintLine adds a line
    ''' break after the text.
    ''' </summary>
    Sub sm()
        ZJSJ = GetDecryptedData(nd.SelectSingleNode("编制说明").SelectSingleNode("数据").InnerText)
        FileOpen(1, stpathw, OpenMode.Output)
        PrintLine(1, ZJSJ)
        FileClose(1)

        FBZSM.RichTextBoxPrintCtrl1.LoadFile(stpathw, RichTextBoxStreamType.RichText)
    End Sub

    ''' <summary>
    ''' Loads the 融资利息 rows into FrmMAIN.Grid9 and rebuilds m_Tree9 from the level held in column 9.
    ''' </summary>
    Sub rzlx()
        On Error Resume Next
        With FrmMAIN.Grid9
            .AutoRedraw = False
            .Refresh()
            ' With no records, the grid keeps its current rows.
            If nd.SelectSingleNode("附表").SelectSingleNode("融资利息").ChildNodes.Count > 0 Then
                .Rows = 1
                For i = 1 To nd.SelectSingleNode("附表").SelectSingleNode("融资利息").ChildNodes.Count
                    ZJSJ = nd.SelectSingleNode("附表").SelectSingleNode("融资利息").SelectSingleNode("R" & i).InnerText.ToString()
                    .AddItem(Replace(ZJSJ, "|", vbTab), False)
                Next
            End If

            ' Node 1 is the root, and each row adds one node, so the code treats row j as node
            ' j+1. A level 2 row goes under the root, and a deeper row goes under the nearest row
            ' above it whose level is one less. For levels 2,3,3,2,3, rows 2 and 3 go under node 2
            ' and row 5 under node 5. A row with no such parent adds no node, which shifts the
            ' numbering for later rows.
            m_Tree9.Nodes.Clear()
            m_Tree9.Nodes.Add(1)
            Dim zhi As Double
            For i = 1 To (.Rows - 1)
                zhi = .Cell(i, 9).DoubleValue
                If zhi = 2 Then
                    m_Tree9.Nodes(1).Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If .Cell(j, 9).DoubleValue = (zhi - 1) Then
                            m_Tree9.FindNode(j + 1).Nodes.Add()
                            Exit For
                        End If
                    Next
                End If

            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loads the 甲供材料 rows as stored, by position, and keeps at least five rows in the grid.
    ''' </summary>
    Sub jgcl()
        On Error Resume Next
        With FJGCL.Grid1
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("附表").SelectSingleNode("甲供材料").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("附表").SelectSingleNode("甲供材料").ChildNodes(i - 1).InnerText.ToString()
                .AddItem(Replace(ZJSJ, "|", vbTab), False)
            Next
            If .Rows < 5 Then .Rows = 5
            .AutoRedraw = True
            .Refresh()

        End With
    End Sub
    ''' <summary>
    ''' Loads the 甲供机械 rows the same way as jgcl, also keeping at least five rows.
    ''' </summary>
    Sub jgjx()
        '机械表格
        On Error Resume Next
        With FJGJX.Grid1
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("附表").SelectSingleNode("甲供机械").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("附表").SelectSingleNode("甲供机械").ChildNodes(i - 1).InnerText.ToString()
                .AddItem(Replace(ZJSJ, "|", vbTab), False)
            Next
            If .Rows < 5 Then .Rows = 5
            .AutoRedraw = True
            .Refresh()

        End With
    End Sub
    ''' <summary>
    ''' Loads the 计日工 rows by name R1 to Rn. The lx attribute goes to the Tags of columns 1 and 2
    ''' and lock goes to column 3; lock "1" locks the whole row. .Rows - 1 is always the row just
    ''' added.
    ''' </summary>
    Sub jrg()
        '计日工
        On Error Resume Next
        With FJRG.Grid1
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("附表").SelectSingleNode("计日工").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("附表").SelectSingleNode("计日工").SelectSingleNode("R" & i).InnerText.ToString()
                .AddItem(Replace(ZJSJ, "|", vbTab), False)
                .Cell(.Rows - 1, 1).Tag = nd.SelectSingleNode("附表").SelectSingleNode("计日工").SelectSingleNode("R" & i).Attributes("lx").Value
                .Cell(.Rows - 1, 2).Tag = nd.SelectSingleNode("附表").SelectSingleNode("计日工").SelectSingleNode("R" & i).Attributes("lx").Value
                .Cell(.Rows - 1, 3).Tag = nd.SelectSingleNode("附表").SelectSingleNode("计日工").SelectSingleNode("R" & i).Attributes("lock").Value
                If .Cell(.Rows - 1, 3).Tag = "1" Then .Row(.Rows - 1).Locked = True
            Next
            .AutoRedraw = True
            .Refresh()

        End With
    End Sub
    ''' <summary>
    ''' Loads 分年投资. Its three parameters go into the toolbar combo boxes in reverse order, field 2
    ''' to ComboBox1 and field 0 to ComboBox3. The data rows pass through Lglp with
    ''' mGetString_SAVE(), and m_Tree10 is rebuilt from the level in column 4, the same way rzlx
    ''' builds m_Tree9.
    ''' </summary>
    Sub fntz()
        On Error Resume Next


        With FFNTZ

            xta = nd.SelectSingleNode("附表").SelectSingleNode("分年投资").SelectSingleNode("参数").InnerText.Split("|")
            .ToolStripComboBox1.Text = xta(2).ToString
            .ToolStripComboBox2.Text = xta(1).ToString
            .ToolStripComboBox3.Text = xta(0).ToString

        End With
        With FFNTZ.Grid1
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("附表").SelectSingleNode("分年投资").SelectSingleNode("数据").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("附表").SelectSingleNode("分年投资").SelectSingleNode("数据").SelectSingleNode("R" & i).InnerText.ToString()
                .AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)

            Next
            m_Tree10.Nodes.Clear()
            m_Tree10.Nodes.Add(1)
            For i = 1 To (.Rows - 1)
                Dim zhi As Double = .Cell(i, 4).DoubleValue
                If zhi = 2 Then
                    m_Tree10.Nodes(1).Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If .Cell(j, 4).DoubleValue = (zhi - 1) Then
                            m_Tree10.FindNode(j + 1).Nodes.Add()
                            Exit For
                        End If
                    Next
                End If

            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loads 造价审核 into KZJSH.Grid1 below two kept rows. With n children it reads R3 to R(n+2), so
    ''' the stored names must start at R3. The tree starts at row 3 and uses the level in column 10,
    ''' with the parent node found as j - m11_row + 2.
    ''' </summary>
    Sub zjsh()
        On Error Resume Next
        With KZJSH.Grid1
            .AutoRedraw = False
            .Refresh()
            .Rows = 3
            For i = 1 To nd.SelectSingleNode("插件集").SelectSingleNode("造价审核").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("插件集").SelectSingleNode("造价审核").SelectSingleNode("R" & (i + 2)).InnerText.ToString()
                .AddItem(Replace(ZJSJ, "|", vbTab), False)
            Next
            m_Tree11.Nodes.Clear()
            m_Tree11.Nodes.Add(1)
            For i = 3 To (.Rows - 1)
                Dim zhi As Double = .Cell(i, 10).DoubleValue
                If zhi = 2 Then
                    m_Tree11.Nodes(1).Nodes.Add(1)
                Else
                    For j = i To 3 Step -1
                        If .Cell(j, 10).DoubleValue = (zhi - 1) Then
                            m_Tree11.FindNode(j - m11_row + 2).Nodes.Add()
                            Exit For
                        End If
                    Next
                End If

            Next

            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Loads eight FSJZX grids from XML strings stored as the text of 插件集 children; a missing child
    ''' skips only its own grid.
    ''' </summary>
    Sub CDZL()
        On Error Resume Next
        FSJZX.Grid1.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("封面").InnerText)
        FSJZX.Grid2.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("目录").InnerText)
        FSJZX.Grid3.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("备考表").InnerText)
        FSJZX.Grid4.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("资料清单").InnerText)
        FSJZX.Grid5.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("踏勘记录").InnerText)
        FSJZX.Grid6.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("风险控制").InnerText)
        FSJZX.Grid7.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("质量控制").InnerText)
        FSJZX.Grid8.LoadFromXMLString(nd.SelectSingleNode("插件集").SelectSingleNode("工期控制").InnerText)
    End Sub
End Class
