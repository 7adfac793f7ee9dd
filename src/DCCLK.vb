Option Strict Off
Option Explicit On

Public Class DCCLK

    Public Sub New()
        ' With On Error Resume Next, a missing .FLX file or a failing grid call is skipped and
        ' construction continues with whatever layout was applied.
        On Error Resume Next
        InitializeComponent()
        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\材料库.FLX")

            If RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.NotRaised
            End If
            .Cols = 13
            ' Column 12 holds the check state that Load sets to "1" and that Button1 tests.
            .Column(12).CellType = FlexCell.CellTypeEnum.CheckBox

            ' Setting Rows to 1 keeps only the header row, dropping any data rows from the loaded
            ' file, so Load starts from an empty body.
            .Rows = 1
            .Cell(0, 0).Text = "序号"
            .Cell(0, 12).Text = "选择"
            ' Hidden columns 5, 6, 9, 10 and 11 are still exported, because Button1 reads columns
            ' 1–11 regardless of width.
            .Column(5).Width = 0
            .Column(6).Width = 0
            .Column(9).Width = 0
            .Column(10).Width = 0
            .Column(11).Width = 0
            .Refresh()
        End With
    End Sub
  
    Private Sub DCCLK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Grid1.AutoRedraw = False
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A source row is skipped when gljfl returns 50 for its column 1 or when its
                ' column 15 reads 引用 or 引用基数.
                If DM.gljfl(.Cell(i, 1).Text) <> 50 And .Cell(i, 15).Text <> "引用" And .Cell(i, 15).Text <> "引用基数" Then
                    ' The fields are source columns 1–8, an empty field, source column 10, source
                    ' column 17, and "1". The doubled vbTab produces the empty ninth field, and
                    ' the final "1" lands in the checkbox column so each row starts checked.
                    Grid1.AddItem(.Cell(i, 1).Text & vbTab & .Cell(i, 2).Text & vbTab & .Cell(i, 3).Text & vbTab & .Cell(i, 4).Text & vbTab & .Cell(i, 5).Text & vbTab & .Cell(i, 6).Text & vbTab & .Cell(i, 7).Text & vbTab & .Cell(i, 8).Text & vbTab & vbTab & .Cell(i, 10).Text & vbTab & .Cell(i, 17).Text & vbTab & "1", True)
                End If
            Next i
        End With
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim WsElement As Xml.XmlElement
            Dim sa2 As String
            Dim FF As String
            Dim mydocument As New Xml.XmlDocument
            Dim saveFileDialog1 As New SaveFileDialog
            saveFileDialog1.Title = "选定导出路径"
            saveFileDialog1.InitialDirectory = Application.StartupPath & "\材料库文件\"
            saveFileDialog1.Filter = "擎洲水利材料库(*.clk)|*.clk|all files(*.*)|*.*"
            saveFileDialog1.FilterIndex = 1
            saveFileDialog1.OverwritePrompt = True
            saveFileDialog1.DefaultExt = "clk"
            If (saveFileDialog1.ShowDialog() = DialogResult.OK) Then
                FF = saveFileDialog1.FileName
                Dim m_xmlw As New Xml.XmlTextWriter(FF, System.Text.Encoding.UTF8)
                m_xmlw.Formatting = Xml.Formatting.Indented
                m_xmlw.WriteStartDocument()
                m_xmlw.WriteStartElement("DRABENIX")
                m_xmlw.WriteStartElement("一般模式")
                m_xmlw.WriteStartElement("软件设置")
                With FrmMAIN.RJCSGRID
                    ' With seven setting values a to g, this gives "235|a|b|c|d|e|f|g|", which has
                    ' a trailing separator.
                    sa2 = "235|" & .Cell(2, 2).Text _
                    & "|" & .Cell(3, 2).Text _
                    & "|" & .Cell(4, 2).Text _
                    & "|" & .Cell(5, 2).Text _
                    & "|" & .Cell(6, 2).Text _
                    & "|" & .Cell(7, 2).Text _
                    & "|" & .Cell(8, 2).Text _
                    & "|"
                End With
                m_xmlw.WriteElementString("软件参数", sa2)
                m_xmlw.WriteEndElement()
                m_xmlw.WriteStartElement("价格库")
                m_xmlw.WriteStartElement("材料库")
                With Grid1
                    sa2 = ""
                    For i = 1 To .Rows - 1
                        ' Only rows whose checkbox reads "1" are written.
                        If .Cell(i, 12).Text = "1" Then
                            ' Eleven cells are joined with ten separators and no trailing "|".
                            For j = 1 To 11
                                If j = 1 Then
                                    sa2 = .Cell(i, j).Text
                                Else
                                    sa2 = sa2 & "|" & .Cell(i, j).Text
                                End If
                            Next j
                            ' The element name uses the grid row index, so unchecked rows leave
                            ' gaps, for example R1 followed by R3.
                            WsElement = mydocument.CreateElement("R" & i)
                            WsElement.InnerText = Safer(sa2, mGetString_SAVE())
                            WsElement.WriteTo(m_xmlw)
                        End If
                    Next i
                End With
                ' These four calls close 材料库, 价格库, 一般模式 and DRABENIX in that order.
                m_xmlw.WriteEndElement()
                m_xmlw.WriteEndElement()
                m_xmlw.WriteEndElement()
                m_xmlw.WriteEndElement()
                m_xmlw.Flush()
                m_xmlw.Close()
            Else
                ' If the dialog is cancelled, nothing is written and the form stays open.
                Exit Sub
            End If
            Me.Close()
            Me.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
