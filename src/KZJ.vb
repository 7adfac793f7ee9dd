' Declares the controls and the instance state of a Windows Forms window that is laid out with tab
' pages, split containers, several FlexCell grids, text and rich text boxes, radio buttons, check
' boxes and context menus. Each control is a Friend WithEvents field, so handlers declared with
' Handles clauses follow whatever instance is assigned to the field. The region at the end holds
' plain fields: an XML node, Double totals, strings, row and column positions, and Short counters.
' These fields start at their default values (0, False or Nothing) and keep their values between
' calls until members of the class assign them.
Imports System.Xml
Imports ADODB
Imports Microsoft.Win32
Imports FlexCell
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from any code in the same assembly. WithEvents means any
    ''' method with a Handles clause on the field is re-attached automatically when a new instance
    ''' is assigned, and detached when the field is set to Nothing.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Grid4 and the other Grid fields are all FlexCell.Grid, so cell reads and writes on them go
    ''' through that library's API rather than the standard Windows Forms grid.
    ''' </summary>
    Friend WithEvents Grid4 As FlexCell.Grid
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents Grid1 As FlexCell.Grid
    ''' <summary>
    ''' TabStrip1 has a different type from the TabControl fields, so code written for TabControl1,
    ''' TabControl2 or TabControl3 cannot be reused on it unchanged; its two buttons are ordinary
    ''' ToolStripButton instances.
    ''' </summary>
    Friend WithEvents TabStrip1 As Messir.Windows.Forms.TabStrip
    Friend WithEvents TabStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents Grid3 As FlexCell.Grid
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Grid5 As FlexCell.Grid
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Grid6 As FlexCell.Grid
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Grid7 As FlexCell.Grid
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Despite its name, this field is typed as a plain RichTextBox, so only RichTextBox members
    ''' are available through it.
    ''' </summary>
    Friend WithEvents RichTextBoxPrintCtrl1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents Grid0 As FlexCell.Grid
    Friend WithEvents RichTextBox4 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox3 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer8 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents GridM As FlexCell.Grid
    ''' <summary>
    ''' Each entry of this context menu is its own field, so an entry can be hidden, disabled or
    ''' renamed by touching only that field.
    ''' </summary>
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Some fields named like menu items are declared as ToolStripSeparator, for example
    ''' ToolStripMenuItem21 and ToolStripMenuItem68. Go by the declared type, not the name, to tell
    ''' a divider from a clickable entry.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem23001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem71 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 插入行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem59 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 删除行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem73001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem74 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem78001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem85 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem51 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem77 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem72 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem65 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HSJSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem56 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 选择ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 取消基数ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 从算量插件引用工程量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 取消工程量引用ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStrip5 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemyy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemqxyy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem61 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem66 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem68 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem69 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem70 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip10 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem41 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem45 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem44 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Windows Forms makes radio buttons that share a parent container mutually exclusive, so which
    ''' of these buttons switch each other off depends on their parent controls, not on their
    ''' numbering.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStripMenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Grid8 As FlexCell.Grid
    Friend WithEvents ToolStripMenuItem_xmtz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34001 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TreeView4 As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage15 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer19 As System.Windows.Forms.SplitContainer
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripMenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem36 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 材料快速改名ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer24 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Unlike the radio buttons, these check boxes are independent of each other, so any
    ''' combination of them can be checked at once.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStripMenuItem38 As System.Windows.Forms.ToolStripMenuItem

#Region "【定义】"

    ''' <summary>
    ''' nd is Public and stays Nothing until assigned, so any member that reads its child nodes or
    ''' attributes before it is set will throw NullReferenceException.
    ''' </summary>
    Public nd As XmlNode
    ''' <summary>
    ''' A Dim at class level is Private, so ndx is visible only inside this class, unlike nd.
    ''' </summary>
    Dim ndx As XmlNode
    Dim mStarImage As Image
    ''' <summary>
    ''' In VB.NET the single As clause applies to every name in the list, so both KROW and LX are
    ''' Short.
    ''' </summary>
    Public KROW, LX As Short
    ''' <summary>
    ''' Long is 64-bit in VB.NET, so these positions are wider than the Short row fields. With
    ''' default overflow checking, copying a value above 32767 into a Short such as dqrow throws
    ''' OverflowException.
    ''' </summary>
    Private mlngRow As Long, mlngCol As Long
    ''' <summary>
    ''' These Public Double totals start at 0 and keep their values across calls. A total built by
    ''' adding to one of them therefore includes its previous value unless it is set back to 0
    ''' first.
    ''' </summary>
    Public TJ_RGHJ As Double, _
           TJ_CLHJ As Double, _
           TJ_JXHJ As Double, _
           TJ_ZJGCF As Double, _
           TJ_JRZJGCF As Double
    ''' <summary>
    ''' TJ_QTFY is declared apart from the Public totals above it, so it is Private and can be read
    ''' only inside this class.
    ''' </summary>
    Dim TJ_QTFY As Double
    ''' <summary>
    ''' tjqtclf, tjlxclf and tjqtjxf are Public Doubles that start at 0, so code outside this class
    ''' can read them or overwrite them.
    ''' </summary>
    Public tjqtclf As Double
    Public tjlxclf As Double
    Public tjqtjxf As Double
    ''' <summary>
    ''' This line declares two Private Doubles, both starting at 0.
    ''' </summary>
    Dim tjlxjcf As Double, tjqtjcf As Double
    Dim tjtzclf As Double
    ''' <summary>
    ''' la19, la20 and la21 are Nothing until assigned, so calling a String method on them first
    ''' throws NullReferenceException.
    ''' </summary>
    Private la19 As String
    Private la20 As String
    Private la21 As String
    Private sj As String
    ''' <summary>
    ''' DJ starts as False, so any branch that tests it takes the False path until some member sets
    ''' it.
    ''' </summary>
    Private DJ As Boolean
    ''' <summary>
    ''' As a Short, dqrow can hold a row index only up to 32767.
    ''' </summary>
    Private dqrow As Short
    ''' <summary>
    ''' The array is Nothing until it is assigned or given bounds with ReDim, so calling UBound on
    ''' it or reading its Length before then throws.
    ''' </summary>
    Private rowsj() As String '标段转换用
    Private rowysj As String
    ''' <summary>
    ''' copydata is Public, so other code in the program can read or replace the copied text between
    ''' calls.
    ''' </summary>
    Public copydata As String
    ''' <summary>
    ''' Like rowsj, kr and XTA are Nothing until assigned or dimensioned with ReDim.
    ''' </summary>
    Private kr() As String
    Private XTA() As String
    Private sjj As String
    ''' <summary>
    ''' All six are Short fields, not locals. Two methods that use the same letter share one value,
    ''' so a method called from inside another method's loop over i changes that loop's counter.
    ''' With default checking, counting past 32767 throws OverflowException.
    ''' </summary>
    Private i, j, k, l, m, n As Short
    ''' <summary>
    ''' bc_rg and the field below it are Private Doubles that start at 0 and keep their values
    ''' across calls until reassigned.
    ''' </summary>
    Private bc_rg As Double
    Private bc_cl As Double
#End Region

End Class
