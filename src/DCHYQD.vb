' This form fills its grid with bill-of-quantity rows copied from the tree-structured grid
' FXMQD.GridM and exports them as an indented XML file in GB2312. On load, when DFA is "YES", a
' combo box lists the GridM rows whose column 5 tag is "2", and choosing one refills the grid
' through SCQD; otherwise SCQD(1) runs once. The user can delete grid rows before Button1 writes
' each remaining row as a QD element under a Project element.
Imports System.Xml
Public Class DCHYQD
    ''' <summary>
    ''' Loop index for SCQD; as an Int16 it cannot pass 32767.
    ''' </summary>
    Dim ik As Int16
    Dim xmldoc As New XmlDocument
    Dim nd, ndx As XmlNode
    Dim Stpath8 As String
    Dim SAVEFile As New System.Windows.Forms.SaveFileDialog()
    Dim node As Node
    Dim FBnode As Node
    Dim intCurrentRow As Integer
    Dim dqrow As Int16
    Dim FBrow As Int16
    Dim objNode As Node
    Private Sub DCHYQD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\擎洲水利清单.flx")
            Me.Grid1.Rows = 1
            ' Column 11 holds the GridM column 5 tag; it stays hidden but is still exported as the
            ' LE attribute.
            Me.Grid1.Column(11).Visible = False
            If DFA = "YES" Then
                Me.SplitContainer2.Panel1Collapsed = False
                Me.ComboBox1.Items.Clear()
                With FXMQD.GridM
                    For i = 1 To .Rows - 1
                        If .Cell(i, 5).Tag = "2" Then
                            ' Items take the form "rowNumber-name", for example "12-name", and the
                            ' part before the first hyphen is parsed back into a GridM row number.
                            Me.ComboBox1.Items.Add(i & "-" & .Cell(i, 6).Text)
                        End If
                    Next
                End With
                ' If no row has tag "2", Items(0) throws and the Catch shows the exception text.
                Me.ComboBox1.Text = Me.ComboBox1.Items(0)
                SCQD(Me.ComboBox1.Text.Split("-").GetValue(0))
            Else
                Me.SplitContainer2.Panel1Collapsed = True
                SCQD(1)
            End If
            
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        
    End Sub

  

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Removed rows are simply absent from the next export.
        Me.Grid1.Selection.DeleteByRow()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            SAVEFile.Title = "选定导出路径"
            SAVEFile.Filter = "擎洲水利清单交换格式(*.擎洲水利清单)|*.擎洲水利清单|all files(*.*)|*.*"
            SAVEFile.FilterIndex = 1
            SAVEFile.OverwritePrompt = True
            SAVEFile.DefaultExt = "擎洲水利清单"
            If SAVEFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Stpath8 = SAVEFile.FileName
                Dim XMLWriter As XmlTextWriter
                ' The dialog has already confirmed any overwrite, and this constructor creates the
                ' file.
                XMLWriter = New XmlTextWriter(Me.Stpath8, System.Text.Encoding.GetEncoding("GB2312"))
                XMLWriter.Formatting = Formatting.Indented
                XMLWriter.WriteStartDocument(True)
                XMLWriter.WriteStartElement("Project")
                XMLWriter.WriteAttributeString("Name", GetPValuebyCode("GCMC"))
                XMLWriter.WriteAttributeString("Code", GetPValuebyCode("HTBH"))
                With Me.Grid1
                    ' Row 0 is the header, so data rows start at 1.
                    For FBrow = 1 To .Rows - 1
                        XMLWriter.WriteStartElement("QD")
                      
                        XMLWriter.WriteAttributeString("LE", .Cell(FBrow, 11).Text)
                        XMLWriter.WriteAttributeString("序号", .Cell(FBrow, 1).Text)
                        XMLWriter.WriteAttributeString("编码", .Cell(FBrow, 2).Text)
                        XMLWriter.WriteAttributeString("清单名称", .Cell(FBrow, 3).Text)
                        XMLWriter.WriteAttributeString("单位", .Cell(FBrow, 4).Text)
                        XMLWriter.WriteAttributeString("工程量", .Cell(FBrow, 5).Text)
                        XMLWriter.WriteAttributeString("建安单价", .Cell(FBrow, 6).Text)
                        XMLWriter.WriteAttributeString("设备单价", .Cell(FBrow, 7).Text)
                        XMLWriter.WriteAttributeString("技术条款", .Cell(FBrow, 8).Text)
                        XMLWriter.WriteAttributeString("备注", .Cell(FBrow, 9).Text)
                        XMLWriter.WriteAttributeString("单价分析表输出标记", .Cell(FBrow, 10).Text)
                        XMLWriter.WriteEndElement()
                    Next
                End With


                ' Closes Project; Close then releases the file before the form shuts.
                XMLWriter.WriteEndElement()
                XMLWriter.Flush()
                XMLWriter.Close()
                MsgBox("已经完成格式导出！")
                Me.Close()
                Me.Dispose()
            End If
        Catch f As Exception
            MsgBox(f.ToString)
        End Try
        
    End Sub
    ''' <summary>
    ''' Rebuilds Grid1 from the children of one GridM header row, so earlier edits and deletions in
    ''' Grid1 are discarded.
    ''' </summary>
    Public Sub SCQD(ByRef kr As Int16)
        With FXMQD.GridM
            Me.Grid1.Rows = 1
            ' Repainting is suspended while rows are added and restored at the end.
            Me.Grid1.AutoRedraw = False
            ' k is the next Grid1 row to fill, just below the header.
            k = 1
            objNode = m_Root.FindNode(kr + 1)
            ' The child count bounds the scan, so for kr = 12 with 5 children, GridM rows 13 to 17
            ' are read.
            For ik = kr + 1 To kr + objNode.ChildrenCount
                ' And binds tighter than Or, so a row is copied when columns 3 and 5 together are
                ' not empty and DEMC is false, or whenever column 23 reads "小计行".
                If Not .Cell(ik, 3).Text & .Cell(ik, 5).Text = "" And Not DEMC(.Cell(ik, 23).Text) Or .Cell(ik, 23).Text = "小计行" Then
                    Me.Grid1.AddItem("", True)
                    Me.Grid1.Cell(k, 1).Text = .Cell(ik, 3).Text
                    Me.Grid1.Cell(k, 2).Text = .Cell(ik, 5).Text
                    Me.Grid1.Cell(k, 3).Text = .Cell(ik, 6).Text
                    Me.Grid1.Cell(k, 4).Text = .Cell(ik, 10).Text
                    ' Grid1 columns 6 and 7, the unit prices, are left empty here.
                    Me.Grid1.Cell(k, 5).Text = .Cell(ik, 12).Text
                    Me.Grid1.Cell(k, 8).Text = .Cell(ik, 19).Text
                    Me.Grid1.Cell(k, 9).Text = .Cell(ik, 20).Text
                    Me.Grid1.Cell(k, 10).Text = .Cell(ik, 42).Text
                    Me.Grid1.Cell(k, 11).Text = .Cell(ik, 5).Tag
                    k += 1
                End If
                
            Next
            Me.Grid1.AutoRedraw = True
            Me.Grid1.Refresh()
        End With
       
    End Sub

    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        ' Any change of selection reloads the grid through the parsed row number.
        SCQD(Me.ComboBox1.Text.Split("-").GetValue(0))
    End Sub
End Class
