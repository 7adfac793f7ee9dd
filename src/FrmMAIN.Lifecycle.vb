Option Strict Off
Option Explicit On

Imports System.Xml

Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

    '窗体加载事件，窗体加载时加载加密锁
    Private Sub FrmMAIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        xmldoc.Load(Application.StartupPath & "\SETTING\SYSTEM\NETSEVER.xml")
        WLBZCDWMM = xmldoc.DocumentElement.SelectSingleNode("注册单位").InnerText '网络版
        SEVERORDJ = CShort(xmldoc.DocumentElement.SelectSingleNode("QDLX").InnerText)
        DeveloperSign = xmldoc.DocumentElement.SelectSingleNode("Ver").InnerText = "Developer" '开发版标识
        Dim NetDogIP As String = xmldoc.DocumentElement.SelectSingleNode("IP").InnerText
        Dim mdog As String
        Dim NetPort As Integer = CInt(xmldoc.DocumentElement.SelectSingleNode("PORT").InnerText) 'PORT

        If ZCMS = 0 Then '注册版标识
            If My.Computer.FileSystem.FileExists(Application.StartupPath & "\qzhd.dll") = False Then
                MsgBox("擎洲水利软件缺失文件，请与客服联系！")
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
            mdog = NetDog.GetDogCode '获取搜索到的最后加密狗的编号
            If mdog <> "" Then
                Dog.SetDogCodeByAddr(NetDog.GetstrtoByteArray(mdog, mdog.Length))
            End If
            ''---服务器登录
            Select Case SEVERORDJ '0是单机,1是网络
                Case 0
                    If Dog.SearchDog = 1 Then
                        NetDog.RetCod = 0
                    Else
                        NetDog.RetCod = 1 '没有找到狗
                    End If

                    If NetDog.RetCod = 0 Then '单机注册版
                        If Dog.JudgeDogExist(1, 27) = 1 Then '判断狗是否存在并是里面是否有对应模块
                            Dog.ReadDogId(4, mdog)
                            ToolStripStatusLabel10.Text = "单机狗" + mdog.Trim
                        Else
                            MsgBox("加密狗没水利权限！")
                            Me.Close()
                            Me.Dispose()
                            Exit Sub
                        End If
                    Else
                        MsgBox("加密狗不存在，或没有插好！")
                        Me.Close()
                        Me.Dispose()
                        Exit Sub
                    End If


                Case 1
                    '网络版
                    If Dog.SearchDog = 1 And Dog.JudgeDogExist(1, 27) = 1 Then '判断狗是否存在并是里面是否有对应模块
                        Dog.ReadDogId(4, NetDog.dogCode)
                        ToolStripStatusLabel10.Text = "单机狗" & NetDog.dogCode
                    ElseIf Dog.SearchDog = 1 Then '如果狗存在却没有水利权限，提示用户，拔狗再试
                        MsgBox("加密狗存在，但没有水利权限，请拔出，使用网络狗！")
                        Me.Close()
                        Me.Dispose()
                        Exit Sub
                    Else ' 查找单机狗不存在
                        ToolStripStatusLabel9.Text = "联网中..."
                        NetDog.RetCod = 1
                        If Dog.SetDogCodeByNet(NetDog.GetstrtoByteArray(NetDogIP, NetDogIP.Length), NetPort) = 1 Then ' 连接服务器
                            If Dog.SearchDog = 1 Then ' 查找单机狗成功 
                                If Dog.JudgeDogExist(1, 27) = 1 Then '判断狗是否存在并是里面是否有对应模块
                                    NetDog.RetCod = 0
                                Else
                                    MsgBox("网络账号没有水利权限！")
                                    Me.Close()
                                    Me.Dispose()
                                    Exit Sub
                                End If
                            Else
                                MsgBox("链接网络狗失败！")
                                Me.Close()
                                Me.Dispose()
                                Exit Sub
                            End If
                        Else
                            MsgBox("链接服务器失败！")
                            Me.Close()
                            Me.Dispose()
                            Exit Sub
                        End If
                        If NetDog.RetCod = 1 Then
                            ToolStripStatusLabel10.Text = "网络狗登录失败"
                        Else
                            ToolStripStatusLabel10.Text = "已登录网络狗"
                            Dog.ReadDogId(4, NetDog.dogCode) '版本类型
                        End If
                        ToolStripStatusLabel9.Text = ""
                    End If
            End Select
        End If

        Grid4.OpenFile(Application.StartupPath + "\FLEXGRID\单位.FLX") '加载单位选择
        Dim A As String = ""
        Dog.ReadDogId(4, A)
        If A.ToString = "200-5755" Or A.ToString = "299-0006" Or A.ToString = "U320254931" Then
            ADMUSER = True
            GroupBox28.Visible = True
            ToolStripMenuItem42.Visible = True
        End If
        '工程量
        FXMQD.TopLevel = False '清单界面

        FXMQD.LX = 1
        FXMQD.GridM.OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\ZCT.FLX")
        FXMQD.GridM.Column(1).Visible = False
        FXMQD.GridM.Column(14).Visible = False
        TabPage15.Controls.Add(FXMQD)
        FXMQD.Dock = DockStyle.Fill
        FXMQD.Show()

        FJCDJ.TopLevel = False '副材单价清单
        FJCDJ.LX = 2
        FJCDJ.GridM.OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\ZCT.FLX")
        TabPage5.Controls.Add(FJCDJ)
        FJCDJ.Dock = DockStyle.Fill
        FJCDJ.Show()
        xmldoc.Load(Application.StartupPath + "\SETTING\SYSTEM\设置.xml") '清单;单价页面分割

        FXMQD.SplitContainer1.SplitterDistance = xmldoc.DocumentElement.SelectSingleNode("页面设置").SelectSingleNode("左").innertext
        FXMQD.SplitContainer2.SplitterDistance = FXMQD.SplitContainer2.Height - xmldoc.DocumentElement.SelectSingleNode("页面设置").SelectSingleNode("底").innertext
        FJCDJ.SplitContainer1.SplitterDistance = xmldoc.DocumentElement.SelectSingleNode("页面设置").SelectSingleNode("左").innertext
        FJCDJ.SplitContainer2.SplitterDistance = FJCDJ.SplitContainer2.Height - xmldoc.DocumentElement.SelectSingleNode("页面设置").SelectSingleNode("底").innertext

        FFLK.TopLevel = False
        TabPage7.Controls.Add(FFLK) '放在费率页面上，但要把页面放下，所以不在设计器上放
        FFLK.Dock = DockStyle.Fill
        FFLK.BringToFront()
        FFLK.Show()

        FJXK.TopLevel = False
        SplitContainer4.Panel2.Controls.Add(FJXK)
        FJXK.Dock = DockStyle.Fill
        FJXK.BringToFront()
        FJXK.Show()

        FHNTK.TopLevel = False
        SplitContainer4.Panel2.Controls.Add(FHNTK)
        FHNTK.Dock = DockStyle.Fill
        FHNTK.SplitContainer1.SplitterDistance = 297
        FHNTK.BringToFront()
        FHNTK.Show()

        FDJK.TopLevel = False
        SplitContainer4.Panel2.Controls.Add(FDJK)
        FDJK.Dock = DockStyle.Fill
        FDJK.BringToFront()
        FDJK.Show()

        FFJK.TopLevel = False
        SplitContainer4.Panel2.Controls.Add(FFJK)
        FFJK.Dock = DockStyle.Fill
        FFJK.BringToFront()
        FFJK.Show()

        FSJK.TopLevel = False
        SplitContainer4.Panel2.Controls.Add(FSJK)
        FSJK.Dock = DockStyle.Fill
        FSJK.BringToFront()
        FSJK.Show()

        FCLK.TopLevel = False
        SplitContainer4.Panel2.Controls.Add(FCLK)
        FCLK.Dock = DockStyle.Fill
        FCLK.BringToFront()
        FCLK.Show()
        FCLK.Visible = True

        FCGXT.TopLevel = False
        TabPage1.Controls.Add(FCGXT)
        FCGXT.Dock = DockStyle.Fill
        FCGXT.Show()

        FSL.TopLevel = False
        SplitContainer10.Panel2.Controls.Add(FSL)
        FSL.Dock = DockStyle.Fill
        FSL.BringToFront()
        FSL.Show()
        FSL.Visible = True

        KFYJS.TopLevel = False
        SplitContainer10.Panel2.Controls.Add(KFYJS)
        KFYJS.Dock = DockStyle.Fill
        KFYJS.BringToFront()
        KFYJS.Show()
        KFYJS.Visible = False

        KZJSH.TopLevel = False
        SplitContainer10.Panel2.Controls.Add(KZJSH)
        KZJSH.Dock = DockStyle.Fill
        KZJSH.BringToFront()
        KZJSH.Show()
        KZJSH.Visible = False

        FSJZX.TopLevel = False
        SplitContainer10.Panel2.Controls.Add(FSJZX)
        FSJZX.Dock = DockStyle.Fill
        FSJZX.BringToFront()
        FSJZX.Show()
        FSJZX.Visible = False

        Panel9.Dock = DockStyle.Fill
        FBZSM.TopLevel = False '包装FORM
        TabPage27.Controls.Add(FBZSM)
        FBZSM.Dock = DockStyle.Fill
        FBZSM.BringToFront()
        FBZSM.Show()
        FBZSM.Visible = True

        FJGCL.TopLevel = False '包装FORM
        TabPage27.Controls.Add(FJGCL)
        FJGCL.Dock = DockStyle.Fill
        FJGCL.BringToFront()
        FJGCL.Show()
        FJGCL.Visible = False

        FJGJX.TopLevel = False '包装FORM
        TabPage27.Controls.Add(FJGJX)
        FJGJX.Dock = DockStyle.Fill
        FJGJX.BringToFront()
        FJGJX.Show()
        FJGJX.Visible = False

        FJRG.TopLevel = False '包装FORM
        TabPage27.Controls.Add(FJRG)
        FJRG.Dock = DockStyle.Fill
        FJRG.BringToFront()
        FJRG.Show()
        FJRG.Visible = False

        FFNTZ.TopLevel = False '包装FORM
        TabPage27.Controls.Add(FFNTZ)
        FFNTZ.Dock = DockStyle.Fill
        FFNTZ.BringToFront()
        FFNTZ.Show()
        FFNTZ.Visible = False
        If ZCMS = 0 Then
            ToolStripStatusLabel4.Text = String.Format("版本 {0}", My.Application.Info.Version.ToString)
        Else
            ToolStripStatusLabel4.Text = String.Format("试用版本 {0}", My.Application.Info.Version.ToString)
        End If
        With RJCSGRID 'FLEXGRID 程序参数
            .AutoRedraw = False
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\程序参数.flx")
            If PublicValue.RunOnVista Then .FixedRowColStyle = 2
            .AutoRedraw = True
        End With
        With Grid3 'FLEXGRID 排序定额
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\定额排序.flx")
            If PublicValue.RunOnVista Then .FixedRowColStyle = 2
            .Locked = True
        End With

        With Grid7
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\工料机1.flx")
            If PublicValue.RunOnVista Then .FixedRowColStyle = 2
            .Column(0).Width = 0
        End With

        With Grid8 'FLEXGRID
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\工程属性.flx")
            .Column(0).Visible = False
            .Column(1).Width = 120
            .Column(2).Width = 200
            .Column(3).Width = 40
            If PublicValue.RunOnVista Then .FixedRowColStyle = 2
            .DrawMode = 1
            .DisplayFocusRect = False
            With m8_Tree.Nodes
                With .Add()
                    .Nodes.Add(5) '小计
                End With
                With .Add()
                    .Nodes.Add(8) '大写
                End With
                With .Add()
                    .Nodes.Add(7)
                End With
                With .Add()
                    .Nodes.Add(4)
                End With
            End With
            .Row(0).Visible = False
            .Column(1).Locked = True
            .Refresh()
        End With


        With Grid9 'flexgrid 融资利息表
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\融资利息表.flx")
            If PublicValue.RunOnVista Then .FixedRowColStyle = 2
            .DrawMode = 1
            .Cell(0, 1).WrapText = True
            .Cell(0, 2).WrapText = True
            .Cell(0, 3).WrapText = True
            .Cell(0, 4).WrapText = True
            .Cell(0, 5).WrapText = True
            .Cell(0, 6).WrapText = True
            .Row(0).Height = 30
            .Column(9).Visible = False
            .Refresh()

        End With
        NetDog.DogCascade = 0
        NetDog.DogMWQ = mGetString_mStrs() '全局变量,密码随机数
        '設置上一次的計算書
        ToolStripMenuItem6.text = GetSetting(A_Name, S_Name, "File0", "")
        ToolStripMenuItem7.text = GetSetting(A_Name, S_Name, "File1", "")
        ToolStripMenuItem8.text = GetSetting(A_Name, S_Name, "File2", "")
        ToolStripMenuItem9.text = GetSetting(A_Name, S_Name, "File3", "")
        ToolStripMenuItem10.text = GetSetting(A_Name, S_Name, "File4", "")
        If ToolStripMenuItem6.Text = "" Then ToolStripMenuItem6.Visible = False
        If ToolStripMenuItem7.Text = "" Then ToolStripMenuItem7.Visible = False
        If ToolStripMenuItem8.Text = "" Then ToolStripMenuItem8.Visible = False
        If ToolStripMenuItem9.Text = "" Then ToolStripMenuItem9.Visible = False
        If ToolStripMenuItem10.Text = "" Then ToolStripMenuItem10.Visible = False

        gd = 1
        '初始选择主页
        TabControl3.SelectTab(0)
        ToolTip1.ToolTipTitle = "garvidor"
        '数据库连接
        CNNBC.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        CNNQD.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & qdkpath & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
        '接收外部参数
        Dim tsss As String = Interaction.Command()
        If tsss <> "" Then
            tsss = Replace(tsss, Chr(34), "")
            Stpath = tsss
            DKGC_zj()
        Else
            F_KSCK.ShowDialog()
        End If
        If ZCMS = 1 Then GroupBox28.Visible = False
        Dim ckpath = Application.StartupPath & "\软件设置.TXT"
        CLIniF = New CLASS_DUINI
        Dim tupd = CLIniF.GetINI("软件设置", "更新", "", ckpath) '检测更新
        DEJSCOLXS = CBool(CLIniF.GetINI("基数列显示设置", "显示", "", ckpath))
        If tupd = "1" Then
            Dim cth As New System.Threading.Thread(AddressOf jcgx)
            cth.Start()
        Else
            ToolStripStatusLabel9.Visible = True
            ToolStripStatusLabel9.Text = "没有设置检测更新"
        End If
        bcdeksj()
        Dog.ReadDogId(4, A)
        If A = "200-5755" Or A = "299-0006" Or A = "U320254931" Then
            ADMUSER = True
            FCLK.GRID1.Column(GRID_COL("基础材料标识")).Visible = True
            ToolStripMenuItem59.Visible = True
        Else
            FXMQD.TabControl3.TabPages.Remove(FXMQD.TabControl3.TabPages(3))
            ToolStripMenuItem59.Visible = False
        End If
    End Sub

    Public Sub bcdeksj()
        On Error Resume Next
        Dim b1 As String
        Dim xmlnode11, crej As XmlNode
        Dim myxml_css1 As New XmlDocument
        xmlnode11 = Nothing
        Dim xml_url11 As String = Application.StartupPath & "\SETTING\SYSTEM\设置.xml"
        Dim TF1 As Boolean = False
        myxml_css1.Load(xml_url11)
        crej = myxml_css1.SelectSingleNode("擎洲水利软件")
        If myxml_css1.DocumentElement.SelectSingleNode("补充定额升级NEW") Is Nothing Then '主要用于显示补充定额,，直接新加一个字段
            Dim lt As String = "SELECT * FROM 定额库"
            Dim newel11 As XmlElement
            Call RST.Open(lt, CNNBC, 3, 3)
            For i = 0 To RST.Fields.Count - 1
                b1 = RST.Fields(i).Name
                If b1 = "工料机3" Then
                    RST.Close()
                    Exit Sub
                End If
            Next
            lt = "ALTER TABLE 定额库 ADD 工料机3 VARCHAR(250) NULL"
            If CNNBC.State = 1 Then CNNBC.Close()
            CNNBC.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
            Err.Clear()
            CNNBC.Execute(lt)
            If Err.Number <> 0 Then Exit Sub
            newel11 = myxml_css1.CreateElement("补充定额升级NEW")
            newel11.InnerText = "1"
            crej.AppendChild(newel11)

        ElseIf myxml_css1.DocumentElement.SelectSingleNode("补充定额升级NEW").InnerText = "1" Then '补充定额升级_1为还没修改过的
            b1 = "ALTER TABLE 材料库 ADD 税率 VARCHAR(250) NULL"
            If CNNBC.State = 1 Then CNNBC.Close()
            CNNBC.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
            Err.Clear()
            CNNBC.Execute(b1)
            If Err.Number <> 0 Then Exit Sub
            myxml_css1.DocumentElement.SelectSingleNode("补充定额升级NEW").InnerText = "2"
        End If
        myxml_css1.Save(xml_url11)
    End Sub

    Public Sub jcgx()
        On Error Resume Next
        Dim ver As String
        Dim lgs As Double
        Dim arrT1() As String
        Dim nvb As String
        Dim uo As New System.Uri("http://www.vendor.example/download/水利/VER.txt")
        Dim wrs As System.Net.WebRequest
        wrs = System.Net.WebRequest.Create(uo)
        Dim ck As System.Net.WebResponse = wrs.GetResponse
        lgs = ck.ContentLength
        ck.Close()
        If lgs > 0 Then
            ver = My.Application.Info.Version.ToString
            wClient.Encoding = System.Text.Encoding.UTF8
            nvb = wClient.DownloadString("http://www.vendor.example/download/水利/VER.txt")
            arrT1 = nvb.Split("│"c)
            NOID = arrT1(3).Split(","c)
        End If
        Me.Invoke(New Action(Of Double, String, String(), String)(AddressOf xsgx), lgs, ver, arrT1, nvb)
    End Sub

    ' Shows jcgx's result. jcgx runs on its own thread, so this runs through Me.Invoke on the UI thread.
    Private Sub xsgx(ByVal lgs As Double, ByVal ver As String, ByVal arrT1() As String, ByVal nvb As String)
        On Error Resume Next
        Dim arrT2() As String
        Dim word As String
        If lgs > 0 Then
            If arrT1(0).Trim <> ver And arrT1(0) <> "" And nvb <> "" Then
                ToolStripStatusLabel9.Visible = True
                ToolStripStatusLabel9.Text = "有新版本请下载！"
                UPDATEINFO.Label1.Text = "当前版本：" & ver & "，最新版本：" & arrT1(0)
                UPDATEINFO.Label2.Text = arrT1(2)
                word = "更新内容"
                arrT2 = arrT1(1).Split("┆"c)
                word += vbNewLine & Replace(arrT1(1), "┆", vbNewLine & vbNewLine)

                UPDATEINFO.TextBox1.Text = word
                UPDATEINFO.ShowDialog()
            Else
                ToolStripStatusLabel9.Text = "当前是最新版本！"
            End If

        Else
            ToolStripStatusLabel9.Visible = True
            ToolStripStatusLabel9.Text = "软件没有联网"
        End If

    End Sub
    Private Sub FrmMAIN_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        StatusStrip1.Height = 25
    End Sub
    Private Sub FrmMAIN_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        On Error Resume Next
    End Sub
    Private Sub FrmMAIN_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        If Stpath <> "" Then
            If GBLX = 0 Then
                F_GBDHK.ShowDialog()
            End If

            If GBLX = 1 Then
                CLBCGC.baocun()
            ElseIf GBLX = 2 Then
            ElseIf GBLX = 0 Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        Kill(Application.StartupPath & "\TEMP\*.xls") '删除xls临时文件
        Kill(Application.StartupPath & "\TEMP\*.mdb") '删除mdb临时文件

        Dim dir As String
        Dim ThreeSplits() As String
        Dim ThreeName As String
        For Each dir In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\TEMP\")
            ThreeSplits = dir.Split("\"c, "/"c) '获取文件名
            ThreeName = ThreeSplits(ThreeSplits.Length - 1)
            If Strings.Right(ThreeName, 3) = "qzp" Then

                If Val(Strings.Left(ThreeName, 8)) < Val(DDBH_ksscsj) Then Kill(Application.StartupPath & "\TEMP\" & ThreeName) '删除过期临时文件
            End If
        Next
    End Sub


    Private Sub FrmMAIN_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        On Error Resume Next
        CNN.Close()
        CNNBC.Close()
        CNNQD.Close()
        RST = Nothing
        CNN = Nothing
        CNNBC = Nothing
        CNNQD = Nothing
    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        On Error Resume Next
        Dim astr = Shell("C:\Program Files\Internet Explorer\Iexplore.exe http://www.vendor.example", vbNormalFocus)
        If astr = 0 Then
            astr = Shell("D:\Program Files\Internet Explorer\Iexplore.exe http://www.vendor.example", vbNormalFocus)
        End If
    End Sub

End Class
