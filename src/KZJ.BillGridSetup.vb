' Sets up the form's main FlexCell grid: the constructor fixes its draw mode and default row
' height, then the GridM Load handler sets colours, hidden and locked columns, and header text.
' The column layout depends on LX: value 1 hides and locks columns 25 to 41, while value 2 hides
' and locks every column from 25 to the last. Each batch of changes is made with AutoRedraw off,
' then AutoRedraw is turned back on and Refresh is called, so the grid repaints once. The class
' also declares XML, ADODB connection and list fields.
Imports ADODB
Imports System.Xml
Imports FlexCell
Imports System.IO.Directory
Imports garvidor.ClassAction
Imports garvidor.PublicValue
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

        With Me.GridM
            ' Redraw stays off while properties change so each change doesn't repaint the grid.
            .AutoRedraw = False

            .DrawMode = 1

            .DefaultRowHeight = 23

            .AutoRedraw = True

            .Refresh()
        End With

    End Sub

    Private Sub GridM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridM.Load
        Try
            Dim Simg As Image
            ' Images(0) throws if ImageList1 is empty, and the Catch below shows that error.
            Simg = Me.ImageList1.Images(0)
            mStarImage = Simg

            With Me.GridM
                .AutoRedraw = False
                ' Only when PSFA differs from 经典方案 are both row colours set to white and the grid
                ' lines to light grey; otherwise the designer colours stay.
                If PSFA <> "经典方案" Then
                    .BackColor1 = System.Drawing.Color.White
                    .BackColor2 = System.Drawing.Color.White
                    .GridColor = System.Drawing.Color.FromArgb(255, 192, 192, 192)
                End If
                .Column(2).Visible = False
                .Column(4).Visible = False
                .Column(8).Visible = False
                .Column(9).Visible = False
                .Column(11).Visible = False
                .Column(13).Visible = False
                .Column(14).Visible = False
                .Column(21).Visible = False
                .Column(22).Visible = False
                Select Case LX
                    Case 1
                        ' Columns 25 to 41 inclusive (17 columns) are both hidden and locked, so
                        ' they stay read-only if they are later shown.
                        For k = 25 To 41
                            .Column(k).Visible = False
                        Next
                        For k = 25 To 41
                            .Column(k).Locked = True
                        Next

                        .Column(46).Visible = False
                        .Column(47).Visible = False
                        ' Columns 46 and 47 of FXMQD's grid, not this grid, are shown only when
                        ' RJDQ equals 诸暨.
                        If RJDQ = "诸暨" Then
                            FXMQD.GridM.Column(46).Visible = True
                            FXMQD.GridM.Column(47).Visible = True
                        Else
                            FXMQD.GridM.Column(46).Visible = False
                            FXMQD.GridM.Column(47).Visible = False
                        End If
                        ' vbCr splits the header into two lines, and WrapText with a row height of
                        ' 28 lets both lines show.
                        .Cell(0, 42).WrapText = True
                        .Cell(0, 42).Text = "单价表" & vbCr & "填报标识"
                        .Cell(0, 19).WrapText = True
                        .Cell(0, 19).Text = "技术条" & vbCr & "款编码"
                        .Cell(0, 48).WrapText = True
                        .Cell(0, 48).Text = "重点" & vbCr & "清单"
                        .Row(0).Height = 28

                    Case 2

                        ' Cols - 1 is the last column index, so the range follows the grid's
                        ' current width.
                        For k = 25 To .Cols - 1
                            .Column(k).Visible = False
                            .Column(k).Locked = True
                        Next
                        .Column(16).Visible = False

                        .Column(18).Visible = False
                        .Column(19).Visible = False
                        .Row(0).Height = 28
                        .Column(7).Visible = False
                        .Column(1).Visible = False
                        ' Column 2 is hidden above for every case and is shown again only in this
                        ' case.
                        .Column(2).Visible = True
                End Select
                If RunOnVista = True Then
                    .FixedRowColStyle = FixedRowColStyleEnum.dl4
                End If
                .AutoRedraw = True
                .Refresh()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try
    End Sub
    Dim xmldoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
    Dim drsslx As Boolean = False
    Friend xg As Boolean = False
    Public CNN3 As Connection = New Connection
    Public CNN4 As Connection = New Connection


    Public G6AL As ArrayList = New ArrayList()
    Public G7AL As ArrayList = New ArrayList()
    Dim xsbd As Boolean = True
    ''' <summary>
    ''' The settings path is built from the application's startup folder.
    ''' </summary>
    Dim setpath As String = Application.StartupPath() + "\SETTING\SYSTEM\设置.xml"
    Dim yx As Boolean = True
    Dim Mog As Dog = New Dog

End Class
