Partial Class FrmMAIN
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents WToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents 新建工程ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开工程ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 保存工程ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 另存工程ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 退出系统ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 编辑EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 工程PToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 价格ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 视图WToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 系统DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 工具TToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 帮助HToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents irToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除一行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 工程属性ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 工程费率ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 套取定额单个ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 导入已存在工程定额ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 人工材料ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 机械台班ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 混凝土砂浆ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 风水电ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 导出材料单价ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入材料单价ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示全部ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示清单ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示分部以上清单ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示子分部以上清单ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.WToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.新建工程ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开工程ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打开华宇工程ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.保存工程ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存工程ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem58 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem68 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.退出系统ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.编辑EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.irToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除一行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.查找清单ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem79 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem69 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入擎洲水利清单ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出擎洲水利清单ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem49 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.工程PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.工程属性ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator()
        Me.工程费率ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator()
        Me.套取定额单个ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator()
        Me.导入已存在工程定额ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.引用单价ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.选择基数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.细部结构工程量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.监理单位设施费ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.监理人员经常费ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripSeparator()
        Me.统计分析ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.价格ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.人工材料ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.人工价格ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem62 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem63 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem64 = New System.Windows.Forms.ToolStripMenuItem()
        Me.机械台班ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.混凝土砂浆ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator()
        Me.风水电ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator()
        Me.导出材料单价ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入材料单价ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem76 = New System.Windows.Forms.ToolStripMenuItem()
        Me.视图WToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示全部ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示清单ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示分部以上清单ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示子分部以上清单ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示二级子分部以上ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.显示三级子分部ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.只显示定额ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator()
        Me.主窗体显示列设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem87 = New System.Windows.Forms.ToolStripMenuItem()
        Me.系统DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.软件设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator()
        Me.定额库维护ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.机械库维护ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.编辑换算库ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开发项目特征到备注ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem59 = New System.Windows.Forms.ToolStripMenuItem()
        Me.工具TToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.土石方状态转换系数表ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.人民币大小写转换系数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutZBMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportZBMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateZBMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutZJMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem65 = New System.Windows.Forms.ToolStripSeparator()
        Me.安吉投标文件检查ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem57 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem61 = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入PM招标文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出PM组价文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem70 = New System.Windows.Forms.ToolStripSeparator()
        Me.生成水利审价数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem44 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem80 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem81 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripSeparator()
        Me.打开电子招标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出电子招标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出电子投标文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.帮助HToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.帮助文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.操作视频ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem55 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem66 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem67 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem45 = New System.Windows.Forms.ToolStripSeparator()
        Me.软件注册ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于本软件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripSplitButton()
        Me.套单个定额ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.从已经存在的工程中导入定额ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip6 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.插入行ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除行ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip8 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TabControl3 = New System.Windows.Forms.TabControl()
        Me.TabPage29 = New System.Windows.Forms.TabPage()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage27 = New System.Windows.Forms.TabPage()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Grid8 = New FlexCell.Grid()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GridZB = New FlexCell.Grid()
        Me.RichTextBoxPrintCtrl1 = New RichTextBoxPrintCtrl.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.DomainUpDown1 = New System.Windows.Forms.DomainUpDown()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.DomainUpDown4 = New System.Windows.Forms.DomainUpDown()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.DomainUpDown5 = New System.Windows.Forms.DomainUpDown()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.DomainUpDown6 = New System.Windows.Forms.DomainUpDown()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.TabStrip1 = New Messir.Windows.Forms.TabStrip()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Grid9 = New FlexCell.Grid()
        Me.TabStrip2 = New Messir.Windows.Forms.TabStrip()
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer()
        Me.TabStrip3 = New Messir.Windows.Forms.TabStrip()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Grid3 = New FlexCell.Grid()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Grid5 = New FlexCell.Grid()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Grid4 = New FlexCell.Grid()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.CheckBox21 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.GroupBox28 = New System.Windows.Forms.GroupBox()
        Me.RJCSGRID = New FlexCell.Grid()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.BG_XT = New FlexCell.Grid()
        Me.BG_SJCL = New FlexCell.Grid()
        Me.BG_YYDJ = New FlexCell.Grid()
        Me.BG_XZJS = New FlexCell.Grid()
        Me.BG_DRWBDJ = New FlexCell.Grid()
        Me.Grid2 = New FlexCell.Grid()
        Me.Grid7 = New FlexCell.Grid()
        Me.bg_cg1 = New FlexCell.Grid()
        Me.GridE = New FlexCell.Grid()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton40 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton41 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TabStripButton1 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton2 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton3 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton4 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton5 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton6 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton7 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton8 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton9 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton11 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton12 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton13 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton14 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton10 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton15 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton16 = New Messir.Windows.Forms.TabStripButton()
        Me.TabStripButton17 = New Messir.Windows.Forms.TabStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel8 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel9 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel10 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel11 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ContextMenuStrip6.SuspendLayout()
        Me.ContextMenuStrip8.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabPage29.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage16.SuspendLayout()
        Me.TabPage15.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage27.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.TabStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.TabStrip2.SuspendLayout()
        Me.SplitContainer10.Panel1.SuspendLayout()
        Me.SplitContainer10.Panel2.SuspendLayout()
        Me.SplitContainer10.SuspendLayout()
        Me.TabStrip3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox28.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WToolStripMenuItem, Me.编辑EToolStripMenuItem, Me.工程PToolStripMenuItem, Me.价格ToolStripMenuItem, Me.视图WToolStripMenuItem, Me.系统DToolStripMenuItem, Me.工具TToolStripMenuItem, Me.帮助HToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1264, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'WToolStripMenuItem
        '
        Me.WToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新建工程ToolStripMenuItem, Me.打开工程ToolStripMenuItem, Me.打开华宇工程ToolStripMenuItem, Me.ToolStripMenuItem2, Me.保存工程ToolStripMenuItem, Me.另存工程ToolStripMenuItem, Me.ToolStripMenuItem47, Me.ToolStripMenuItem13, Me.ToolStripMenuItem3, Me.ToolStripMenuItem58, Me.ToolStripMenuItem68, Me.ToolStripMenuItem39, Me.ToolStripMenuItem4, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem5, Me.退出系统ToolStripMenuItem})
        Me.WToolStripMenuItem.Name = "WToolStripMenuItem"
        Me.WToolStripMenuItem.Text = "文件"
        '
        '新建工程ToolStripMenuItem
        '
        Me.新建工程ToolStripMenuItem.Name = "新建工程ToolStripMenuItem"
        Me.新建工程ToolStripMenuItem.Text = "新建工程"
        '
        '打开工程ToolStripMenuItem
        '
        Me.打开工程ToolStripMenuItem.Name = "打开工程ToolStripMenuItem"
        Me.打开工程ToolStripMenuItem.Text = "打开工程"
        '
        '打开华宇工程ToolStripMenuItem
        '
        Me.打开华宇工程ToolStripMenuItem.Name = "打开华宇工程ToolStripMenuItem"
        Me.打开华宇工程ToolStripMenuItem.Text = "打开华宇工程"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        '保存工程ToolStripMenuItem
        '
        Me.保存工程ToolStripMenuItem.Name = "保存工程ToolStripMenuItem"
        Me.保存工程ToolStripMenuItem.Text = "保存工程"
        '
        '另存工程ToolStripMenuItem
        '
        Me.另存工程ToolStripMenuItem.Name = "另存工程ToolStripMenuItem"
        Me.另存工程ToolStripMenuItem.Text = "另存工程"
        '
        'ToolStripMenuItem47
        '
        Me.ToolStripMenuItem47.Name = "ToolStripMenuItem47"
        Me.ToolStripMenuItem47.Text = "另存为模板"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Text = "另存为普通工程"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'ToolStripMenuItem58
        '
        Me.ToolStripMenuItem58.Name = "ToolStripMenuItem58"
        Me.ToolStripMenuItem58.Text = "工程加密"
        '
        'ToolStripMenuItem68
        '
        Me.ToolStripMenuItem68.Name = "ToolStripMenuItem68"
        Me.ToolStripMenuItem68.Text = "工程解锁"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Text = "绑定加密狗号"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Text = ""
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Text = ""
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Text = ""
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Text = ""
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Text = ""
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        '
        '退出系统ToolStripMenuItem
        '
        Me.退出系统ToolStripMenuItem.Name = "退出系统ToolStripMenuItem"
        Me.退出系统ToolStripMenuItem.Text = "退出系统"
        '
        '编辑EToolStripMenuItem
        '
        Me.编辑EToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.irToolStripMenuItem, Me.ToolStripMenuItem25, Me.删除一行ToolStripMenuItem, Me.ToolStripMenuItem11, Me.查找清单ToolStripMenuItem, Me.ToolStripMenuItem79, Me.ToolStripMenuItem12, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21, Me.ToolStripMenuItem69, Me.ToolStripMenuItem35, Me.ToolStripMenuItem1, Me.导入擎洲水利清单ToolStripMenuItem, Me.导出擎洲水利清单ToolStripMenuItem, Me.ToolStripMenuItem49, Me.ToolStripMenuItem48})
        Me.编辑EToolStripMenuItem.Name = "编辑EToolStripMenuItem"
        Me.编辑EToolStripMenuItem.Text = "编辑"
        '
        'irToolStripMenuItem
        '
        Me.irToolStripMenuItem.Name = "irToolStripMenuItem"
        Me.irToolStripMenuItem.Text = "插入多行"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Text = "添加多行"
        '
        '删除一行ToolStripMenuItem
        '
        Me.删除一行ToolStripMenuItem.Name = "删除一行ToolStripMenuItem"
        Me.删除一行ToolStripMenuItem.Text = "删除一行"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        '
        '查找清单ToolStripMenuItem
        '
        Me.查找清单ToolStripMenuItem.Name = "查找清单ToolStripMenuItem"
        Me.查找清单ToolStripMenuItem.Text = "查找清单"
        '
        'ToolStripMenuItem79
        '
        Me.ToolStripMenuItem79.Name = "ToolStripMenuItem79"
        Me.ToolStripMenuItem79.Text = "重排流水号"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Text = "锁定单元格"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Text = "解锁单元格"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Text = "分部节点解锁"
        '
        'ToolStripMenuItem69
        '
        Me.ToolStripMenuItem69.Name = "ToolStripMenuItem69"
        Me.ToolStripMenuItem69.Text = "批量设置技术条款编码"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "从Excel导入清单"
        '
        '导入擎洲水利清单ToolStripMenuItem
        '
        Me.导入擎洲水利清单ToolStripMenuItem.Name = "导入擎洲水利清单ToolStripMenuItem"
        Me.导入擎洲水利清单ToolStripMenuItem.Text = "导入擎洲水利清单"
        '
        '导出擎洲水利清单ToolStripMenuItem
        '
        Me.导出擎洲水利清单ToolStripMenuItem.Name = "导出擎洲水利清单ToolStripMenuItem"
        Me.导出擎洲水利清单ToolStripMenuItem.Text = "导出擎洲水利清单"
        '
        'ToolStripMenuItem49
        '
        Me.ToolStripMenuItem49.Name = "ToolStripMenuItem49"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Text = "升级为多标段"
        '
        '工程PToolStripMenuItem
        '
        Me.工程PToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.工程属性ToolStripMenuItem, Me.ToolStripMenuItem14, Me.工程费率ToolStripMenuItem, Me.ToolStripMenuItem15, Me.套取定额单个ToolStripMenuItem, Me.ToolStripMenuItem16, Me.导入已存在工程定额ToolStripMenuItem, Me.引用单价ToolStripMenuItem1, Me.ToolStripMenuItem50, Me.选择基数ToolStripMenuItem, Me.细部结构工程量ToolStripMenuItem, Me.ToolStripMenuItem46, Me.ToolStripMenuItem27, Me.统计分析ToolStripMenuItem})
        Me.工程PToolStripMenuItem.Name = "工程PToolStripMenuItem"
        Me.工程PToolStripMenuItem.Text = "工程"
        '
        '工程属性ToolStripMenuItem
        '
        Me.工程属性ToolStripMenuItem.Name = "工程属性ToolStripMenuItem"
        Me.工程属性ToolStripMenuItem.Text = "工程属性"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        '
        '工程费率ToolStripMenuItem
        '
        Me.工程费率ToolStripMenuItem.Name = "工程费率ToolStripMenuItem"
        Me.工程费率ToolStripMenuItem.Text = "工程费率"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        '
        '套取定额单个ToolStripMenuItem
        '
        Me.套取定额单个ToolStripMenuItem.Name = "套取定额单个ToolStripMenuItem"
        Me.套取定额单个ToolStripMenuItem.Text = "套取定额(单个)"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        '
        '导入已存在工程定额ToolStripMenuItem
        '
        Me.导入已存在工程定额ToolStripMenuItem.Name = "导入已存在工程定额ToolStripMenuItem"
        Me.导入已存在工程定额ToolStripMenuItem.Text = "导入已存在工程定额"
        '
        '引用单价ToolStripMenuItem1
        '
        Me.引用单价ToolStripMenuItem1.Name = "引用单价ToolStripMenuItem1"
        Me.引用单价ToolStripMenuItem1.Text = "引用单价"
        '
        'ToolStripMenuItem50
        '
        Me.ToolStripMenuItem50.Name = "ToolStripMenuItem50"
        Me.ToolStripMenuItem50.Text = "批量引用单价"
        '
        '选择基数ToolStripMenuItem
        '
        Me.选择基数ToolStripMenuItem.Name = "选择基数ToolStripMenuItem"
        Me.选择基数ToolStripMenuItem.Text = "选择基数"
        '
        '细部结构工程量ToolStripMenuItem
        '
        Me.细部结构工程量ToolStripMenuItem.Name = "细部结构工程量ToolStripMenuItem"
        Me.细部结构工程量ToolStripMenuItem.Text = "细部结构工程量"
        '
        'ToolStripMenuItem46
        '
        Me.ToolStripMenuItem46.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.监理单位设施费ToolStripMenuItem, Me.监理人员经常费ToolStripMenuItem})
        Me.ToolStripMenuItem46.Name = "ToolStripMenuItem46"
        Me.ToolStripMenuItem46.Text = "独立费用"
        '
        '监理单位设施费ToolStripMenuItem
        '
        Me.监理单位设施费ToolStripMenuItem.Name = "监理单位设施费ToolStripMenuItem"
        Me.监理单位设施费ToolStripMenuItem.Text = "独立费-监理单位设施费"
        '
        '监理人员经常费ToolStripMenuItem
        '
        Me.监理人员经常费ToolStripMenuItem.Name = "监理人员经常费ToolStripMenuItem"
        Me.监理人员经常费ToolStripMenuItem.Text = "独立费-监理人员经常费"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        '
        '统计分析ToolStripMenuItem
        '
        Me.统计分析ToolStripMenuItem.Name = "统计分析ToolStripMenuItem"
        Me.统计分析ToolStripMenuItem.Text = "统计分析"
        '
        '价格ToolStripMenuItem
        '
        Me.价格ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.人工材料ToolStripMenuItem, Me.人工价格ToolStripMenuItem, Me.ToolStripMenuItem62, Me.ToolStripMenuItem63, Me.ToolStripMenuItem64, Me.机械台班ToolStripMenuItem, Me.混凝土砂浆ToolStripMenuItem, Me.ToolStripMenuItem17, Me.风水电ToolStripMenuItem, Me.ToolStripMenuItem34, Me.ToolStripMenuItem40, Me.ToolStripMenuItem18, Me.导出材料单价ToolStripMenuItem, Me.导入材料单价ToolStripMenuItem, Me.ToolStripSeparator18, Me.ToolStripMenuItem76})
        Me.价格ToolStripMenuItem.Name = "价格ToolStripMenuItem"
        Me.价格ToolStripMenuItem.Text = "价格"
        '
        '人工材料ToolStripMenuItem
        '
        Me.人工材料ToolStripMenuItem.Name = "人工材料ToolStripMenuItem"
        Me.人工材料ToolStripMenuItem.Text = "人工材料"
        '
        '人工价格ToolStripMenuItem
        '
        Me.人工价格ToolStripMenuItem.Name = "人工价格ToolStripMenuItem"
        Me.人工价格ToolStripMenuItem.Text = "人工价格"
        '
        'ToolStripMenuItem62
        '
        Me.ToolStripMenuItem62.Name = "ToolStripMenuItem62"
        Me.ToolStripMenuItem62.Text = "砂石料类材料"
        '
        'ToolStripMenuItem63
        '
        Me.ToolStripMenuItem63.Name = "ToolStripMenuItem63"
        Me.ToolStripMenuItem63.Text = "混凝土类材料"
        '
        'ToolStripMenuItem64
        '
        Me.ToolStripMenuItem64.Name = "ToolStripMenuItem64"
        Me.ToolStripMenuItem64.Text = "预制构件类材料"
        '
        '机械台班ToolStripMenuItem
        '
        Me.机械台班ToolStripMenuItem.Name = "机械台班ToolStripMenuItem"
        Me.机械台班ToolStripMenuItem.Text = "机械台班"
        '
        '混凝土砂浆ToolStripMenuItem
        '
        Me.混凝土砂浆ToolStripMenuItem.Name = "混凝土砂浆ToolStripMenuItem"
        Me.混凝土砂浆ToolStripMenuItem.Text = "混凝土砂浆"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        '
        '风水电ToolStripMenuItem
        '
        Me.风水电ToolStripMenuItem.Name = "风水电ToolStripMenuItem"
        Me.风水电ToolStripMenuItem.Text = "风水电"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Text = "风价"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Text = "水价"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        '
        '导出材料单价ToolStripMenuItem
        '
        Me.导出材料单价ToolStripMenuItem.Name = "导出材料单价ToolStripMenuItem"
        Me.导出材料单价ToolStripMenuItem.Text = "导出材料单价"
        '
        '导入材料单价ToolStripMenuItem
        '
        Me.导入材料单价ToolStripMenuItem.Name = "导入材料单价ToolStripMenuItem"
        Me.导入材料单价ToolStripMenuItem.Text = "导入材料单价"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        '
        'ToolStripMenuItem76
        '
        Me.ToolStripMenuItem76.Name = "ToolStripMenuItem76"
        Me.ToolStripMenuItem76.Text = "基础材料设置"
        '
        '视图WToolStripMenuItem
        '
        Me.视图WToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.显示全部ToolStripMenuItem, Me.显示清单ToolStripMenuItem, Me.显示分部以上清单ToolStripMenuItem, Me.显示子分部以上清单ToolStripMenuItem, Me.显示二级子分部以上ToolStripMenuItem, Me.显示三级子分部ToolStripMenuItem, Me.只显示定额ToolStripMenuItem, Me.ToolStripMenuItem19, Me.主窗体显示列设置ToolStripMenuItem, Me.ToolStripMenuItem23, Me.ToolStripMenuItem87})
        Me.视图WToolStripMenuItem.Name = "视图WToolStripMenuItem"
        Me.视图WToolStripMenuItem.Text = "视图"
        '
        '显示全部ToolStripMenuItem
        '
        Me.显示全部ToolStripMenuItem.Name = "显示全部ToolStripMenuItem"
        Me.显示全部ToolStripMenuItem.Text = "显示全部"
        '
        '显示清单ToolStripMenuItem
        '
        Me.显示清单ToolStripMenuItem.Name = "显示清单ToolStripMenuItem"
        Me.显示清单ToolStripMenuItem.Text = "显示清单"
        '
        '显示分部以上清单ToolStripMenuItem
        '
        Me.显示分部以上清单ToolStripMenuItem.Name = "显示分部以上清单ToolStripMenuItem"
        Me.显示分部以上清单ToolStripMenuItem.Text = "显示分部以上清单"
        '
        '显示子分部以上清单ToolStripMenuItem
        '
        Me.显示子分部以上清单ToolStripMenuItem.Name = "显示子分部以上清单ToolStripMenuItem"
        Me.显示子分部以上清单ToolStripMenuItem.Text = "显示子分部以上清单"
        '
        '显示二级子分部以上ToolStripMenuItem
        '
        Me.显示二级子分部以上ToolStripMenuItem.Name = "显示二级子分部以上ToolStripMenuItem"
        Me.显示二级子分部以上ToolStripMenuItem.Text = "显示二级子分部以上"
        '
        '显示三级子分部ToolStripMenuItem
        '
        Me.显示三级子分部ToolStripMenuItem.Name = "显示三级子分部ToolStripMenuItem"
        Me.显示三级子分部ToolStripMenuItem.Text = "显示三级子分部"
        '
        '只显示定额ToolStripMenuItem
        '
        Me.只显示定额ToolStripMenuItem.Name = "只显示定额ToolStripMenuItem"
        Me.只显示定额ToolStripMenuItem.Text = "只显示定额"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        '
        '主窗体显示列设置ToolStripMenuItem
        '
        Me.主窗体显示列设置ToolStripMenuItem.Name = "主窗体显示列设置ToolStripMenuItem"
        Me.主窗体显示列设置ToolStripMenuItem.Text = "主窗体显示列设置"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem24, Me.ToolStripMenuItem26})
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Text = "配色方案"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Text = "经典方案"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Text = "分级方案"
        '
        'ToolStripMenuItem87
        '
        Me.ToolStripMenuItem87.Name = "ToolStripMenuItem87"
        Me.ToolStripMenuItem87.Text = "风格设置"
        '
        '系统DToolStripMenuItem
        '
        Me.系统DToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.软件设置ToolStripMenuItem, Me.ToolStripMenuItem41, Me.ToolStripMenuItem22, Me.定额库维护ToolStripMenuItem, Me.机械库维护ToolStripMenuItem, Me.编辑换算库ToolStripMenuItem, Me.ToolStripMenuItem33, Me.ToolStripMenuItem42, Me.ToolStripMenuItem59})
        Me.系统DToolStripMenuItem.Name = "系统DToolStripMenuItem"
        Me.系统DToolStripMenuItem.Text = "系统"
        '
        '软件设置ToolStripMenuItem
        '
        Me.软件设置ToolStripMenuItem.Name = "软件设置ToolStripMenuItem"
        Me.软件设置ToolStripMenuItem.Text = "软件设置"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Text = "软件地区"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        '
        '定额库维护ToolStripMenuItem
        '
        Me.定额库维护ToolStripMenuItem.Name = "定额库维护ToolStripMenuItem"
        Me.定额库维护ToolStripMenuItem.Text = "定额库维护"
        '
        '机械库维护ToolStripMenuItem
        '
        Me.机械库维护ToolStripMenuItem.Name = "机械库维护ToolStripMenuItem"
        Me.机械库维护ToolStripMenuItem.Text = "机械库维护"
        '
        '编辑换算库ToolStripMenuItem
        '
        Me.编辑换算库ToolStripMenuItem.Name = "编辑换算库ToolStripMenuItem"
        Me.编辑换算库ToolStripMenuItem.Text = "编辑换算库"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开发项目特征到备注ToolStripMenuItem})
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Text = "开发"
        '
        '开发项目特征到备注ToolStripMenuItem
        '
        Me.开发项目特征到备注ToolStripMenuItem.Name = "开发项目特征到备注ToolStripMenuItem"
        Me.开发项目特征到备注ToolStripMenuItem.Text = "开发项目特征到备注"
        '
        'ToolStripMenuItem59
        '
        Me.ToolStripMenuItem59.Name = "ToolStripMenuItem59"
        Me.ToolStripMenuItem59.Text = "开发工具"
        '
        '工具TToolStripMenuItem
        '
        Me.工具TToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.土石方状态转换系数表ToolStripMenuItem, Me.人民币大小写转换系数ToolStripMenuItem, Me.ToolStripMenuItem29, Me.ToolStripMenuItem28, Me.ToolStripMenuItem56, Me.ToolStripMenuItem65, Me.安吉投标文件检查ToolStripMenuItem, Me.ToolStripMenuItem57, Me.ToolStripMenuItem61, Me.ToolStripMenuItem30, Me.打开电子招标ToolStripMenuItem, Me.导出电子招标ToolStripMenuItem, Me.导出电子投标文件ToolStripMenuItem})
        Me.工具TToolStripMenuItem.Name = "工具TToolStripMenuItem"
        Me.工具TToolStripMenuItem.Text = "工具"
        '
        '土石方状态转换系数表ToolStripMenuItem
        '
        Me.土石方状态转换系数表ToolStripMenuItem.Name = "土石方状态转换系数表ToolStripMenuItem"
        Me.土石方状态转换系数表ToolStripMenuItem.Text = "土石方状态转换系数表"
        '
        '人民币大小写转换系数ToolStripMenuItem
        '
        Me.人民币大小写转换系数ToolStripMenuItem.Name = "人民币大小写转换系数ToolStripMenuItem"
        Me.人民币大小写转换系数ToolStripMenuItem.Text = "人民币大小写转换"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Text = "Excel合并"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        '
        'ToolStripMenuItem56
        '
        Me.ToolStripMenuItem56.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OutZBMenuItem, Me.ImportZBMenuItem, Me.UpdateZBMenuItem, Me.OutZJMenuItem})
        Me.ToolStripMenuItem56.Name = "ToolStripMenuItem56"
        Me.ToolStripMenuItem56.Text = "电子招投标"
        '
        'OutZBMenuItem
        '
        Me.OutZBMenuItem.Name = "OutZBMenuItem"
        Me.OutZBMenuItem.Text = "导出招标文件"
        '
        'ImportZBMenuItem
        '
        Me.ImportZBMenuItem.Name = "ImportZBMenuItem"
        Me.ImportZBMenuItem.Text = "导入招标文件"
        '
        'UpdateZBMenuItem
        '
        Me.UpdateZBMenuItem.Name = "UpdateZBMenuItem"
        Me.UpdateZBMenuItem.Text = "更新招标文件"
        '
        'OutZJMenuItem
        '
        Me.OutZJMenuItem.Name = "OutZJMenuItem"
        Me.OutZJMenuItem.Text = "导出投标文件"
        '
        'ToolStripMenuItem65
        '
        Me.ToolStripMenuItem65.Name = "ToolStripMenuItem65"
        '
        '安吉投标文件检查ToolStripMenuItem
        '
        Me.安吉投标文件检查ToolStripMenuItem.Name = "安吉投标文件检查ToolStripMenuItem"
        Me.安吉投标文件检查ToolStripMenuItem.Text = "安吉投标文件检查"
        '
        'ToolStripMenuItem57
        '
        Me.ToolStripMenuItem57.Name = "ToolStripMenuItem57"
        '
        'ToolStripMenuItem61
        '
        Me.ToolStripMenuItem61.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导入PM招标文件ToolStripMenuItem, Me.导出PM组价文件ToolStripMenuItem, Me.ToolStripMenuItem70, Me.生成水利审价数据ToolStripMenuItem, Me.ToolStripMenuItem44, Me.ToolStripMenuItem80, Me.ToolStripMenuItem81})
        Me.ToolStripMenuItem61.Name = "ToolStripMenuItem61"
        Me.ToolStripMenuItem61.Text = "数据交换"
        '
        '导入PM招标文件ToolStripMenuItem
        '
        Me.导入PM招标文件ToolStripMenuItem.Name = "导入PM招标文件ToolStripMenuItem"
        Me.导入PM招标文件ToolStripMenuItem.Text = "导入PM招标文件"
        '
        '导出PM组价文件ToolStripMenuItem
        '
        Me.导出PM组价文件ToolStripMenuItem.Name = "导出PM组价文件ToolStripMenuItem"
        Me.导出PM组价文件ToolStripMenuItem.Text = "导出PM组价文件"
        '
        'ToolStripMenuItem70
        '
        Me.ToolStripMenuItem70.Name = "ToolStripMenuItem70"
        '
        '生成水利审价数据ToolStripMenuItem
        '
        Me.生成水利审价数据ToolStripMenuItem.Name = "生成水利审价数据ToolStripMenuItem"
        Me.生成水利审价数据ToolStripMenuItem.Text = "生成水利审价数据"
        '
        'ToolStripMenuItem44
        '
        Me.ToolStripMenuItem44.Name = "ToolStripMenuItem44"
        '
        'ToolStripMenuItem80
        '
        Me.ToolStripMenuItem80.Name = "ToolStripMenuItem80"
        Me.ToolStripMenuItem80.Text = "数据导出"
        '
        'ToolStripMenuItem81
        '
        Me.ToolStripMenuItem81.Name = "ToolStripMenuItem81"
        Me.ToolStripMenuItem81.Text = "数据导入"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        '
        '打开电子招标ToolStripMenuItem
        '
        Me.打开电子招标ToolStripMenuItem.Name = "打开电子招标ToolStripMenuItem"
        Me.打开电子招标ToolStripMenuItem.Text = "打开电子招标"
        '
        '导出电子招标ToolStripMenuItem
        '
        Me.导出电子招标ToolStripMenuItem.Name = "导出电子招标ToolStripMenuItem"
        Me.导出电子招标ToolStripMenuItem.Text = "导出电子招标"
        '
        '导出电子投标文件ToolStripMenuItem
        '
        Me.导出电子投标文件ToolStripMenuItem.Name = "导出电子投标文件ToolStripMenuItem"
        Me.导出电子投标文件ToolStripMenuItem.Text = "导出电子投标文件"
        '
        '帮助HToolStripMenuItem
        '
        Me.帮助HToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.帮助文件ToolStripMenuItem, Me.操作视频ToolStripMenuItem, Me.ToolStripMenuItem60, Me.ToolStripMenuItem51, Me.ToolStripMenuItem36, Me.ToolStripMenuItem43, Me.ToolStripMenuItem67, Me.ToolStripSeparator3, Me.ToolStripMenuItem45, Me.软件注册ToolStripMenuItem, Me.关于本软件ToolStripMenuItem})
        Me.帮助HToolStripMenuItem.Name = "帮助HToolStripMenuItem"
        Me.帮助HToolStripMenuItem.Text = "帮助"
        '
        '帮助文件ToolStripMenuItem
        '
        Me.帮助文件ToolStripMenuItem.Name = "帮助文件ToolStripMenuItem"
        Me.帮助文件ToolStripMenuItem.Text = "帮助文件"
        '
        '操作视频ToolStripMenuItem
        '
        Me.操作视频ToolStripMenuItem.Name = "操作视频ToolStripMenuItem"
        Me.操作视频ToolStripMenuItem.Text = "操作视频"
        '
        'ToolStripMenuItem60
        '
        Me.ToolStripMenuItem60.Name = "ToolStripMenuItem60"
        Me.ToolStripMenuItem60.Text = "在线帮助"
        '
        'ToolStripMenuItem51
        '
        Me.ToolStripMenuItem51.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem52, Me.ToolStripMenuItem53, Me.ToolStripMenuItem54, Me.ToolStripMenuItem55, Me.ToolStripMenuItem66})
        Me.ToolStripMenuItem51.Name = "ToolStripMenuItem51"
        Me.ToolStripMenuItem51.Text = "技术支持"
        '
        'ToolStripMenuItem52
        '
        Me.ToolStripMenuItem52.Name = "ToolStripMenuItem52"
        Me.ToolStripMenuItem52.Text = "常见问题"
        '
        'ToolStripMenuItem53
        '
        Me.ToolStripMenuItem53.Name = "ToolStripMenuItem53"
        Me.ToolStripMenuItem53.Text = "在线提问"
        '
        'ToolStripMenuItem54
        '
        Me.ToolStripMenuItem54.Name = "ToolStripMenuItem54"
        Me.ToolStripMenuItem54.Text = "技术文章"
        '
        'ToolStripMenuItem55
        '
        Me.ToolStripMenuItem55.Name = "ToolStripMenuItem55"
        Me.ToolStripMenuItem55.Text = "视频教程"
        '
        'ToolStripMenuItem66
        '
        Me.ToolStripMenuItem66.Name = "ToolStripMenuItem66"
        Me.ToolStripMenuItem66.Text = "用户交流"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Text = "软件下载"
        '
        'ToolStripMenuItem67
        '
        Me.ToolStripMenuItem67.Name = "ToolStripMenuItem67"
        Me.ToolStripMenuItem67.Text = "更新记录"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'ToolStripMenuItem45
        '
        Me.ToolStripMenuItem45.Name = "ToolStripMenuItem45"
        '
        '软件注册ToolStripMenuItem
        '
        Me.软件注册ToolStripMenuItem.Name = "软件注册ToolStripMenuItem"
        Me.软件注册ToolStripMenuItem.Text = "软件注册"
        '
        '关于本软件ToolStripMenuItem
        '
        Me.关于本软件ToolStripMenuItem.Name = "关于本软件ToolStripMenuItem"
        Me.关于本软件ToolStripMenuItem.Text = "关于本软件"
        '
        'ContextMenuStrip6
        '
        Me.ContextMenuStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.插入行ToolStripMenuItem1, Me.删除行ToolStripMenuItem1})
        Me.ContextMenuStrip6.Name = "ContextMenuStrip6"
        Me.ContextMenuStrip6.Size = New System.Drawing.Size(150, 70)
        '
        '插入行ToolStripMenuItem1
        '
        Me.插入行ToolStripMenuItem1.Name = "插入行ToolStripMenuItem1"
        Me.插入行ToolStripMenuItem1.Text = "插入行"
        '
        '删除行ToolStripMenuItem1
        '
        Me.删除行ToolStripMenuItem1.Name = "删除行ToolStripMenuItem1"
        Me.删除行ToolStripMenuItem1.Text = "删除行"
        '
        'ContextMenuStrip8
        '
        Me.ContextMenuStrip8.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem31, Me.ToolStripMenuItem32, Me.ToolStripSeparator6})
        Me.ContextMenuStrip8.Name = "ContextMenuStrip8"
        Me.ContextMenuStrip8.Size = New System.Drawing.Size(150, 70)
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Text = "修改费率标识"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripSeparator1, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton40, Me.ToolStripButton41, Me.ToolStripSeparator2, Me.ToolStripButton11, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripSeparator4, Me.ToolStripButton15, Me.ToolStripButton23, Me.ToolStripButton24, Me.ToolStripButton26, Me.ToolStripSeparator7, Me.ToolStripButton22, Me.ToolStripButton12, Me.ToolStripButton4, Me.ToolStripButton8, Me.ToolStripSeparator5, Me.ToolStripTextBox1, Me.ToolStripButton1, Me.ToolStripSeparator15, Me.ToolStripLabel1, Me.ToolStripSeparator8, Me.ToolStripTextBox2, Me.ToolStripButton13, Me.ToolStripSeparator9})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Size = New System.Drawing.Size(1264, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Text = "新建"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Text = "打开"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Text = "保存"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Text = "复制"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Text = "粘贴"
        '
        'ToolStripButton40
        '
        Me.ToolStripButton40.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton40.Name = "ToolStripButton40"
        Me.ToolStripButton40.Text = "后退"
        '
        'ToolStripButton41
        '
        Me.ToolStripButton41.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton41.Name = "ToolStripButton41"
        Me.ToolStripButton41.Text = "前进"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem37, Me.ToolStripMenuItem38})
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Text = "插入行"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Text = "插入行"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Text = "添加同级"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Text = "添加行"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Text = "删除行"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Text = "上移"
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton23.Name = "ToolStripButton23"
        Me.ToolStripButton23.Text = "下移"
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton24.Name = "ToolStripButton24"
        Me.ToolStripButton24.Text = "升级"
        '
        'ToolStripButton26
        '
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton26.Name = "ToolStripButton26"
        Me.ToolStripButton26.Text = "降级"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'ToolStripButton22
        '
        Me.ToolStripButton22.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.套单个定额ToolStripMenuItem, Me.从已经存在的工程中导入定额ToolStripMenuItem})
        Me.ToolStripButton22.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton22.Name = "ToolStripButton22"
        Me.ToolStripButton22.Text = "套定额"
        '
        '套单个定额ToolStripMenuItem
        '
        Me.套单个定额ToolStripMenuItem.Name = "套单个定额ToolStripMenuItem"
        Me.套单个定额ToolStripMenuItem.Text = "套单个定额"
        '
        '从已经存在的工程中导入定额ToolStripMenuItem
        '
        Me.从已经存在的工程中导入定额ToolStripMenuItem.Name = "从已经存在的工程中导入定额ToolStripMenuItem"
        Me.从已经存在的工程中导入定额ToolStripMenuItem.Text = "从已经存在的工程中导入定额"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Text = "重新计算"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Text = "更新机械台班"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Text = "检查"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(120, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Text = "查找"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "总价="
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(120, 25)
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Text = "搜索帮助"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton5, Me.ToolStripSeparator12})
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 17)
        Me.ToolStrip2.Size = New System.Drawing.Size(294, 25)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Text = "插入时间"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        '
        'TabStrip1
        '
        Me.TabStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TabStripButton1, Me.TabStripButton2, Me.TabStripButton3, Me.TabStripButton4, Me.TabStripButton5, Me.TabStripButton6, Me.TabStripButton7})
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabStrip1.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip1.Size = New System.Drawing.Size(1256, 27)
        Me.TabStrip1.TabIndex = 0
        Me.TabStrip1.Text = "TabStrip1"
        '
        'TabStripButton1
        '
        Me.TabStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton1.Checked = True
        Me.TabStripButton1.Name = "TabStripButton1"
        Me.TabStripButton1.Text = "材料库"
        '
        'TabStripButton2
        '
        Me.TabStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton2.Name = "TabStripButton2"
        Me.TabStripButton2.Text = "机械库"
        '
        'TabStripButton3
        '
        Me.TabStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton3.Name = "TabStripButton3"
        Me.TabStripButton3.Text = "混凝土库"
        '
        'TabStripButton4
        '
        Me.TabStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton4.Name = "TabStripButton4"
        Me.TabStripButton4.Text = "人工单价"
        '
        'TabStripButton5
        '
        Me.TabStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton5.Name = "TabStripButton5"
        Me.TabStripButton5.Text = "电价"
        '
        'TabStripButton6
        '
        Me.TabStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton6.Name = "TabStripButton6"
        Me.TabStripButton6.Text = "风价"
        '
        'TabStripButton7
        '
        Me.TabStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton7.Name = "TabStripButton7"
        Me.TabStripButton7.Text = "水价"
        '
        'TabStrip2
        '
        Me.TabStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TabStripButton8, Me.TabStripButton9, Me.TabStripButton11, Me.TabStripButton12, Me.TabStripButton13, Me.TabStripButton14})
        Me.TabStrip2.Name = "TabStrip2"
        Me.TabStrip2.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip2.Size = New System.Drawing.Size(1256, 27)
        Me.TabStrip2.TabIndex = 0
        Me.TabStrip2.Text = "TabStrip2"
        '
        'TabStripButton8
        '
        Me.TabStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton8.Checked = True
        Me.TabStripButton8.Name = "TabStripButton8"
        Me.TabStripButton8.Text = "编制说明"
        '
        'TabStripButton9
        '
        Me.TabStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton9.Name = "TabStripButton9"
        Me.TabStripButton9.Text = "融资利息"
        '
        'TabStripButton11
        '
        Me.TabStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton11.Name = "TabStripButton11"
        Me.TabStripButton11.Text = "甲供材料"
        '
        'TabStripButton12
        '
        Me.TabStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton12.Name = "TabStripButton12"
        Me.TabStripButton12.Text = "甲供机械"
        '
        'TabStripButton13
        '
        Me.TabStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton13.Name = "TabStripButton13"
        Me.TabStripButton13.Text = "计日工"
        '
        'TabStripButton14
        '
        Me.TabStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton14.Name = "TabStripButton14"
        Me.TabStripButton14.Text = "分年投资"
        '
        'TabStrip3
        '
        Me.TabStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TabStripButton10, Me.TabStripButton15, Me.TabStripButton16, Me.TabStripButton17})
        Me.TabStrip3.Name = "TabStrip3"
        Me.TabStrip3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabStrip3.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip3.Size = New System.Drawing.Size(1256, 27)
        Me.TabStrip3.TabIndex = 0
        Me.TabStrip3.Text = "TabStrip3"
        '
        'TabStripButton10
        '
        Me.TabStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton10.Checked = True
        Me.TabStripButton10.Name = "TabStripButton10"
        Me.TabStripButton10.Text = "表格算量"
        '
        'TabStripButton15
        '
        Me.TabStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton15.Name = "TabStripButton15"
        Me.TabStripButton15.Text = "费用计算"
        '
        'TabStripButton16
        '
        Me.TabStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton16.Name = "TabStripButton16"
        Me.TabStripButton16.Text = "造价审核"
        '
        'TabStripButton17
        '
        Me.TabStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TabStripButton17.Name = "TabStripButton17"
        Me.TabStripButton17.Text = "档案存档"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel7, Me.ToolStripStatusLabel8, Me.ToolStripStatusLabel9, Me.ToolStripStatusLabel10, Me.ToolStripStatusLabel11, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 739)
        Me.StatusStrip1.Size = New System.Drawing.Size(1264, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.IsLink = True
        Me.ToolStripStatusLabel1.Text = "擎洲软件"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Text = "版本"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Spring = True
        Me.ToolStripStatusLabel5.Text = "就绪"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Text = ""
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Text = ""
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Text = ""
        '
        'ToolStripStatusLabel7
        '
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Text = ""
        '
        'ToolStripStatusLabel8
        '
        Me.ToolStripStatusLabel8.Name = "ToolStripStatusLabel8"
        Me.ToolStripStatusLabel8.Text = ""
        '
        'ToolStripStatusLabel9
        '
        Me.ToolStripStatusLabel9.Name = "ToolStripStatusLabel9"
        Me.ToolStripStatusLabel9.Text = ""
        '
        'ToolStripStatusLabel10
        '
        Me.ToolStripStatusLabel10.Name = "ToolStripStatusLabel10"
        Me.ToolStripStatusLabel10.Text = ""
        '
        'ToolStripStatusLabel11
        '
        Me.ToolStripStatusLabel11.Name = "ToolStripStatusLabel11"
        Me.ToolStripStatusLabel11.Text = ""
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabPage29)
        Me.TabControl3.Controls.Add(Me.TabPage7)
        Me.TabControl3.Controls.Add(Me.TabPage16)
        Me.TabControl3.Controls.Add(Me.TabPage15)
        Me.TabControl3.Controls.Add(Me.TabPage5)
        Me.TabControl3.Controls.Add(Me.TabPage27)
        Me.TabControl3.Controls.Add(Me.TabPage13)
        Me.TabControl3.Controls.Add(Me.TabPage3)
        Me.TabControl3.Controls.Add(Me.TabPage1)
        Me.TabControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl3.Location = New System.Drawing.Point(0, 74)
        Me.TabControl3.Size = New System.Drawing.Size(1264, 665)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.TabIndex = 3
        '
        'TabPage29
        '
        Me.TabPage29.Controls.Add(Me.Grid8)
        Me.TabPage29.Controls.Add(Me.TabControl1)
        Me.TabPage29.Controls.Add(Me.Panel2)
        Me.TabPage29.Location = New System.Drawing.Point(4, 22)
        Me.TabPage29.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage29.Name = "TabPage29"
        Me.TabPage29.TabIndex = 0
        Me.TabPage29.Text = "工程属性"
        Me.TabPage29.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.TabIndex = 1
        Me.TabPage7.Text = "工程费率"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TabPage16
        '
        Me.TabPage16.Controls.Add(Me.SplitContainer4)
        Me.TabPage16.Location = New System.Drawing.Point(4, 22)
        Me.TabPage16.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage16.Name = "TabPage16"
        Me.TabPage16.TabIndex = 2
        Me.TabPage16.Text = "价格"
        Me.TabPage16.UseVisualStyleBackColor = True
        '
        'TabPage15
        '
        Me.TabPage15.Location = New System.Drawing.Point(4, 22)
        Me.TabPage15.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.TabIndex = 3
        Me.TabPage15.Text = "项目清单"
        Me.TabPage15.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "基础单价"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage27
        '
        Me.TabPage27.Controls.Add(Me.Panel9)
        Me.TabPage27.Controls.Add(Me.TabStrip2)
        Me.TabPage27.Location = New System.Drawing.Point(4, 22)
        Me.TabPage27.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage27.Name = "TabPage27"
        Me.TabPage27.TabIndex = 5
        Me.TabPage27.Text = "附表"
        Me.TabPage27.UseVisualStyleBackColor = True
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.SplitContainer10)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.TabIndex = 6
        Me.TabPage13.Text = "辅助工具"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.TabIndex = 7
        Me.TabPage3.Text = "软件设置"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Size = New System.Drawing.Size(1256, 639)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.TabIndex = 8
        Me.TabPage1.Text = "报表"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Grid8
        '
        Me.Grid8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid8.Location = New System.Drawing.Point(0, 0)
        Me.Grid8.Size = New System.Drawing.Size(656, 639)
        Me.Grid8.Name = "Grid8"
        Me.Grid8.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TabControl1.Location = New System.Drawing.Point(656, 0)
        Me.TabControl1.Size = New System.Drawing.Size(300, 639)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GridZB)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Size = New System.Drawing.Size(292, 613)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "招标信息"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RichTextBoxPrintCtrl1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Size = New System.Drawing.Size(292, 613)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "招标说明"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GridZB
        '
        Me.GridZB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridZB.Location = New System.Drawing.Point(0, 0)
        Me.GridZB.Size = New System.Drawing.Size(292, 613)
        Me.GridZB.Name = "GridZB"
        Me.GridZB.TabIndex = 0
        '
        'RichTextBoxPrintCtrl1
        '
        Me.RichTextBoxPrintCtrl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBoxPrintCtrl1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBoxPrintCtrl1.Size = New System.Drawing.Size(292, 613)
        Me.RichTextBoxPrintCtrl1.Name = "RichTextBoxPrintCtrl1"
        Me.RichTextBoxPrintCtrl1.TabIndex = 0
        Me.RichTextBoxPrintCtrl1.Text = ""
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox9)
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.GroupBox11)
        Me.Panel2.Controls.Add(Me.GroupBox7)
        Me.Panel2.Controls.Add(Me.GroupBox6)
        Me.Panel2.AutoScroll = True
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(956, 0)
        Me.Panel2.Size = New System.Drawing.Size(300, 639)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.TabIndex = 2
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.TextBox2)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox9.Location = New System.Drawing.Point(0, 470)
        Me.GroupBox9.Size = New System.Drawing.Size(300, 90)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabIndex = 4
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "投标报价"
        Me.GroupBox9.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox2.Location = New System.Drawing.Point(3, 17)
        Me.TextBox2.Multiline = True
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(294, 70)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TextBox1)
        Me.GroupBox5.Controls.Add(Me.ToolStrip2)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Location = New System.Drawing.Point(0, 330)
        Me.GroupBox5.Size = New System.Drawing.Size(300, 140)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "工作笔记"
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(3, 42)
        Me.TextBox1.Multiline = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(294, 95)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.TabIndex = 1
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label3)
        Me.GroupBox11.Controls.Add(Me.ComboBox2)
        Me.GroupBox11.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox11.Location = New System.Drawing.Point(0, 280)
        Me.GroupBox11.Size = New System.Drawing.Size(300, 50)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabIndex = 2
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "计税规则"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 22)
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "计税方式"
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(80, 18)
        Me.ComboBox2.Size = New System.Drawing.Size(200, 20)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.TabIndex = 1
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label36)
        Me.GroupBox7.Controls.Add(Me.DomainUpDown1)
        Me.GroupBox7.Controls.Add(Me.Label60)
        Me.GroupBox7.Controls.Add(Me.DomainUpDown4)
        Me.GroupBox7.Controls.Add(Me.Label61)
        Me.GroupBox7.Controls.Add(Me.DomainUpDown5)
        Me.GroupBox7.Controls.Add(Me.Label62)
        Me.GroupBox7.Controls.Add(Me.DomainUpDown6)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox7.Location = New System.Drawing.Point(0, 150)
        Me.GroupBox7.Size = New System.Drawing.Size(300, 130)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "小数点位设置"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(8, 24)
        Me.Label36.Size = New System.Drawing.Size(77, 12)
        Me.Label36.Name = "Label36"
        Me.Label36.TabIndex = 0
        Me.Label36.Text = "工程量小数位"
        '
        'DomainUpDown1
        '
        Me.DomainUpDown1.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.DomainUpDown1.Location = New System.Drawing.Point(120, 20)
        Me.DomainUpDown1.Size = New System.Drawing.Size(80, 21)
        Me.DomainUpDown1.Name = "DomainUpDown1"
        Me.DomainUpDown1.TabIndex = 1
        Me.DomainUpDown1.Text = "2"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(8, 50)
        Me.Label60.Size = New System.Drawing.Size(77, 12)
        Me.Label60.Name = "Label60"
        Me.Label60.TabIndex = 0
        Me.Label60.Text = "单价小数位"
        '
        'DomainUpDown4
        '
        Me.DomainUpDown4.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.DomainUpDown4.Location = New System.Drawing.Point(120, 46)
        Me.DomainUpDown4.Size = New System.Drawing.Size(80, 21)
        Me.DomainUpDown4.Name = "DomainUpDown4"
        Me.DomainUpDown4.TabIndex = 1
        Me.DomainUpDown4.Text = "2"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(8, 76)
        Me.Label61.Size = New System.Drawing.Size(77, 12)
        Me.Label61.Name = "Label61"
        Me.Label61.TabIndex = 0
        Me.Label61.Text = "合价小数位"
        '
        'DomainUpDown5
        '
        Me.DomainUpDown5.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.DomainUpDown5.Location = New System.Drawing.Point(120, 72)
        Me.DomainUpDown5.Size = New System.Drawing.Size(80, 21)
        Me.DomainUpDown5.Name = "DomainUpDown5"
        Me.DomainUpDown5.TabIndex = 1
        Me.DomainUpDown5.Text = "2"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(8, 102)
        Me.Label62.Size = New System.Drawing.Size(77, 12)
        Me.Label62.Name = "Label62"
        Me.Label62.TabIndex = 0
        Me.Label62.Text = "费率小数位"
        '
        'DomainUpDown6
        '
        Me.DomainUpDown6.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.DomainUpDown6.Location = New System.Drawing.Point(120, 98)
        Me.DomainUpDown6.Size = New System.Drawing.Size(80, 21)
        Me.DomainUpDown6.Name = "DomainUpDown6"
        Me.DomainUpDown6.TabIndex = 1
        Me.DomainUpDown6.Text = "2"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label32)
        Me.GroupBox6.Controls.Add(Me.TextBox19)
        Me.GroupBox6.Controls.Add(Me.Label33)
        Me.GroupBox6.Controls.Add(Me.TextBox20)
        Me.GroupBox6.Controls.Add(Me.Label34)
        Me.GroupBox6.Controls.Add(Me.TextBox21)
        Me.GroupBox6.Controls.Add(Me.GroupBox10)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox6.Size = New System.Drawing.Size(300, 150)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "下浮设置"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 24)
        Me.Label32.Size = New System.Drawing.Size(65, 12)
        Me.Label32.Name = "Label32"
        Me.Label32.TabIndex = 0
        Me.Label32.Text = "人工下浮"
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(120, 20)
        Me.TextBox19.Size = New System.Drawing.Size(80, 21)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.TabIndex = 1
        Me.TextBox19.Text = "1"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(8, 50)
        Me.Label33.Size = New System.Drawing.Size(65, 12)
        Me.Label33.Name = "Label33"
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "材料下浮"
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(120, 46)
        Me.TextBox20.Size = New System.Drawing.Size(80, 21)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.TabIndex = 1
        Me.TextBox20.Text = "1"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(8, 76)
        Me.Label34.Size = New System.Drawing.Size(65, 12)
        Me.Label34.Name = "Label34"
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "机械下浮"
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(120, 72)
        Me.TextBox21.Size = New System.Drawing.Size(80, 21)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.TabIndex = 1
        Me.TextBox21.Text = "1"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.CheckBox11)
        Me.GroupBox10.Controls.Add(Me.Label2)
        Me.GroupBox10.Controls.Add(Me.TextBox3)
        Me.GroupBox10.Controls.Add(Me.CheckBox13)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 96)
        Me.GroupBox10.Size = New System.Drawing.Size(288, 50)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "单价优化"
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(6, 20)
        Me.CheckBox11.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.TabIndex = 0
        Me.CheckBox11.Text = "启用"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(60, 22)
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "系数"
        '
        'TextBox3
        '
        Me.TextBox3.Enabled = False
        Me.TextBox3.Location = New System.Drawing.Point(96, 18)
        Me.TextBox3.Size = New System.Drawing.Size(60, 21)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.TabIndex = 2
        Me.TextBox3.Text = "1"
        '
        'CheckBox13
        '
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Location = New System.Drawing.Point(164, 20)
        Me.CheckBox13.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.TabIndex = 3
        Me.CheckBox13.Text = "报表显示分部"
        Me.CheckBox13.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TabStrip1)
        Me.SplitContainer4.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer4.Size = New System.Drawing.Size(1256, 639)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.TabIndex = 0
        Me.SplitContainer4.SplitterDistance = 27
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Size = New System.Drawing.Size(1256, 608)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.TabIndex = 0
        Me.Panel1.Visible = False
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.Grid9)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 27)
        Me.Panel9.Size = New System.Drawing.Size(1256, 612)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.TabIndex = 1
        Me.Panel9.Visible = False
        '
        'Grid9
        '
        Me.Grid9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid9.Location = New System.Drawing.Point(0, 0)
        Me.Grid9.Size = New System.Drawing.Size(1256, 612)
        Me.Grid9.Name = "Grid9"
        Me.Grid9.TabIndex = 0
        '
        'SplitContainer10
        '
        Me.SplitContainer10.Panel1.Controls.Add(Me.TabStrip3)
        Me.SplitContainer10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer10.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer10.IsSplitterFixed = True
        Me.SplitContainer10.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer10.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer10.Size = New System.Drawing.Size(1256, 639)
        Me.SplitContainer10.Name = "SplitContainer10"
        Me.SplitContainer10.TabIndex = 0
        Me.SplitContainer10.SplitterDistance = 27
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.GroupBox8)
        Me.Panel3.Controls.Add(Me.GroupBox4)
        Me.Panel3.Controls.Add(Me.GroupBox12)
        Me.Panel3.Controls.Add(Me.GroupBox3)
        Me.Panel3.Controls.Add(Me.GroupBox28)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.AutoScroll = True
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Size = New System.Drawing.Size(1256, 639)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grid3)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Size = New System.Drawing.Size(260, 300)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "定额库排序"
        '
        'Grid3
        '
        Me.Grid3.Location = New System.Drawing.Point(6, 20)
        Me.Grid3.Size = New System.Drawing.Size(248, 240)
        Me.Grid3.Name = "Grid3"
        Me.Grid3.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 266)
        Me.Button1.Size = New System.Drawing.Size(100, 25)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "添加定额库"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Grid5)
        Me.GroupBox2.Location = New System.Drawing.Point(272, 6)
        Me.GroupBox2.Size = New System.Drawing.Size(200, 300)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "单元格锁定"
        '
        'Grid5
        '
        Me.Grid5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid5.Location = New System.Drawing.Point(3, 17)
        Me.Grid5.Size = New System.Drawing.Size(194, 280)
        Me.Grid5.Name = "Grid5"
        Me.Grid5.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox8.Location = New System.Drawing.Point(478, 6)
        Me.GroupBox8.Size = New System.Drawing.Size(200, 300)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabIndex = 2
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "主窗体显示列设置"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"项目特征", "单价合价", "技术条款", "备注", "计算基数", "定额标识", "取费类别", "调整系数", "造价等级"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(3, 17)
        Me.CheckedListBox1.Size = New System.Drawing.Size(194, 280)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBox4)
        Me.GroupBox4.Controls.Add(Me.Grid4)
        Me.GroupBox4.Location = New System.Drawing.Point(684, 6)
        Me.GroupBox4.Size = New System.Drawing.Size(260, 300)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "单位设置"
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(6, 20)
        Me.CheckBox4.Size = New System.Drawing.Size(120, 16)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.TabIndex = 0
        Me.CheckBox4.Text = "报表单位m2/m3转换"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Grid4
        '
        Me.Grid4.Location = New System.Drawing.Point(6, 42)
        Me.Grid4.Size = New System.Drawing.Size(248, 250)
        Me.Grid4.Name = "Grid4"
        Me.Grid4.TabIndex = 1
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.CheckBox2)
        Me.GroupBox12.Controls.Add(Me.CheckBox12)
        Me.GroupBox12.Controls.Add(Me.CheckBox16)
        Me.GroupBox12.Controls.Add(Me.CheckBox18)
        Me.GroupBox12.Controls.Add(Me.CheckBox19)
        Me.GroupBox12.Controls.Add(Me.CheckBox20)
        Me.GroupBox12.Controls.Add(Me.CheckBox21)
        Me.GroupBox12.Controls.Add(Me.CheckBox1)
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Controls.Add(Me.ComboBox1)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 312)
        Me.GroupBox12.Size = New System.Drawing.Size(466, 200)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabIndex = 4
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "清单设置"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(10, 20)
        Me.CheckBox2.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 0
        Me.CheckBox2.Text = "套定额时带出工作内容"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Location = New System.Drawing.Point(240, 20)
        Me.CheckBox12.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.TabIndex = 1
        Me.CheckBox12.Text = "清单编码自动生成"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'CheckBox16
        '
        Me.CheckBox16.AutoSize = True
        Me.CheckBox16.Location = New System.Drawing.Point(10, 44)
        Me.CheckBox16.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.TabIndex = 2
        Me.CheckBox16.Text = "显示定额明细"
        Me.CheckBox16.UseVisualStyleBackColor = True
        '
        'CheckBox18
        '
        Me.CheckBox18.AutoSize = True
        Me.CheckBox18.Location = New System.Drawing.Point(240, 44)
        Me.CheckBox18.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.TabIndex = 3
        Me.CheckBox18.Text = "显示重点"
        Me.CheckBox18.UseVisualStyleBackColor = True
        '
        'CheckBox19
        '
        Me.CheckBox19.AutoSize = True
        Me.CheckBox19.Location = New System.Drawing.Point(10, 68)
        Me.CheckBox19.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.TabIndex = 4
        Me.CheckBox19.Text = "清单名称自动换行"
        Me.CheckBox19.UseVisualStyleBackColor = True
        '
        'CheckBox20
        '
        Me.CheckBox20.AutoSize = True
        Me.CheckBox20.Location = New System.Drawing.Point(240, 68)
        Me.CheckBox20.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.TabIndex = 5
        Me.CheckBox20.Text = "报表显示定额"
        Me.CheckBox20.UseVisualStyleBackColor = True
        '
        'CheckBox21
        '
        Me.CheckBox21.AutoSize = True
        Me.CheckBox21.Location = New System.Drawing.Point(10, 92)
        Me.CheckBox21.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.TabIndex = 6
        Me.CheckBox21.Text = "显示清单序号"
        Me.CheckBox21.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(240, 92)
        Me.CheckBox1.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 7
        Me.CheckBox1.Text = "套定额后自动计算"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 124)
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "换算标识"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"[换]", "(换)", "换"})
        Me.ComboBox1.Location = New System.Drawing.Point(100, 120)
        Me.ComboBox1.Size = New System.Drawing.Size(120, 20)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabIndex = 9
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox5)
        Me.GroupBox3.Controls.Add(Me.CheckBox6)
        Me.GroupBox3.Controls.Add(Me.CheckBox7)
        Me.GroupBox3.Controls.Add(Me.CheckBox8)
        Me.GroupBox3.Controls.Add(Me.CheckBox3)
        Me.GroupBox3.Controls.Add(Me.CheckBox9)
        Me.GroupBox3.Controls.Add(Me.CheckBox10)
        Me.GroupBox3.Controls.Add(Me.CheckBox14)
        Me.GroupBox3.Controls.Add(Me.CheckBox15)
        Me.GroupBox3.Controls.Add(Me.ComboBox3)
        Me.GroupBox3.Location = New System.Drawing.Point(478, 312)
        Me.GroupBox3.Size = New System.Drawing.Size(466, 200)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "计算设置"
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(10, 20)
        Me.CheckBox5.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.TabIndex = 0
        Me.CheckBox5.Text = "定额选择显示全部"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(240, 20)
        Me.CheckBox6.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.TabIndex = 1
        Me.CheckBox6.Text = "材料价格联动"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(10, 44)
        Me.CheckBox7.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.TabIndex = 2
        Me.CheckBox7.Text = "行业惯例"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(240, 44)
        Me.CheckBox8.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.TabIndex = 3
        Me.CheckBox8.Text = "计算设置一"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(10, 68)
        Me.CheckBox3.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 4
        Me.CheckBox3.Text = "计算设置二"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(240, 68)
        Me.CheckBox9.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.TabIndex = 5
        Me.CheckBox9.Text = "封面签章"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(10, 92)
        Me.CheckBox10.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.TabIndex = 6
        Me.CheckBox10.Text = "计算设置三"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox14
        '
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Location = New System.Drawing.Point(240, 92)
        Me.CheckBox14.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.TabIndex = 7
        Me.CheckBox14.Text = "统一系数材料"
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'CheckBox15
        '
        Me.CheckBox15.AutoSize = True
        Me.CheckBox15.Location = New System.Drawing.Point(10, 116)
        Me.CheckBox15.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.TabIndex = 8
        Me.CheckBox15.Text = "清单合价取整"
        Me.CheckBox15.UseVisualStyleBackColor = True
        '
        'ComboBox3
        '
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(10, 144)
        Me.ComboBox3.Size = New System.Drawing.Size(200, 20)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.TabIndex = 9
        '
        'GroupBox28
        '
        Me.GroupBox28.Controls.Add(Me.RJCSGRID)
        Me.GroupBox28.Controls.Add(Me.Button2)
        Me.GroupBox28.Location = New System.Drawing.Point(950, 6)
        Me.GroupBox28.Size = New System.Drawing.Size(300, 506)
        Me.GroupBox28.Name = "GroupBox28"
        Me.GroupBox28.TabIndex = 6
        Me.GroupBox28.TabStop = False
        Me.GroupBox28.Text = "程序参数"
        Me.GroupBox28.Visible = False
        '
        'RJCSGRID
        '
        Me.RJCSGRID.Location = New System.Drawing.Point(6, 20)
        Me.RJCSGRID.Size = New System.Drawing.Size(288, 440)
        Me.RJCSGRID.Name = "RJCSGRID"
        Me.RJCSGRID.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(6, 470)
        Me.Button2.Size = New System.Drawing.Size(100, 25)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "设为开发版"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.BG_XT)
        Me.Panel4.Controls.Add(Me.BG_SJCL)
        Me.Panel4.Controls.Add(Me.BG_YYDJ)
        Me.Panel4.Controls.Add(Me.BG_XZJS)
        Me.Panel4.Controls.Add(Me.BG_DRWBDJ)
        Me.Panel4.Controls.Add(Me.Grid2)
        Me.Panel4.Controls.Add(Me.Grid7)
        Me.Panel4.Controls.Add(Me.bg_cg1)
        Me.Panel4.Controls.Add(Me.GridE)
        Me.Panel4.Controls.Add(Me.WebBrowser1)
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Location = New System.Drawing.Point(6, 520)
        Me.Panel4.Size = New System.Drawing.Size(400, 100)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.TabIndex = 7
        Me.Panel4.Visible = False
        '
        'BG_XT
        '
        Me.BG_XT.Location = New System.Drawing.Point(0, 0)
        Me.BG_XT.Size = New System.Drawing.Size(40, 40)
        Me.BG_XT.Name = "BG_XT"
        Me.BG_XT.TabIndex = 0
        '
        'BG_SJCL
        '
        Me.BG_SJCL.Location = New System.Drawing.Point(40, 0)
        Me.BG_SJCL.Size = New System.Drawing.Size(40, 40)
        Me.BG_SJCL.Name = "BG_SJCL"
        Me.BG_SJCL.TabIndex = 1
        '
        'BG_YYDJ
        '
        Me.BG_YYDJ.Location = New System.Drawing.Point(80, 0)
        Me.BG_YYDJ.Size = New System.Drawing.Size(40, 40)
        Me.BG_YYDJ.Name = "BG_YYDJ"
        Me.BG_YYDJ.TabIndex = 2
        '
        'BG_XZJS
        '
        Me.BG_XZJS.Location = New System.Drawing.Point(120, 0)
        Me.BG_XZJS.Size = New System.Drawing.Size(40, 40)
        Me.BG_XZJS.Name = "BG_XZJS"
        Me.BG_XZJS.TabIndex = 3
        '
        'BG_DRWBDJ
        '
        Me.BG_DRWBDJ.Location = New System.Drawing.Point(160, 0)
        Me.BG_DRWBDJ.Size = New System.Drawing.Size(40, 40)
        Me.BG_DRWBDJ.Name = "BG_DRWBDJ"
        Me.BG_DRWBDJ.TabIndex = 4
        '
        'Grid2
        '
        Me.Grid2.Location = New System.Drawing.Point(200, 0)
        Me.Grid2.Size = New System.Drawing.Size(40, 40)
        Me.Grid2.Name = "Grid2"
        Me.Grid2.TabIndex = 5
        '
        'Grid7
        '
        Me.Grid7.Location = New System.Drawing.Point(240, 0)
        Me.Grid7.Size = New System.Drawing.Size(40, 40)
        Me.Grid7.Name = "Grid7"
        Me.Grid7.TabIndex = 6
        '
        'bg_cg1
        '
        Me.bg_cg1.Location = New System.Drawing.Point(280, 0)
        Me.bg_cg1.Size = New System.Drawing.Size(40, 40)
        Me.bg_cg1.Name = "bg_cg1"
        Me.bg_cg1.TabIndex = 7
        '
        'GridE
        '
        Me.GridE.Location = New System.Drawing.Point(320, 0)
        Me.GridE.Size = New System.Drawing.Size(40, 40)
        Me.GridE.Name = "GridE"
        Me.GridE.TabIndex = 8
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 44)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Size = New System.Drawing.Size(40, 40)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.TabIndex = 9
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(44, 44)
        Me.PictureBox1.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FrmMAIN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 761)
        Me.Controls.Add(Me.TabControl3)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMAIN"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "garvidor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.GroupBox28.ResumeLayout(False)
        Me.GroupBox28.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabStrip3.ResumeLayout(False)
        Me.TabStrip3.PerformLayout()
        Me.SplitContainer10.Panel1.ResumeLayout(False)
        Me.SplitContainer10.Panel2.ResumeLayout(False)
        Me.SplitContainer10.ResumeLayout(False)
        Me.TabStrip2.ResumeLayout(False)
        Me.TabStrip2.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabStrip1.ResumeLayout(False)
        Me.TabStrip1.PerformLayout()
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage13.ResumeLayout(False)
        Me.TabPage13.PerformLayout()
        Me.TabPage27.ResumeLayout(False)
        Me.TabPage27.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage15.ResumeLayout(False)
        Me.TabPage15.PerformLayout()
        Me.TabPage16.ResumeLayout(False)
        Me.TabPage16.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage29.ResumeLayout(False)
        Me.TabPage29.PerformLayout()
        Me.TabControl3.ResumeLayout(False)
        Me.ContextMenuStrip8.ResumeLayout(False)
        Me.ContextMenuStrip6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridE As FlexCell.Grid
    Friend WithEvents ToolStripMenuItem80 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem81 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem87 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出电子投标文件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出电子招标ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开电子招标ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出擎洲水利清单ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入擎洲水利清单ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 细部结构工程量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 编辑换算库ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 监理单位设施费ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 监理人员经常费ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
