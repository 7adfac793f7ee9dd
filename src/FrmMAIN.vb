' Declares the designer-managed half of the main form. It holds the controls the form hosts as
' WithEvents fields, so their events can be bound with Handles clauses. It also holds form-wide
' working state: a shared WebClient, Int16 scratch counters, two thread-pool timers, an
' XmlDocument with node fields, and a user32 key-state import. Because all of this lives on the
' one form instance, any method of the class that uses these fields shares their values across
' calls.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.Odbc
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Xml
Imports System.Net.Mail
Imports System.Threading
Imports System.Management
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Xml.XPath
Imports RichTextBoxPrintCtrl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets other classes in the assembly reach these controls, and WithEvents lets handlers
    ''' attach through Handles clauses, so renaming one breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuItem41 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem44 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 统计分析ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem51 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem52 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem53 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem54 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem55 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem56 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem57 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 导入PM招标文件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出PM组价文件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem59 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripMenuItem61 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem65 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 安吉投标文件检查ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem66 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem68 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem69 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents 显示三级子分部ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开发项目特征到备注ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripMenuItem70 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 生成水利审价数据ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' One WebClient is reused for the form's lifetime, and it runs only one operation at a time,
    ''' so starting a request while another is still busy fails.
    ''' </summary>
    Dim wClient As New WebClient
    ''' <summary>
    ''' Int16 holds only -32768 to 32767, and VB's default overflow checking throws
    ''' OverflowException once a counter passes that, for example a loop over 40000 rows.
    ''' </summary>
    Dim i, j, k, l, m, n, fzoldrow, XSJB As Int16
    Dim rowsj() As String
    Dim rowysj As String
    Public SFYGX As Boolean
    Dim drsslx As Boolean
    Dim m8_Row As Int32
    ''' <summary>
    ''' Keeping the timers in fields holds references so they are not garbage-collected, and their
    ''' callbacks run on thread-pool threads, so touching controls from them has to go through
    ''' Invoke.
    ''' </summary>
    Public objTimer As System.Threading.Timer
    Private objTimera As System.Threading.Timer
    Dim xmldoc As New XmlDocument
    Dim ndx As XmlNode
    Public nd As XmlNode


    ''' <summary>
    ''' The returned Short has its high bit set while the key with virtual-key code vKey is held
    ''' down, so a negative result means the key is pressed.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short

    Dim Rtn As Long
    Dim sStr As String
End Class
