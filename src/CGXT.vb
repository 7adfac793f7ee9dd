' Sets up the CGXT window's controls and form-level state, then prepares the window when it loads.
' The Load handler copies the option check boxes on the FFLK form into the shared CGFLROW value
' and fills a font list. It then calls shu and picks the generation modes offered in ComboBox5
' from XTGZMS and a cell of FrmMAIN's RJCSGRID. Errors are set to resume-next for the whole
' handler, so a failing step is skipped and the rest of the setup still runs.
Imports System.Web
Imports System.Math

Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton26 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton27 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBox3 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripButton28 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton29 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Grid5 As FlexCell.Grid
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Dim Mog As New Dog
    Dim xhl As Double = 0.0
    Public m_Tree As New Node
    Public m_BZTree As New Node
    Dim m_Col As Integer = 1
    Dim pd As Boolean = False
    Dim LSH As Double = 0
    Dim NetDog As New Dog
    Dim xmldoc As New System.Xml.XmlDocument
    Dim sj As String = ""
    Dim nd As Xml.XmlNode = Nothing
    Dim doc As New Xml.XmlDocument
    ''' <summary>
    ''' This path is built when the form instance is created, so it points at SETTING\SYSTEM beneath
    ''' whatever folder the application started from.
    ''' </summary>
    Dim setpath As String = Application.StartupPath & "\SETTING\SYSTEM\REG.xml"
    Dim Length As Long

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls that the Load handler
    ''' configures.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CGXT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        ' In owner-drawn fixed mode the tab headers are painted only by code that handles
        ' DrawItem, not by the system.
        TabControl2.DrawMode = TabDrawMode.OwnerDrawFixed
        TabControl2.Alignment = TabAlignment.Left
        gd = 1
        Grid4.SelectionMode = CType(3, FlexCell.SelectionModeEnum)
        ' For example, with CheckBox1 ticked, CheckBox5 clear and CheckBox6 ticked, CGFLROW
        ' becomes 2. If CheckBox5 is ticked and CheckBox6 is clear, no branch matches, so CGFLROW
        ' keeps whatever value it already held.
        If FFLK.CheckBox1.Checked = False Then
            CGFLROW = 0
        Else
            If FFLK.CheckBox1.Checked = True Then
                If FFLK.CheckBox5.Checked = False And FFLK.CheckBox6.Checked = False Then
                    CGFLROW = 1
                ElseIf FFLK.CheckBox5.Checked = False And FFLK.CheckBox6.Checked = True Then
                    CGFLROW = 2
                ElseIf FFLK.CheckBox5.Checked = True And FFLK.CheckBox6.Checked = True Then
                    CGFLROW = 3
                End If
            End If
        End If


        ' Every installed font family name is added to the font picker on each load, in the order
        ' FontFamily.Families returns them.
        For Each ff As FontFamily In FontFamily.Families
            ToolStripComboBox1.Items.Add(ff.Name)
        Next
        shu()
        ' For XTGZMS 1 or 2 the list depends on a grid cell. For 3 to 5 it is rebuilt in a fixed
        ' order. For any other value ComboBox5 is left as it was.
        Select Case XTGZMS
            Case 1, 2
                ' The cell text is compared with 1, so only a cell reading 1 rebuilds the list.
                ' Any other text leaves ComboBox5 untouched.
                Select Case FrmMAIN.RJCSGRID.Cell(9, 2).Text
                    Case 1
                        ComboBox5.Items.Clear()
                        ' Both branches add the same four entries. They differ only in which
                        ' project-list option comes first and becomes the displayed text: the
                        ' by-list one for 安吉 or when CheckBox13 is ticked, otherwise the by-quota
                        ' one.
                        If RJDQ = "安吉" Or FrmMAIN.CheckBox13.Checked = True Then
                            ComboBox5.Text = "项目清单-按清单生成"
                            ComboBox5.Items.Add("项目清单-按清单生成")
                            ComboBox5.Items.Add("项目清单-按定额生成")
                        Else
                            ComboBox5.Text = "项目清单-按定额生成"
                            ComboBox5.Items.Add("项目清单-按定额生成")
                            ComboBox5.Items.Add("项目清单-按清单生成")
                        End If
                        ComboBox5.Items.Add("基础单价-按定额生成")
                        ComboBox5.Items.Add("基础单价-按清单生成")

                End Select
            Case 3, 4, 5
                ' Unlike modes 1 and 2, these modes set no displayed text, so ComboBox5.Text stays
                ' as it was before.
                ComboBox5.Items.Clear()
                ComboBox5.Items.Add("项目清单-按定额生成")
                ComboBox5.Items.Add("项目清单-按清单生成")
                ComboBox5.Items.Add("基础单价-按定额生成")
                ComboBox5.Items.Add("基础单价-按清单生成")
        End Select
    End Sub
End Class
