Partial Class KZJ
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KZJ))
        Me.SplitContainer1 = New UserCtrl.SplitContainerEx
        Me.TabControl4 = New System.Windows.Forms.TabControl
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.TreeView2 = New System.Windows.Forms.TreeView
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.SplitContainer24 = New System.Windows.Forms.SplitContainer
        Me.Grid2 = New FlexCell.Grid
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage13 = New System.Windows.Forms.TabPage
        Me.SplitContainer18 = New System.Windows.Forms.SplitContainer
        Me.TreeView3 = New System.Windows.Forms.TreeView
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.DomainUpDown1 = New System.Windows.Forms.DomainUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.SplitContainer2 = New UserCtrl.SplitContainerEx
        Me.GridM = New FlexCell.Grid
        Me.TabControl3 = New System.Windows.Forms.TabControl
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer20 = New System.Windows.Forms.SplitContainer
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.SplitContainer11 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Grid8 = New FlexCell.Grid
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.TreeView4 = New System.Windows.Forms.TreeView
        Me.TabPage11 = New System.Windows.Forms.TabPage
        Me.SplitContainer12 = New System.Windows.Forms.SplitContainer
        Me.TabStrip2 = New Messir.Windows.Forms.TabStrip
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.SplitContainer16 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer15 = New System.Windows.Forms.SplitContainer
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.RichTextBox5 = New System.Windows.Forms.RichTextBox
        Me.TabPage14 = New System.Windows.Forms.TabPage
        Me.SplitContainer21 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer22 = New System.Windows.Forms.SplitContainer
        Me.TabStrip4 = New Messir.Windows.Forms.TabStrip
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.Grid9 = New FlexCell.Grid
        Me.SplitContainer23 = New System.Windows.Forms.SplitContainer
        Me.TabStrip5 = New Messir.Windows.Forms.TabStrip
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Grid10 = New FlexCell.Grid
        Me.TabPage15 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SplitContainer19 = New System.Windows.Forms.SplitContainer
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer
        Me.Grid0 = New FlexCell.Grid
        Me.RichTextBox4 = New System.Windows.Forms.RichTextBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.RichTextBox3 = New System.Windows.Forms.RichTextBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Grid4 = New FlexCell.Grid
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Grid1 = New FlexCell.Grid
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem01 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.材料快速改名ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TabStrip1 = New Messir.Windows.Forms.TabStrip
        Me.TabStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.TabStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.Grid3 = New FlexCell.Grid
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Grid5 = New FlexCell.Grid
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Grid6 = New FlexCell.Grid
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Grid7 = New FlexCell.Grid
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.RichTextBoxPrintCtrl1 = New System.Windows.Forms.RichTextBox
        Me.TabPage12 = New System.Windows.Forms.TabPage
        Me.SplitContainer13 = New System.Windows.Forms.SplitContainer
        Me.TabStrip3 = New Messir.Windows.Forms.TabStrip
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.SplitContainer17 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer14 = New System.Windows.Forms.SplitContainer
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.RichTextBox6 = New System.Windows.Forms.RichTextBox
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripSeparator
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem23001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem51 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem_xmtz = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem34001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem71 = New System.Windows.Forms.ToolStripMenuItem
        Me.插入行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem59 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem85 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem24001 = New System.Windows.Forms.ToolStripSeparator
        Me.删除行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem73001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem74 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem77 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem78001 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem72 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem65 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip4 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HSJSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem56 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripSeparator
        Me.选择ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.取消基数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripSeparator
        Me.从算量插件引用工程量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.取消工程量引用ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem53 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip5 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemyy = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemqxyy = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem61 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem66 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem68 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem69 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem70 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip10 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem45 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem44 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem47 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem82 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem83 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem84 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem49 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem50 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem52 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem54 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem55 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem57 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem75 = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl4.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.SplitContainer9.Panel1.SuspendLayout()
        Me.SplitContainer9.Panel2.SuspendLayout()
        Me.SplitContainer9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.SplitContainer10.Panel1.SuspendLayout()
        Me.SplitContainer10.Panel2.SuspendLayout()
        Me.SplitContainer10.SuspendLayout()
        Me.SplitContainer24.Panel1.SuspendLayout()
        Me.SplitContainer24.Panel2.SuspendLayout()
        Me.SplitContainer24.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        Me.SplitContainer18.Panel1.SuspendLayout()
        Me.SplitContainer18.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        Me.SplitContainer20.Panel1.SuspendLayout()
        Me.SplitContainer20.Panel2.SuspendLayout()
        Me.SplitContainer20.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SplitContainer11.Panel1.SuspendLayout()
        Me.SplitContainer11.Panel2.SuspendLayout()
        Me.SplitContainer11.SuspendLayout()
        Me.SplitContainer8.Panel1.SuspendLayout()
        Me.SplitContainer8.Panel2.SuspendLayout()
        Me.SplitContainer8.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.SplitContainer12.Panel1.SuspendLayout()
        Me.SplitContainer12.Panel2.SuspendLayout()
        Me.SplitContainer12.SuspendLayout()
        Me.TabStrip2.SuspendLayout()
        Me.SplitContainer16.Panel1.SuspendLayout()
        Me.SplitContainer16.Panel2.SuspendLayout()
        Me.SplitContainer16.SuspendLayout()
        Me.SplitContainer15.Panel1.SuspendLayout()
        Me.SplitContainer15.Panel2.SuspendLayout()
        Me.SplitContainer15.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage14.SuspendLayout()
        Me.SplitContainer21.Panel1.SuspendLayout()
        Me.SplitContainer21.Panel2.SuspendLayout()
        Me.SplitContainer21.SuspendLayout()
        Me.SplitContainer22.Panel1.SuspendLayout()
        Me.SplitContainer22.Panel2.SuspendLayout()
        Me.SplitContainer22.SuspendLayout()
        Me.TabStrip4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.SplitContainer23.Panel1.SuspendLayout()
        Me.SplitContainer23.Panel2.SuspendLayout()
        Me.SplitContainer23.SuspendLayout()
        Me.TabStrip5.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.TabPage15.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SplitContainer19.Panel1.SuspendLayout()
        Me.SplitContainer19.Panel2.SuspendLayout()
        Me.SplitContainer19.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabStrip1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.SplitContainer13.Panel1.SuspendLayout()
        Me.SplitContainer13.Panel2.SuspendLayout()
        Me.SplitContainer13.SuspendLayout()
        Me.TabStrip3.SuspendLayout()
        Me.SplitContainer17.Panel1.SuspendLayout()
        Me.SplitContainer17.Panel2.SuspendLayout()
        Me.SplitContainer17.SuspendLayout()
        Me.SplitContainer14.Panel1.SuspendLayout()
        Me.SplitContainer14.Panel2.SuspendLayout()
        Me.SplitContainer14.SuspendLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.ContextMenuStrip4.SuspendLayout()
        Me.ContextMenuStrip5.SuspendLayout()
        Me.ContextMenuStrip10.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.CollpasePanel = UserCtrl.SplitContainerEx.SplitterPanelEnum.Panel1
        Me.SplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl4)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(994, 436)
        Me.SplitContainer1.SplitterDistance = 234
        Me.SplitContainer1.SplitterWidth = 9
        Me.SplitContainer1.TabIndex = 0
        '
        'TabControl4
        '
        Me.TabControl4.Controls.Add(Me.TabPage9)
        Me.TabControl4.Controls.Add(Me.TabPage10)
        Me.TabControl4.Controls.Add(Me.TabPage13)
        Me.TabControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl4.Location = New System.Drawing.Point(0, 0)
        Me.TabControl4.Name = "TabControl4"
        Me.TabControl4.SelectedIndex = 0
        Me.TabControl4.Size = New System.Drawing.Size(234, 436)
        Me.TabControl4.TabIndex = 4
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.SplitContainer9)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(226, 410)
        Me.TabPage9.TabIndex = 1
        Me.TabPage9.Text = "定额库"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'SplitContainer9
        '
        Me.SplitContainer9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer9.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer9.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer9.Name = "SplitContainer9"
        Me.SplitContainer9.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer9.Panel1
        '
        Me.SplitContainer9.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer9.Panel1.Controls.Add(Me.TextBox6)
        Me.SplitContainer9.Panel1.Controls.Add(Me.CheckBox1)
        Me.SplitContainer9.Panel1.Controls.Add(Me.ComboBox1)
        '
        'SplitContainer9.Panel2
        '
        Me.SplitContainer9.Panel2.Controls.Add(Me.TreeView2)
        Me.SplitContainer9.Size = New System.Drawing.Size(220, 404)
        Me.SplitContainer9.SplitterDistance = 58
        Me.SplitContainer9.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(141, 29)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "查找"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox6
        '
        Me.TextBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox6.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TextBox6.Location = New System.Drawing.Point(4, 29)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(131, 21)
        Me.TextBox6.TabIndex = 3
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(141, 5)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.Text = "静默模式"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(3, 3)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(132, 20)
        Me.ComboBox1.TabIndex = 1
        Me.ComboBox1.Text = "选择定额库"
        '
        'TreeView2
        '
        Me.TreeView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView2.Indent = 10
        Me.TreeView2.Location = New System.Drawing.Point(0, 0)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.Size = New System.Drawing.Size(220, 342)
        Me.TreeView2.TabIndex = 1
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.SplitContainer10)
        Me.TabPage10.Controls.Add(Me.Label1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(226, 410)
        Me.TabPage10.TabIndex = 0
        Me.TabPage10.Text = "清单库"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'SplitContainer10
        '
        Me.SplitContainer10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer10.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer10.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer10.Name = "SplitContainer10"
        Me.SplitContainer10.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer10.Panel1
        '
        Me.SplitContainer10.Panel1.Controls.Add(Me.TreeView1)
        Me.SplitContainer10.Panel1.Controls.Add(Me.ComboBox3)
        '
        'SplitContainer10.Panel2
        '
        Me.SplitContainer10.Panel2.Controls.Add(Me.SplitContainer24)
        Me.SplitContainer10.Size = New System.Drawing.Size(220, 404)
        Me.SplitContainer10.SplitterDistance = 130
        Me.SplitContainer10.TabIndex = 3
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 20)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(220, 110)
        Me.TreeView1.TabIndex = 1
        '
        'ComboBox3
        '
        Me.ComboBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(0, 0)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(220, 20)
        Me.ComboBox3.TabIndex = 0
        Me.ComboBox3.Text = "选择类别"
        '
        'SplitContainer24
        '
        Me.SplitContainer24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer24.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer24.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer24.Name = "SplitContainer24"
        Me.SplitContainer24.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer24.Panel1
        '
        Me.SplitContainer24.Panel1.Controls.Add(Me.Grid2)
        '
        'SplitContainer24.Panel2
        '
        Me.SplitContainer24.Panel2.Controls.Add(Me.CheckBox6)
        Me.SplitContainer24.Panel2.Controls.Add(Me.CheckBox5)
        Me.SplitContainer24.Panel2.Controls.Add(Me.CheckBox4)
        Me.SplitContainer24.Panel2.Controls.Add(Me.CheckBox3)
        Me.SplitContainer24.Panel2Collapsed = True
        Me.SplitContainer24.Size = New System.Drawing.Size(220, 270)
        Me.SplitContainer24.SplitterDistance = 203
        Me.SplitContainer24.TabIndex = 1
        '
        'Grid2
        '
        Me.Grid2.CheckedImage = CType(resources.GetObject("Grid2.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid2.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid2.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid2.Location = New System.Drawing.Point(0, 0)
        Me.Grid2.Name = "Grid2"
        Me.Grid2.Size = New System.Drawing.Size(220, 270)
        Me.Grid2.TabIndex = 0
        Me.Grid2.UncheckedImage = CType(resources.GetObject("Grid2.UncheckedImage"), System.Drawing.Bitmap)
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(168, 4)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox6.TabIndex = 3
        Me.CheckBox6.Text = "特征"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Checked = True
        Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox5.Location = New System.Drawing.Point(114, 4)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox5.TabIndex = 2
        Me.CheckBox5.Text = "单位"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(60, 4)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox4.TabIndex = 1
        Me.CheckBox4.Text = "名称"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(5, 3)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox3.TabIndex = 0
        Me.CheckBox3.Text = "编码"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "清单名称："
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.SplitContainer18)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(226, 410)
        Me.TabPage13.TabIndex = 2
        Me.TabPage13.Text = "导航"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'SplitContainer18
        '
        Me.SplitContainer18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer18.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer18.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer18.Name = "SplitContainer18"
        Me.SplitContainer18.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer18.Panel1
        '
        Me.SplitContainer18.Panel1.Controls.Add(Me.TreeView3)
        Me.SplitContainer18.Panel1.Controls.Add(Me.Panel3)
        Me.SplitContainer18.Size = New System.Drawing.Size(226, 410)
        Me.SplitContainer18.SplitterDistance = 305
        Me.SplitContainer18.TabIndex = 0
        '
        'TreeView3
        '
        Me.TreeView3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView3.Location = New System.Drawing.Point(0, 32)
        Me.TreeView3.Name = "TreeView3"
        Me.TreeView3.Size = New System.Drawing.Size(226, 273)
        Me.TreeView3.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DomainUpDown1)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(226, 32)
        Me.Panel3.TabIndex = 0
        '
        'DomainUpDown1
        '
        Me.DomainUpDown1.Items.Add("2")
        Me.DomainUpDown1.Items.Add("3")
        Me.DomainUpDown1.Items.Add("4")
        Me.DomainUpDown1.Location = New System.Drawing.Point(61, 5)
        Me.DomainUpDown1.Name = "DomainUpDown1"
        Me.DomainUpDown1.Size = New System.Drawing.Size(38, 21)
        Me.DomainUpDown1.TabIndex = 1
        Me.DomainUpDown1.Text = "2"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "显示级别"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GridM)
        Me.SplitContainer2.Panel1MinSize = 0
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer2.Panel2MinSize = 0
        Me.SplitContainer2.Size = New System.Drawing.Size(751, 436)
        Me.SplitContainer2.SplitterDistance = 212
        Me.SplitContainer2.SplitterWidth = 9
        Me.SplitContainer2.TabIndex = 0
        '
        'GridM
        '
        Me.GridM.CheckedImage = CType(resources.GetObject("GridM.CheckedImage"), System.Drawing.Bitmap)
        Me.GridM.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.GridM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridM.EnterKeyMoveTo = FlexCell.MoveToEnum.NextCol
        Me.GridM.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridM.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GridM.Location = New System.Drawing.Point(0, 0)
        Me.GridM.Name = "GridM"
        Me.GridM.Size = New System.Drawing.Size(751, 212)
        Me.GridM.TabIndex = 0
        Me.GridM.UncheckedImage = CType(resources.GetObject("GridM.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabPage8)
        Me.TabControl3.Controls.Add(Me.TabPage11)
        Me.TabControl3.Controls.Add(Me.TabPage14)
        Me.TabControl3.Controls.Add(Me.TabPage15)
        Me.TabControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl3.Location = New System.Drawing.Point(0, 0)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(751, 215)
        Me.TabControl3.TabIndex = 4
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.SplitContainer7)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(743, 189)
        Me.TabPage8.TabIndex = 0
        Me.TabPage8.Text = "清单数据"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer7.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer7.Name = "SplitContainer7"
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.SplitContainer20)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.SplitContainer11)
        Me.SplitContainer7.Size = New System.Drawing.Size(737, 183)
        Me.SplitContainer7.SplitterDistance = 214
        Me.SplitContainer7.TabIndex = 0
        '
        'SplitContainer20
        '
        Me.SplitContainer20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer20.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer20.Name = "SplitContainer20"
        Me.SplitContainer20.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer20.Panel1
        '
        Me.SplitContainer20.Panel1.Controls.Add(Me.GroupBox6)
        '
        'SplitContainer20.Panel2
        '
        Me.SplitContainer20.Panel2.Controls.Add(Me.GroupBox7)
        Me.SplitContainer20.Size = New System.Drawing.Size(214, 183)
        Me.SplitContainer20.SplitterDistance = 80
        Me.SplitContainer20.TabIndex = 1
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.TextBox4)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(214, 80)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "项目特征"
        '
        'TextBox4
        '
        Me.TextBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox4.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TextBox4.Location = New System.Drawing.Point(3, 17)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox4.Size = New System.Drawing.Size(208, 60)
        Me.TextBox4.TabIndex = 0
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TextBox5)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox7.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(214, 99)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "清单备注"
        '
        'TextBox5
        '
        Me.TextBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox5.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TextBox5.Location = New System.Drawing.Point(3, 17)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox5.Size = New System.Drawing.Size(208, 79)
        Me.TextBox5.TabIndex = 0
        '
        'SplitContainer11
        '
        Me.SplitContainer11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer11.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer11.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer11.Name = "SplitContainer11"
        '
        'SplitContainer11.Panel1
        '
        Me.SplitContainer11.Panel1.Controls.Add(Me.SplitContainer8)
        '
        'SplitContainer11.Panel2
        '
        Me.SplitContainer11.Panel2.Controls.Add(Me.GroupBox13)
        Me.SplitContainer11.Size = New System.Drawing.Size(519, 183)
        Me.SplitContainer11.SplitterDistance = 371
        Me.SplitContainer11.TabIndex = 1
        '
        'SplitContainer8
        '
        Me.SplitContainer8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer8.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer8.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer8.Name = "SplitContainer8"
        '
        'SplitContainer8.Panel1
        '
        Me.SplitContainer8.Panel1.Controls.Add(Me.GroupBox12)
        Me.SplitContainer8.Panel1.Controls.Add(Me.GroupBox9)
        '
        'SplitContainer8.Panel2
        '
        Me.SplitContainer8.Panel2.Controls.Add(Me.GroupBox8)
        Me.SplitContainer8.Size = New System.Drawing.Size(371, 183)
        Me.SplitContainer8.SplitterDistance = 157
        Me.SplitContainer8.TabIndex = 0
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.CheckBox2)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox12.Location = New System.Drawing.Point(0, 106)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(157, 41)
        Me.GroupBox12.TabIndex = 1
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "打印设置"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(6, 15)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox2.TabIndex = 0
        Me.CheckBox2.Tag = ""
        Me.CheckBox2.Text = "汇总表输出项"
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "选择该项后，在汇总表输出时将该清单也一并输入")
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.RadioButton7)
        Me.GroupBox9.Controls.Add(Me.RadioButton6)
        Me.GroupBox9.Controls.Add(Me.RadioButton5)
        Me.GroupBox9.Controls.Add(Me.RadioButton4)
        Me.GroupBox9.Controls.Add(Me.RadioButton3)
        Me.GroupBox9.Controls.Add(Me.RadioButton2)
        Me.GroupBox9.Controls.Add(Me.RadioButton1)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox9.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(157, 106)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "属性设置"
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(7, 77)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton7.TabIndex = 7
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Text = "备选项目"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(76, 55)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton6.TabIndex = 6
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Text = "取消设置"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(7, 55)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton5.TabIndex = 5
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "小计行"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(76, 35)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton4.TabIndex = 4
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "暂列金额"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(7, 35)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "备用金"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(76, 15)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "暂定价项目"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 15)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "总价项目"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Grid8)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(210, 127)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "单价限价设置"
        '
        'Grid8
        '
        Me.Grid8.AllowUserResizing = FlexCell.ResizeEnum.None
        Me.Grid8.AllowUserSort = True
        Me.Grid8.CheckedImage = CType(resources.GetObject("Grid8.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid8.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Grid8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid8.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid8.Location = New System.Drawing.Point(3, 17)
        Me.Grid8.Name = "Grid8"
        Me.Grid8.Rows = 5
        Me.Grid8.ScrollBars = FlexCell.ScrollBarsEnum.None
        Me.Grid8.Size = New System.Drawing.Size(204, 101)
        Me.Grid8.TabIndex = 1
        Me.Grid8.UncheckedImage = CType(resources.GetObject("Grid8.UncheckedImage"), System.Drawing.Bitmap)
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.TreeView4)
        Me.GroupBox13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox13.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(144, 183)
        Me.GroupBox13.TabIndex = 1
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "清单关联定额"
        '
        'TreeView4
        '
        Me.TreeView4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView4.Location = New System.Drawing.Point(3, 17)
        Me.TreeView4.Name = "TreeView4"
        Me.TreeView4.Size = New System.Drawing.Size(138, 163)
        Me.TreeView4.TabIndex = 0
        Me.TreeView4.Tag = ""
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.SplitContainer12)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(743, 189)
        Me.TabPage11.TabIndex = 1
        Me.TabPage11.Text = "工程量"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'SplitContainer12
        '
        Me.SplitContainer12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer12.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer12.IsSplitterFixed = True
        Me.SplitContainer12.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer12.Name = "SplitContainer12"
        '
        'SplitContainer12.Panel1
        '
        Me.SplitContainer12.Panel1.Controls.Add(Me.TabStrip2)
        '
        'SplitContainer12.Panel2
        '
        Me.SplitContainer12.Panel2.Controls.Add(Me.SplitContainer16)
        Me.SplitContainer12.Size = New System.Drawing.Size(743, 189)
        Me.SplitContainer12.SplitterDistance = 54
        Me.SplitContainer12.TabIndex = 0
        '
        'TabStrip2
        '
        Me.TabStrip2.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabStrip2.FlipButtons = False
        Me.TabStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton4, Me.ToolStripSeparator1, Me.ToolStripButton7, Me.ToolStripSeparator2})
        Me.TabStrip2.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip2.Name = "TabStrip2"
        Me.TabStrip2.RenderStyle = System.Windows.Forms.ToolStripRenderMode.System
        Me.TabStrip2.SelectedTab = Nothing
        Me.TabStrip2.Size = New System.Drawing.Size(52, 189)
        Me.TabStrip2.TabIndex = 3
        Me.TabStrip2.Text = "TabStrip2"
        Me.TabStrip2.UseVisualStyles = True
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Image = My.Resources.Resources.a02132
        Me.ToolStripButton4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton4.Text = "    编辑"
        Me.ToolStripButton4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton4.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(51, 6)
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.Image = My.Resources.Resources.a00003
        Me.ToolStripButton7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton7.Text = "    保存"
        Me.ToolStripButton7.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(51, 6)
        '
        'SplitContainer16
        '
        Me.SplitContainer16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer16.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer16.Name = "SplitContainer16"
        '
        'SplitContainer16.Panel1
        '
        Me.SplitContainer16.Panel1.Controls.Add(Me.SplitContainer15)
        '
        'SplitContainer16.Panel2
        '
        Me.SplitContainer16.Panel2.Controls.Add(Me.RichTextBox5)
        Me.SplitContainer16.Size = New System.Drawing.Size(685, 189)
        Me.SplitContainer16.SplitterDistance = 391
        Me.SplitContainer16.TabIndex = 2
        '
        'SplitContainer15
        '
        Me.SplitContainer15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer15.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer15.IsSplitterFixed = True
        Me.SplitContainer15.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer15.Name = "SplitContainer15"
        Me.SplitContainer15.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer15.Panel1
        '
        Me.SplitContainer15.Panel1.Controls.Add(Me.NumericUpDown1)
        Me.SplitContainer15.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer15.Panel1.Controls.Add(Me.Label3)
        '
        'SplitContainer15.Panel2
        '
        Me.SplitContainer15.Panel2.Controls.Add(Me.TextBox8)
        Me.SplitContainer15.Size = New System.Drawing.Size(391, 189)
        Me.SplitContainer15.SplitterDistance = 36
        Me.SplitContainer15.TabIndex = 1
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(79, 6)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(34, 21)
        Me.NumericUpDown1.TabIndex = 3
        Me.NumericUpDown1.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "保留小数位"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(137, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "计算结果="
        '
        'TextBox8
        '
        Me.TextBox8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox8.Enabled = False
        Me.TextBox8.Location = New System.Drawing.Point(0, 0)
        Me.TextBox8.Multiline = True
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(391, 149)
        Me.TextBox8.TabIndex = 0
        '
        'RichTextBox5
        '
        Me.RichTextBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox5.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox5.Name = "RichTextBox5"
        Me.RichTextBox5.Size = New System.Drawing.Size(290, 189)
        Me.RichTextBox5.TabIndex = 4
        Me.RichTextBox5.Text = "使用说明" & Global.Microsoft.VisualBasic.ChrW(10) & "使用说明" & Global.Microsoft.VisualBasic.ChrW(10) & "1、支持输入""Q""引用父节点的工程量。" & Global.Microsoft.VisualBasic.ChrW(10) & "2、本数学计算表达式，是符合数学计算表达式的，如：" & Global.Microsoft.VisualBasic.ChrW(10) & "  23+25*5           (10-5)" & _
            "*5+5     " & Global.Microsoft.VisualBasic.ChrW(10) & " sin30+ctg60+3^2" & Global.Microsoft.VisualBasic.ChrW(10) & "3、内置变量：RGF:人工费总计，CLF:材料总计，JXF:机械费总计" & Global.Microsoft.VisualBasic.ChrW(10) & "4、支持输入中文注释，并以{}标记。如：{基础土方}"
        '
        'TabPage14
        '
        Me.TabPage14.Controls.Add(Me.SplitContainer21)
        Me.TabPage14.Location = New System.Drawing.Point(4, 22)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Size = New System.Drawing.Size(743, 189)
        Me.TabPage14.TabIndex = 2
        Me.TabPage14.Text = "其他"
        Me.TabPage14.UseVisualStyleBackColor = True
        '
        'SplitContainer21
        '
        Me.SplitContainer21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer21.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer21.Name = "SplitContainer21"
        '
        'SplitContainer21.Panel1
        '
        Me.SplitContainer21.Panel1.Controls.Add(Me.SplitContainer22)
        '
        'SplitContainer21.Panel2
        '
        Me.SplitContainer21.Panel2.Controls.Add(Me.SplitContainer23)
        Me.SplitContainer21.Size = New System.Drawing.Size(743, 189)
        Me.SplitContainer21.SplitterDistance = 370
        Me.SplitContainer21.TabIndex = 0
        Me.SplitContainer21.Visible = False
        '
        'SplitContainer22
        '
        Me.SplitContainer22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer22.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer22.IsSplitterFixed = True
        Me.SplitContainer22.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer22.Name = "SplitContainer22"
        '
        'SplitContainer22.Panel1
        '
        Me.SplitContainer22.Panel1.Controls.Add(Me.TabStrip4)
        '
        'SplitContainer22.Panel2
        '
        Me.SplitContainer22.Panel2.Controls.Add(Me.GroupBox10)
        Me.SplitContainer22.Size = New System.Drawing.Size(370, 189)
        Me.SplitContainer22.SplitterDistance = 52
        Me.SplitContainer22.TabIndex = 2
        '
        'TabStrip4
        '
        Me.TabStrip4.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabStrip4.FlipButtons = False
        Me.TabStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton8, Me.ToolStripSeparator7, Me.ToolStripButton11, Me.ToolStripSeparator12})
        Me.TabStrip4.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip4.Name = "TabStrip4"
        Me.TabStrip4.RenderStyle = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TabStrip4.SelectedTab = Nothing
        Me.TabStrip4.Size = New System.Drawing.Size(52, 189)
        Me.TabStrip4.TabIndex = 4
        Me.TabStrip4.Text = "TabStrip4"
        Me.TabStrip4.UseVisualStyles = True
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.Image = My.Resources.Resources.a02132
        Me.ToolStripButton8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton8.Text = "    编辑"
        Me.ToolStripButton8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton8.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(51, 6)
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.Image = My.Resources.Resources.a01088
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton11.Text = "取消"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(51, 6)
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Grid9)
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox10.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(381, 189)
        Me.GroupBox10.TabIndex = 0
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "引用信息"
        '
        'Grid9
        '
        Me.Grid9.CheckedImage = CType(resources.GetObject("Grid9.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid9.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid9.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid9.Location = New System.Drawing.Point(3, 17)
        Me.Grid9.Name = "Grid9"
        Me.Grid9.Size = New System.Drawing.Size(375, 169)
        Me.Grid9.TabIndex = 0
        Me.Grid9.UncheckedImage = CType(resources.GetObject("Grid9.UncheckedImage"), System.Drawing.Bitmap)
        '
        'SplitContainer23
        '
        Me.SplitContainer23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer23.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer23.IsSplitterFixed = True
        Me.SplitContainer23.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer23.Name = "SplitContainer23"
        '
        'SplitContainer23.Panel1
        '
        Me.SplitContainer23.Panel1.Controls.Add(Me.TabStrip5)
        '
        'SplitContainer23.Panel2
        '
        Me.SplitContainer23.Panel2.Controls.Add(Me.GroupBox11)
        Me.SplitContainer23.Size = New System.Drawing.Size(369, 189)
        Me.SplitContainer23.SplitterDistance = 52
        Me.SplitContainer23.TabIndex = 2
        '
        'TabStrip5
        '
        Me.TabStrip5.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabStrip5.FlipButtons = False
        Me.TabStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton9, Me.ToolStripSeparator8, Me.ToolStripButton10, Me.ToolStripSeparator9})
        Me.TabStrip5.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip5.Name = "TabStrip5"
        Me.TabStrip5.RenderStyle = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TabStrip5.SelectedTab = Nothing
        Me.TabStrip5.Size = New System.Drawing.Size(52, 189)
        Me.TabStrip5.TabIndex = 5
        Me.TabStrip5.Text = "TabStrip5"
        Me.TabStrip5.UseVisualStyles = True
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.Image = My.Resources.Resources.a02132
        Me.ToolStripButton9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton9.Text = "    编辑"
        Me.ToolStripButton9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton9.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(51, 6)
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.Image = My.Resources.Resources.a01088
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton10.Text = "取消"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(51, 6)
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Grid10)
        Me.GroupBox11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox11.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(313, 189)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "基数列表"
        '
        'Grid10
        '
        Me.Grid10.CheckedImage = CType(resources.GetObject("Grid10.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid10.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid10.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid10.Location = New System.Drawing.Point(3, 17)
        Me.Grid10.Name = "Grid10"
        Me.Grid10.Size = New System.Drawing.Size(307, 169)
        Me.Grid10.TabIndex = 0
        Me.Grid10.UncheckedImage = CType(resources.GetObject("Grid10.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage15
        '
        Me.TabPage15.Controls.Add(Me.GroupBox2)
        Me.TabPage15.Location = New System.Drawing.Point(4, 22)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage15.Size = New System.Drawing.Size(743, 189)
        Me.TabPage15.TabIndex = 3
        Me.TabPage15.Text = "开发调试"
        Me.TabPage15.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SplitContainer19)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(737, 183)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "开发备注"
        '
        'SplitContainer19
        '
        Me.SplitContainer19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer19.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer19.Name = "SplitContainer19"
        '
        'SplitContainer19.Panel1
        '
        Me.SplitContainer19.Panel1.Controls.Add(Me.TextBox7)
        Me.SplitContainer19.Panel1.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.SplitContainer19.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainer19.Panel2
        '
        Me.SplitContainer19.Panel2.Controls.Add(Me.TextBox12)
        Me.SplitContainer19.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer19.Size = New System.Drawing.Size(731, 163)
        Me.SplitContainer19.SplitterDistance = 341
        Me.SplitContainer19.TabIndex = 1
        '
        'TextBox7
        '
        Me.TextBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox7.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TextBox7.Location = New System.Drawing.Point(0, 0)
        Me.TextBox7.Multiline = True
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox7.Size = New System.Drawing.Size(341, 163)
        Me.TextBox7.TabIndex = 0
        '
        'TextBox12
        '
        Me.TextBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox12.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TextBox12.Location = New System.Drawing.Point(0, 0)
        Me.TextBox12.Multiline = True
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox12.Size = New System.Drawing.Size(386, 163)
        Me.TextBox12.TabIndex = 1
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Controls.Add(Me.TabPage7)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(751, 215)
        Me.TabControl2.TabIndex = 3
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.SplitContainer6)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(743, 189)
        Me.TabPage4.TabIndex = 0
        Me.TabPage4.Text = "工料机数据"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer6.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.Grid0)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.RichTextBox4)
        Me.SplitContainer6.Size = New System.Drawing.Size(737, 183)
        Me.SplitContainer6.SplitterDistance = 440
        Me.SplitContainer6.TabIndex = 2
        '
        'Grid0
        '
        Me.Grid0.CheckedImage = CType(resources.GetObject("Grid0.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid0.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid0.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid0.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid0.Location = New System.Drawing.Point(0, 0)
        Me.Grid0.Name = "Grid0"
        Me.Grid0.Size = New System.Drawing.Size(440, 183)
        Me.Grid0.TabIndex = 1
        Me.Grid0.UncheckedImage = CType(resources.GetObject("Grid0.UncheckedImage"), System.Drawing.Bitmap)
        '
        'RichTextBox4
        '
        Me.RichTextBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox4.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox4.Name = "RichTextBox4"
        Me.RichTextBox4.Size = New System.Drawing.Size(293, 183)
        Me.RichTextBox4.TabIndex = 0
        Me.RichTextBox4.Text = ""
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.RichTextBox1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(743, 189)
        Me.TabPage5.TabIndex = 1
        Me.TabPage5.Text = "章说明"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Location = New System.Drawing.Point(3, 3)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(737, 183)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Text = ""
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.RichTextBox3)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(743, 189)
        Me.TabPage6.TabIndex = 2
        Me.TabPage6.Text = "节说明"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'RichTextBox3
        '
        Me.RichTextBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox3.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox3.Name = "RichTextBox3"
        Me.RichTextBox3.Size = New System.Drawing.Size(743, 189)
        Me.RichTextBox3.TabIndex = 0
        Me.RichTextBox3.Text = ""
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.RichTextBox2)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(743, 189)
        Me.TabPage7.TabIndex = 3
        Me.TabPage7.Text = "计算规则"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox2.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(743, 189)
        Me.RichTextBox2.TabIndex = 0
        Me.RichTextBox2.Text = ""
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage12)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(751, 215)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(743, 189)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "工料机数据"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(737, 183)
        Me.SplitContainer3.SplitterDistance = 210
        Me.SplitContainer3.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Grid4)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(210, 183)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "调整设置"
        '
        'Grid4
        '
        Me.Grid4.CheckedImage = CType(resources.GetObject("Grid4.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid4.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid4.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid4.Location = New System.Drawing.Point(3, 17)
        Me.Grid4.Name = "Grid4"
        Me.Grid4.Size = New System.Drawing.Size(204, 163)
        Me.Grid4.TabIndex = 0
        Me.Grid4.UncheckedImage = CType(resources.GetObject("Grid4.UncheckedImage"), System.Drawing.Bitmap)
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer4.Panel1.Controls.Add(Me.TabStrip1)
        Me.SplitContainer4.Panel2Collapsed = True
        Me.SplitContainer4.Size = New System.Drawing.Size(523, 183)
        Me.SplitContainer4.SplitterDistance = 306
        Me.SplitContainer4.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Grid1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(59, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(464, 183)
        Me.Panel1.TabIndex = 1
        '
        'Grid1
        '
        Me.Grid1.CheckedImage = CType(resources.GetObject("Grid1.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid1.Cols = 18
        Me.Grid1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Grid1.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid1.Location = New System.Drawing.Point(0, 0)
        Me.Grid1.Margin = New System.Windows.Forms.Padding(1)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Rows = 1
        Me.Grid1.Size = New System.Drawing.Size(464, 183)
        Me.Grid1.TabIndex = 0
        Me.Grid1.UncheckedImage = CType(resources.GetObject("Grid1.UncheckedImage"), System.Drawing.Bitmap)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem01, Me.ToolStripMenuItem1, Me.ToolStripMenuItem11, Me.ToolStripMenuItem2, Me.材料快速改名ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(149, 98)
        '
        'ToolStripMenuItem01
        '
        Me.ToolStripMenuItem01.Name = "ToolStripMenuItem01"
        Me.ToolStripMenuItem01.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem01.Text = "修改材料价格"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(145, 6)
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Image = My.Resources.Resources.a01087
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem11.Text = "启用该项"
        Me.ToolStripMenuItem11.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.a01088
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem2.Text = "取消该项"
        Me.ToolStripMenuItem2.Visible = False
        '
        '材料快速改名ToolStripMenuItem
        '
        Me.材料快速改名ToolStripMenuItem.Name = "材料快速改名ToolStripMenuItem"
        Me.材料快速改名ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.材料快速改名ToolStripMenuItem.Text = "材料快速改名"
        '
        'TabStrip1
        '
        Me.TabStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabStrip1.FlipButtons = False
        Me.TabStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TabStripButton1, Me.ToolStripButton1, Me.ToolStripSeparator5, Me.TabStripButton2, Me.ToolStripSeparator4, Me.ToolStripButton2, Me.ToolStripButton12, Me.ToolStripButton3, Me.ToolStripSeparator6, Me.ToolStripLabel1})
        Me.TabStrip1.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.RenderStyle = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TabStrip1.SelectedTab = Nothing
        Me.TabStrip1.Size = New System.Drawing.Size(59, 183)
        Me.TabStrip1.TabIndex = 0
        Me.TabStrip1.Text = "TabStrip1"
        Me.TabStrip1.UseVisualStyles = True
        '
        'TabStripButton1
        '
        Me.TabStripButton1.Image = My.Resources.Resources.a02161
        Me.TabStripButton1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.TabStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TabStripButton1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabStripButton1.Name = "TabStripButton1"
        Me.TabStripButton1.Size = New System.Drawing.Size(58, 21)
        Me.TabStripButton1.Text = "    增加"
        Me.TabStripButton1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TabStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = My.Resources.Resources.a02310
        Me.ToolStripButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripButton1.Text = "    补充"
        Me.ToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(58, 6)
        '
        'TabStripButton2
        '
        Me.TabStripButton2.Image = My.Resources.Resources.a02165
        Me.TabStripButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TabStripButton2.Margin = New System.Windows.Forms.Padding(0)
        Me.TabStripButton2.Name = "TabStripButton2"
        Me.TabStripButton2.Size = New System.Drawing.Size(58, 21)
        Me.TabStripButton2.Text = "    删除"
        Me.TabStripButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(58, 6)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripButton2.Text = "埋石砼"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton12.Image = CType(resources.GetObject("ToolStripButton12.Image"), System.Drawing.Image)
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(59, 21)
        Me.ToolStripButton12.Text = "排高挖深"
        Me.ToolStripButton12.Visible = False
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(59, 21)
        Me.ToolStripButton3.Text = "定额号调"
        Me.ToolStripButton3.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(58, 6)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(58, 17)
        Me.ToolStripLabel1.Text = "计量单位:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Menu
        Me.TabPage2.Controls.Add(Me.SplitContainer5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(743, 189)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "取费和设置"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer5.IsSplitterFixed = True
        Me.SplitContainer5.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.Grid3)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.TextBox3)
        Me.SplitContainer5.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer5.Panel2.Controls.Add(Me.TextBox2)
        Me.SplitContainer5.Panel2.Controls.Add(Me.TextBox1)
        Me.SplitContainer5.Size = New System.Drawing.Size(737, 183)
        Me.SplitContainer5.SplitterDistance = 415
        Me.SplitContainer5.TabIndex = 0
        '
        'Grid3
        '
        Me.Grid3.CheckedImage = CType(resources.GetObject("Grid3.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid3.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid3.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid3.Location = New System.Drawing.Point(0, 0)
        Me.Grid3.Name = "Grid3"
        Me.Grid3.Size = New System.Drawing.Size(415, 183)
        Me.Grid3.TabIndex = 0
        Me.Grid3.UncheckedImage = CType(resources.GetObject("Grid3.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(108, 25)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(26, 21)
        Me.TextBox3.TabIndex = 58
        Me.TextBox3.Visible = False
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.GroupBox4)
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(318, 183)
        Me.Panel2.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grid5)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 119)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 64)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "系数设置C"
        '
        'Grid5
        '
        Me.Grid5.CheckedImage = CType(resources.GetObject("Grid5.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid5.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid5.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid5.Location = New System.Drawing.Point(3, 17)
        Me.Grid5.Name = "Grid5"
        Me.Grid5.Size = New System.Drawing.Size(312, 44)
        Me.Grid5.TabIndex = 0
        Me.Grid5.UncheckedImage = CType(resources.GetObject("Grid5.UncheckedImage"), System.Drawing.Bitmap)
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Grid6)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Location = New System.Drawing.Point(0, 51)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(318, 68)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "系数设置B"
        '
        'Grid6
        '
        Me.Grid6.CheckedImage = CType(resources.GetObject("Grid6.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid6.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid6.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid6.Location = New System.Drawing.Point(3, 17)
        Me.Grid6.Name = "Grid6"
        Me.Grid6.Size = New System.Drawing.Size(312, 48)
        Me.Grid6.TabIndex = 0
        Me.Grid6.UncheckedImage = CType(resources.GetObject("Grid6.UncheckedImage"), System.Drawing.Bitmap)
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Grid7)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(318, 51)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "系数设置A"
        '
        'Grid7
        '
        Me.Grid7.CheckedImage = CType(resources.GetObject("Grid7.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid7.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid7.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid7.Location = New System.Drawing.Point(3, 17)
        Me.Grid7.Name = "Grid7"
        Me.Grid7.Size = New System.Drawing.Size(312, 31)
        Me.Grid7.TabIndex = 0
        Me.Grid7.UncheckedImage = CType(resources.GetObject("Grid7.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(69, 19)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(33, 21)
        Me.TextBox2.TabIndex = 57
        Me.TextBox2.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(29, 19)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(34, 21)
        Me.TextBox1.TabIndex = 56
        Me.TextBox1.Visible = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.RichTextBoxPrintCtrl1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(743, 189)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "定额说明"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'RichTextBoxPrintCtrl1
        '
        Me.RichTextBoxPrintCtrl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBoxPrintCtrl1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBoxPrintCtrl1.Name = "RichTextBoxPrintCtrl1"
        Me.RichTextBoxPrintCtrl1.Size = New System.Drawing.Size(743, 189)
        Me.RichTextBoxPrintCtrl1.TabIndex = 0
        Me.RichTextBoxPrintCtrl1.Text = ""
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.SplitContainer13)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(743, 189)
        Me.TabPage12.TabIndex = 3
        Me.TabPage12.Text = "工程量"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'SplitContainer13
        '
        Me.SplitContainer13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer13.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer13.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer13.Name = "SplitContainer13"
        '
        'SplitContainer13.Panel1
        '
        Me.SplitContainer13.Panel1.Controls.Add(Me.TabStrip3)
        '
        'SplitContainer13.Panel2
        '
        Me.SplitContainer13.Panel2.Controls.Add(Me.SplitContainer17)
        Me.SplitContainer13.Size = New System.Drawing.Size(743, 189)
        Me.SplitContainer13.SplitterDistance = 54
        Me.SplitContainer13.TabIndex = 0
        '
        'TabStrip3
        '
        Me.TabStrip3.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabStrip3.FlipButtons = False
        Me.TabStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton5, Me.ToolStripButton6})
        Me.TabStrip3.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip3.Name = "TabStrip3"
        Me.TabStrip3.RenderStyle = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TabStrip3.SelectedTab = Nothing
        Me.TabStrip3.Size = New System.Drawing.Size(52, 189)
        Me.TabStrip3.TabIndex = 2
        Me.TabStrip3.Text = "TabStrip3"
        Me.TabStrip3.UseVisualStyles = True
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Image = My.Resources.Resources.a02132
        Me.ToolStripButton5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton5.Text = "    编辑"
        Me.ToolStripButton5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton5.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Image = My.Resources.Resources.a00003
        Me.ToolStripButton6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(51, 21)
        Me.ToolStripButton6.Text = "    保存"
        Me.ToolStripButton6.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'SplitContainer17
        '
        Me.SplitContainer17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer17.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer17.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer17.Name = "SplitContainer17"
        '
        'SplitContainer17.Panel1
        '
        Me.SplitContainer17.Panel1.Controls.Add(Me.SplitContainer14)
        '
        'SplitContainer17.Panel2
        '
        Me.SplitContainer17.Panel2.Controls.Add(Me.RichTextBox6)
        Me.SplitContainer17.Size = New System.Drawing.Size(685, 189)
        Me.SplitContainer17.SplitterDistance = 367
        Me.SplitContainer17.TabIndex = 2
        '
        'SplitContainer14
        '
        Me.SplitContainer14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer14.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer14.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer14.Name = "SplitContainer14"
        Me.SplitContainer14.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer14.Panel1
        '
        Me.SplitContainer14.Panel1.Controls.Add(Me.NumericUpDown2)
        Me.SplitContainer14.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer14.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer14.Panel2
        '
        Me.SplitContainer14.Panel2.Controls.Add(Me.TextBox9)
        Me.SplitContainer14.Size = New System.Drawing.Size(367, 189)
        Me.SplitContainer14.SplitterDistance = 30
        Me.SplitContainer14.TabIndex = 1
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(74, 5)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(34, 21)
        Me.NumericUpDown2.TabIndex = 5
        Me.NumericUpDown2.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "保留小数位"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(120, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "计算结果="
        '
        'TextBox9
        '
        Me.TextBox9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox9.Enabled = False
        Me.TextBox9.Location = New System.Drawing.Point(0, 0)
        Me.TextBox9.Multiline = True
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(367, 155)
        Me.TextBox9.TabIndex = 0
        '
        'RichTextBox6
        '
        Me.RichTextBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox6.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox6.Name = "RichTextBox6"
        Me.RichTextBox6.Size = New System.Drawing.Size(314, 189)
        Me.RichTextBox6.TabIndex = 5
        Me.RichTextBox6.Text = "使用说明" & Global.Microsoft.VisualBasic.ChrW(10) & "1、支持输入""Q""引用父节点的工程量。" & Global.Microsoft.VisualBasic.ChrW(10) & "2、本数学计算表达式，是符合数学计算表达式的，如：" & Global.Microsoft.VisualBasic.ChrW(10) & "  23+25*5           (10-5)" & _
            "*5+5     " & Global.Microsoft.VisualBasic.ChrW(10) & " sin30+ctg60+3^2" & Global.Microsoft.VisualBasic.ChrW(10) & "3、内置变量：RGF:人工费总计，CLF:材料总计，JXF:机械费总计" & Global.Microsoft.VisualBasic.ChrW(10) & "4、支持输入中文注释，并以{}标记。如：{基础土方}" & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem31, Me.ToolStripMenuItem32, Me.复制ToolStripMenuItem, Me.粘贴ToolStripMenuItem, Me.ToolStripMenuItem23001, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem13001, Me.ToolStripMenuItem51, Me.ToolStripMenuItem36, Me.ToolStripSeparator11001, Me.ToolStripMenuItem_xmtz, Me.ToolStripMenuItem34001, Me.ToolStripMenuItem71, Me.插入行ToolStripMenuItem, Me.ToolStripMenuItem59, Me.ToolStripMenuItem85, Me.ToolStripMenuItem30, Me.ToolStripMenuItem24001, Me.删除行ToolStripMenuItem, Me.ToolStripMenuItem73001, Me.ToolStripMenuItem37, Me.ToolStripMenuItem74, Me.ToolStripMenuItem10001, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19001, Me.ToolStripMenuItem77, Me.ToolStripSeparator10001, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem78001, Me.ToolStripMenuItem15, Me.ToolStripMenuItem19, Me.ToolStripMenuItem24})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(209, 576)
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem31.Text = "按计算手稿套定额"
        Me.ToolStripMenuItem31.Visible = False
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem32.Visible = False
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Image = CType(resources.GetObject("复制ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Image = CType(resources.GetObject("粘贴ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        'ToolStripMenuItem23001
        '
        Me.ToolStripMenuItem23001.Name = "ToolStripMenuItem23001"
        Me.ToolStripMenuItem23001.Size = New System.Drawing.Size(205, 6)
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Image = My.Resources.Resources.Clipboard_Copy
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem8.Text = "智能复制"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Image = My.Resources.Resources.Clipboard_Paste
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem9.Text = "智能粘贴"
        '
        'ToolStripMenuItem13001
        '
        Me.ToolStripMenuItem13001.Name = "ToolStripMenuItem13001"
        Me.ToolStripMenuItem13001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem13001.Visible = False
        '
        'ToolStripMenuItem51
        '
        Me.ToolStripMenuItem51.Image = CType(resources.GetObject("ToolStripMenuItem51.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem51.Name = "ToolStripMenuItem51"
        Me.ToolStripMenuItem51.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem51.Text = "填充序号"
        Me.ToolStripMenuItem51.Visible = False
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.Image = My.Resources.Resources.Star2
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem36.Text = "批量设置*序号"
        Me.ToolStripMenuItem36.Visible = False
        '
        'ToolStripSeparator11001
        '
        Me.ToolStripSeparator11001.Name = "ToolStripSeparator11001"
        Me.ToolStripSeparator11001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripSeparator11001.Visible = False
        '
        'ToolStripMenuItem_xmtz
        '
        Me.ToolStripMenuItem_xmtz.Image = My.Resources.Resources.Wizard
        Me.ToolStripMenuItem_xmtz.Name = "ToolStripMenuItem_xmtz"
        Me.ToolStripMenuItem_xmtz.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem_xmtz.Text = "编辑项目特征"
        Me.ToolStripMenuItem_xmtz.Visible = False
        '
        'ToolStripMenuItem34001
        '
        Me.ToolStripMenuItem34001.Name = "ToolStripMenuItem34001"
        Me.ToolStripMenuItem34001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem34001.Visible = False
        '
        'ToolStripMenuItem71
        '
        Me.ToolStripMenuItem71.Image = My.Resources.Resources._00295
        Me.ToolStripMenuItem71.Name = "ToolStripMenuItem71"
        Me.ToolStripMenuItem71.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.ToolStripMenuItem71.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem71.Text = "行后插入同级行"
        Me.ToolStripMenuItem71.Visible = False
        '
        '插入行ToolStripMenuItem
        '
        Me.插入行ToolStripMenuItem.Image = CType(resources.GetObject("插入行ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.插入行ToolStripMenuItem.Name = "插入行ToolStripMenuItem"
        Me.插入行ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.插入行ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.插入行ToolStripMenuItem.Text = "行前插入同级行"
        Me.插入行ToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem59
        '
        Me.ToolStripMenuItem59.Image = My.Resources.Resources.TreeViewAdd2
        Me.ToolStripMenuItem59.Name = "ToolStripMenuItem59"
        Me.ToolStripMenuItem59.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.ToolStripMenuItem59.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem59.Text = "插入子级行"
        Me.ToolStripMenuItem59.Visible = False
        '
        'ToolStripMenuItem85
        '
        Me.ToolStripMenuItem85.Image = My.Resources.Resources.a00226
        Me.ToolStripMenuItem85.Name = "ToolStripMenuItem85"
        Me.ToolStripMenuItem85.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem85.Text = "插入小计行"
        Me.ToolStripMenuItem85.Visible = False
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Image = My.Resources.Resources._00143
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem30.Text = "插入分页符"
        Me.ToolStripMenuItem30.Visible = False
        '
        'ToolStripMenuItem24001
        '
        Me.ToolStripMenuItem24001.Name = "ToolStripMenuItem24001"
        Me.ToolStripMenuItem24001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem24001.Visible = False
        '
        '删除行ToolStripMenuItem
        '
        Me.删除行ToolStripMenuItem.Image = CType(resources.GetObject("删除行ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.删除行ToolStripMenuItem.Name = "删除行ToolStripMenuItem"
        Me.删除行ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.删除行ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.删除行ToolStripMenuItem.Text = "删除行"
        Me.删除行ToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem73001
        '
        Me.ToolStripMenuItem73001.Name = "ToolStripMenuItem73001"
        Me.ToolStripMenuItem73001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem73001.Visible = False
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem37.Text = "导入已有项目清单和定额"
        '
        'ToolStripMenuItem74
        '
        Me.ToolStripMenuItem74.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem27})
        Me.ToolStripMenuItem74.Image = My.Resources.Resources.a00142
        Me.ToolStripMenuItem74.Name = "ToolStripMenuItem74"
        Me.ToolStripMenuItem74.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem74.Text = "在该节点下导入清单"
        Me.ToolStripMenuItem74.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem4.Text = "从EXCEL导入"
        Me.ToolStripMenuItem4.ToolTipText = "在指定的EXCEL文件中导入清单数据"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem5.Text = "从[算量插件]导入"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem27.Text = "从计算手稿导入清单"
        '
        'ToolStripMenuItem10001
        '
        Me.ToolStripMenuItem10001.Name = "ToolStripMenuItem10001"
        Me.ToolStripMenuItem10001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem10001.Visible = False
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem22, Me.ToolStripMenuItem25})
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem18.Text = "块功能"
        Me.ToolStripMenuItem18.Visible = False
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripMenuItem22.Text = "块导出"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripMenuItem25.Text = "块导入"
        '
        'ToolStripMenuItem19001
        '
        Me.ToolStripMenuItem19001.Name = "ToolStripMenuItem19001"
        Me.ToolStripMenuItem19001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem19001.Visible = False
        '
        'ToolStripMenuItem77
        '
        Me.ToolStripMenuItem77.Image = CType(resources.GetObject("ToolStripMenuItem77.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem77.Name = "ToolStripMenuItem77"
        Me.ToolStripMenuItem77.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem77.Text = "重排流水号"
        Me.ToolStripMenuItem77.Visible = False
        '
        'ToolStripSeparator10001
        '
        Me.ToolStripSeparator10001.Name = "ToolStripSeparator10001"
        Me.ToolStripSeparator10001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripSeparator10001.Visible = False
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Image = My.Resources.Resources._01090
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem6.Text = "标记"
        Me.ToolStripMenuItem6.Visible = False
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem7.Text = "取消标记"
        Me.ToolStripMenuItem7.Visible = False
        '
        'ToolStripMenuItem78001
        '
        Me.ToolStripMenuItem78001.Name = "ToolStripMenuItem78001"
        Me.ToolStripMenuItem78001.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripMenuItem78001.Visible = False
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem15.Text = "修改定额号"
        Me.ToolStripMenuItem15.Visible = False
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem19.Text = "删除系统节点"
        Me.ToolStripMenuItem19.Visible = False
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(208, 22)
        Me.ToolStripMenuItem24.Text = "批量设置技术条款编码"
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem72, Me.ToolStripMenuItem29, Me.ToolStripMenuItem65, Me.ToolStripMenuItem12, Me.ToolStripMenuItem3, Me.ToolStripMenuItem33, Me.ToolStripMenuItem14, Me.ToolStripMenuItem21, Me.ToolStripMenuItem39})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip3"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(142, 186)
        '
        'ToolStripMenuItem72
        '
        Me.ToolStripMenuItem72.Name = "ToolStripMenuItem72"
        Me.ToolStripMenuItem72.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem72.Text = "备用金"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem29.Text = "暂列金额"
        '
        'ToolStripMenuItem65
        '
        Me.ToolStripMenuItem65.Name = "ToolStripMenuItem65"
        Me.ToolStripMenuItem65.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem65.Text = "优惠金额"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem12.Text = "总价项目"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem3.Text = "暂定价项目"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem33.Text = "临时工程"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem14.Text = "设定-小计行"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(138, 6)
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(141, 22)
        Me.ToolStripMenuItem39.Text = "取消设定"
        '
        'ContextMenuStrip4
        '
        Me.ContextMenuStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HSJSMI, Me.ToolStripMenuItem56, Me.ToolStripMenuItem26, Me.选择ToolStripMenuItem, Me.取消基数ToolStripMenuItem, Me.ToolStripMenuItem42, Me.从算量插件引用工程量ToolStripMenuItem, Me.取消工程量引用ToolStripMenuItem, Me.ToolStripMenuItem35, Me.ToolStripMenuItem53, Me.ToolStripMenuItem17, Me.ToolStripSeparator10, Me.ToolStripMenuItem23})
        Me.ContextMenuStrip4.Name = "ContextMenuStrip4"
        Me.ContextMenuStrip4.Size = New System.Drawing.Size(197, 226)
        '
        'HSJSMI
        '
        Me.HSJSMI.Image = CType(resources.GetObject("HSJSMI.Image"), System.Drawing.Image)
        Me.HSJSMI.Name = "HSJSMI"
        Me.HSJSMI.Size = New System.Drawing.Size(196, 22)
        Me.HSJSMI.Text = "函数计算"
        '
        'ToolStripMenuItem56
        '
        Me.ToolStripMenuItem56.Name = "ToolStripMenuItem56"
        Me.ToolStripMenuItem56.Size = New System.Drawing.Size(196, 22)
        Me.ToolStripMenuItem56.Text = "概算工程量数学表达式"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(193, 6)
        '
        '选择ToolStripMenuItem
        '
        Me.选择ToolStripMenuItem.Image = CType(resources.GetObject("选择ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.选择ToolStripMenuItem.Name = "选择ToolStripMenuItem"
        Me.选择ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.选择ToolStripMenuItem.Text = "选择基数"
        '
        '取消基数ToolStripMenuItem
        '
        Me.取消基数ToolStripMenuItem.Name = "取消基数ToolStripMenuItem"
        Me.取消基数ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.取消基数ToolStripMenuItem.Text = "取消基数"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(193, 6)
        '
        '从算量插件引用工程量ToolStripMenuItem
        '
        Me.从算量插件引用工程量ToolStripMenuItem.Name = "从算量插件引用工程量ToolStripMenuItem"
        Me.从算量插件引用工程量ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.从算量插件引用工程量ToolStripMenuItem.Text = "从算量插件引用工程量"
        '
        '取消工程量引用ToolStripMenuItem
        '
        Me.取消工程量引用ToolStripMenuItem.Name = "取消工程量引用ToolStripMenuItem"
        Me.取消工程量引用ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.取消工程量引用ToolStripMenuItem.Text = "取消工程量引用"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(196, 22)
        Me.ToolStripMenuItem35.Text = "定位到算量插件"
        '
        'ToolStripMenuItem53
        '
        Me.ToolStripMenuItem53.Name = "ToolStripMenuItem53"
        Me.ToolStripMenuItem53.Size = New System.Drawing.Size(193, 6)
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(196, 22)
        Me.ToolStripMenuItem17.Text = "批量黏贴工程量"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(193, 6)
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(196, 22)
        Me.ToolStripMenuItem23.Text = "开发设置"
        Me.ToolStripMenuItem23.Visible = False
        '
        'ContextMenuStrip5
        '
        Me.ContextMenuStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemyy, Me.ToolStripMenuItem16, Me.ToolStripMenuItemqxyy, Me.ToolStripSeparator3, Me.ToolStripMenuItem61, Me.ToolStripMenuItem66, Me.ToolStripMenuItem34, Me.ToolStripMenuItem68, Me.ToolStripMenuItem69, Me.ToolStripMenuItem70, Me.ToolStripMenuItem28, Me.ToolStripMenuItem10, Me.ToolStripMenuItem13, Me.ToolStripMenuItem38})
        Me.ContextMenuStrip5.Name = "ContextMenuStrip5"
        Me.ContextMenuStrip5.Size = New System.Drawing.Size(279, 286)
        '
        'ToolStripMenuItemyy
        '
        Me.ToolStripMenuItemyy.Image = CType(resources.GetObject("ToolStripMenuItemyy.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemyy.Name = "ToolStripMenuItemyy"
        Me.ToolStripMenuItemyy.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItemyy.Text = "引用单价"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Image = My.Resources.Resources._00621
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem16.Text = "批量引用"
        '
        'ToolStripMenuItemqxyy
        '
        Me.ToolStripMenuItemqxyy.Name = "ToolStripMenuItemqxyy"
        Me.ToolStripMenuItemqxyy.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItemqxyy.Text = "取消引用"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(275, 6)
        '
        'ToolStripMenuItem61
        '
        Me.ToolStripMenuItem61.Image = My.Resources.Resources.Download1
        Me.ToolStripMenuItem61.Name = "ToolStripMenuItem61"
        Me.ToolStripMenuItem61.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem61.Text = "导入外部定额"
        '
        'ToolStripMenuItem66
        '
        Me.ToolStripMenuItem66.Name = "ToolStripMenuItem66"
        Me.ToolStripMenuItem66.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem66.Text = "导入内部定额"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem34.Text = "导入已有项目"
        '
        'ToolStripMenuItem68
        '
        Me.ToolStripMenuItem68.Name = "ToolStripMenuItem68"
        Me.ToolStripMenuItem68.Size = New System.Drawing.Size(275, 6)
        '
        'ToolStripMenuItem69
        '
        Me.ToolStripMenuItem69.Name = "ToolStripMenuItem69"
        Me.ToolStripMenuItem69.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem69.Text = "定额复制"
        '
        'ToolStripMenuItem70
        '
        Me.ToolStripMenuItem70.Name = "ToolStripMenuItem70"
        Me.ToolStripMenuItem70.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem70.Text = "定额粘贴"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem28.Text = "定额清除"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(275, 6)
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem13.Text = "套取基数（其他临时/安全费/保险费）"
        Me.ToolStripMenuItem13.Visible = False
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(278, 22)
        Me.ToolStripMenuItem38.Text = "安吉修正预留金空值"
        Me.ToolStripMenuItem38.Visible = False
        '
        'ContextMenuStrip10
        '
        Me.ContextMenuStrip10.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem20, Me.ToolStripMenuItem41, Me.ToolStripMenuItem43, Me.ToolStripMenuItem45, Me.ToolStripMenuItem44, Me.ToolStripMenuItem47, Me.ToolStripMenuItem82, Me.ToolStripMenuItem83, Me.ToolStripMenuItem84, Me.ToolStripMenuItem48, Me.ToolStripMenuItem49, Me.ToolStripMenuItem50, Me.ToolStripMenuItem52, Me.ToolStripMenuItem54, Me.ToolStripMenuItem55, Me.ToolStripMenuItem57, Me.ToolStripMenuItem75})
        Me.ContextMenuStrip10.Name = "ContextMenuStrip10"
        Me.ContextMenuStrip10.Size = New System.Drawing.Size(248, 378)
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem20.Text = "[1-1]建设单位开办费"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem41.Text = "[1-2]建设单位人员费"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem43.Text = "[1-3]工程管理经常费"
        '
        'ToolStripMenuItem45
        '
        Me.ToolStripMenuItem45.Name = "ToolStripMenuItem45"
        Me.ToolStripMenuItem45.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem45.Text = "[1-4]工程监理费"
        '
        'ToolStripMenuItem44
        '
        Me.ToolStripMenuItem44.Name = "ToolStripMenuItem44"
        Me.ToolStripMenuItem44.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem44.Text = "[1-5]经济技术服务费"
        '
        'ToolStripMenuItem47
        '
        Me.ToolStripMenuItem47.Name = "ToolStripMenuItem47"
        Me.ToolStripMenuItem47.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem47.Text = "[2-1]生产及管理单位提前进厂费"
        '
        'ToolStripMenuItem82
        '
        Me.ToolStripMenuItem82.Name = "ToolStripMenuItem82"
        Me.ToolStripMenuItem82.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem82.Text = "[2-2]生产职工培训费"
        '
        'ToolStripMenuItem83
        '
        Me.ToolStripMenuItem83.Name = "ToolStripMenuItem83"
        Me.ToolStripMenuItem83.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem83.Text = "[2-3]管理用具购置费"
        '
        'ToolStripMenuItem84
        '
        Me.ToolStripMenuItem84.Name = "ToolStripMenuItem84"
        Me.ToolStripMenuItem84.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem84.Text = "[2-4]工器具及生产家居购置费"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem48.Text = "[3-1]科学研究试验费"
        '
        'ToolStripMenuItem49
        '
        Me.ToolStripMenuItem49.Name = "ToolStripMenuItem49"
        Me.ToolStripMenuItem49.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem49.Text = "[3-2]前期勘察设计费"
        '
        'ToolStripMenuItem50
        '
        Me.ToolStripMenuItem50.Name = "ToolStripMenuItem50"
        Me.ToolStripMenuItem50.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem50.Text = "[3-3]工程勘察设计费"
        '
        'ToolStripMenuItem52
        '
        Me.ToolStripMenuItem52.Name = "ToolStripMenuItem52"
        Me.ToolStripMenuItem52.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem52.Text = "[4-1]工程质量检测费"
        '
        'ToolStripMenuItem54
        '
        Me.ToolStripMenuItem54.Name = "ToolStripMenuItem54"
        Me.ToolStripMenuItem54.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem54.Text = "[4-2]安全施工费"
        '
        'ToolStripMenuItem55
        '
        Me.ToolStripMenuItem55.Name = "ToolStripMenuItem55"
        Me.ToolStripMenuItem55.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem55.Text = "[4-3]工程保险费"
        '
        'ToolStripMenuItem57
        '
        Me.ToolStripMenuItem57.Name = "ToolStripMenuItem57"
        Me.ToolStripMenuItem57.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem57.Text = "[5]基本预备费"
        '
        'ToolStripMenuItem75
        '
        Me.ToolStripMenuItem75.Name = "ToolStripMenuItem75"
        Me.ToolStripMenuItem75.Size = New System.Drawing.Size(247, 22)
        Me.ToolStripMenuItem75.Text = "取消设定"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "START.gif")
        '
        'KZJ
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(994, 436)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.Name = "KZJ"
        Me.Text = "K组价"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl4.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.SplitContainer9.Panel1.ResumeLayout(False)
        Me.SplitContainer9.Panel1.PerformLayout()
        Me.SplitContainer9.Panel2.ResumeLayout(False)
        Me.SplitContainer9.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.SplitContainer10.Panel1.ResumeLayout(False)
        Me.SplitContainer10.Panel2.ResumeLayout(False)
        Me.SplitContainer10.ResumeLayout(False)
        Me.SplitContainer24.Panel1.ResumeLayout(False)
        Me.SplitContainer24.Panel2.ResumeLayout(False)
        Me.SplitContainer24.Panel2.PerformLayout()
        Me.SplitContainer24.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.SplitContainer18.Panel1.ResumeLayout(False)
        Me.SplitContainer18.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabControl3.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.ResumeLayout(False)
        Me.SplitContainer20.Panel1.ResumeLayout(False)
        Me.SplitContainer20.Panel2.ResumeLayout(False)
        Me.SplitContainer20.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.SplitContainer11.Panel1.ResumeLayout(False)
        Me.SplitContainer11.Panel2.ResumeLayout(False)
        Me.SplitContainer11.ResumeLayout(False)
        Me.SplitContainer8.Panel1.ResumeLayout(False)
        Me.SplitContainer8.Panel2.ResumeLayout(False)
        Me.SplitContainer8.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.TabPage11.ResumeLayout(False)
        Me.SplitContainer12.Panel1.ResumeLayout(False)
        Me.SplitContainer12.Panel1.PerformLayout()
        Me.SplitContainer12.Panel2.ResumeLayout(False)
        Me.SplitContainer12.ResumeLayout(False)
        Me.TabStrip2.ResumeLayout(False)
        Me.TabStrip2.PerformLayout()
        Me.SplitContainer16.Panel1.ResumeLayout(False)
        Me.SplitContainer16.Panel2.ResumeLayout(False)
        Me.SplitContainer16.ResumeLayout(False)
        Me.SplitContainer15.Panel1.ResumeLayout(False)
        Me.SplitContainer15.Panel1.PerformLayout()
        Me.SplitContainer15.Panel2.ResumeLayout(False)
        Me.SplitContainer15.Panel2.PerformLayout()
        Me.SplitContainer15.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage14.ResumeLayout(False)
        Me.SplitContainer21.Panel1.ResumeLayout(False)
        Me.SplitContainer21.Panel2.ResumeLayout(False)
        Me.SplitContainer21.ResumeLayout(False)
        Me.SplitContainer22.Panel1.ResumeLayout(False)
        Me.SplitContainer22.Panel1.PerformLayout()
        Me.SplitContainer22.Panel2.ResumeLayout(False)
        Me.SplitContainer22.ResumeLayout(False)
        Me.TabStrip4.ResumeLayout(False)
        Me.TabStrip4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.SplitContainer23.Panel1.ResumeLayout(False)
        Me.SplitContainer23.Panel1.PerformLayout()
        Me.SplitContainer23.Panel2.ResumeLayout(False)
        Me.SplitContainer23.ResumeLayout(False)
        Me.TabStrip5.ResumeLayout(False)
        Me.TabStrip5.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.TabPage15.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitContainer19.Panel1.ResumeLayout(False)
        Me.SplitContainer19.Panel1.PerformLayout()
        Me.SplitContainer19.Panel2.ResumeLayout(False)
        Me.SplitContainer19.Panel2.PerformLayout()
        Me.SplitContainer19.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabStrip1.ResumeLayout(False)
        Me.TabStrip1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.Panel2.PerformLayout()
        Me.SplitContainer5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage12.ResumeLayout(False)
        Me.SplitContainer13.Panel1.ResumeLayout(False)
        Me.SplitContainer13.Panel1.PerformLayout()
        Me.SplitContainer13.Panel2.ResumeLayout(False)
        Me.SplitContainer13.ResumeLayout(False)
        Me.TabStrip3.ResumeLayout(False)
        Me.TabStrip3.PerformLayout()
        Me.SplitContainer17.Panel1.ResumeLayout(False)
        Me.SplitContainer17.Panel2.ResumeLayout(False)
        Me.SplitContainer17.ResumeLayout(False)
        Me.SplitContainer14.Panel1.ResumeLayout(False)
        Me.SplitContainer14.Panel1.PerformLayout()
        Me.SplitContainer14.Panel2.ResumeLayout(False)
        Me.SplitContainer14.Panel2.PerformLayout()
        Me.SplitContainer14.ResumeLayout(False)
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.ContextMenuStrip4.ResumeLayout(False)
        Me.ContextMenuStrip5.ResumeLayout(False)
        Me.ContextMenuStrip10.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
