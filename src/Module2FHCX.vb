' Keeps grid snapshots as XML strings. ffcx picks the grid of the active tab and calls TOSTR,
' which leaves the XML in HFCXSJ, then appends it to myAL behind a "3┇" or "4┇" prefix. gridload
' rebuilds a grid from the XML in stxml(1), restoring cell text, cell tags and the tree's
' collapsed rows. The counters i, j and k are module fields shared by both routines.
Imports System.Xml
Module Module2FHCX

    ''' <summary>
    ''' Snapshot list, oldest first; each entry is the key digit, "┇" and the XML from TOSTR.
    ''' </summary>
    Public myAL As New ArrayList
    Public myhf As New ArrayList
    Dim DQNODE As Node
    Dim i, j, k As Short

#Region "保存新的回复操作到字符串追加到myAL"
    ''' <summary>
    ''' Output has no XML declaration, so the string can follow a key prefix. Each row becomes an
    ''' element ROWn whose text is columns 1 to Cols-1 joined by "|", so cells A, B, C give "A|B|C".
    ''' Key 3 also records the active cell and top row on KEY1; keys 3 and 4 add cell tags and the
    ''' tree node's Expanded flag as attributes.
    ''' </summary>
    Sub TOSTR(ByRef KEY As Short)
        On Error Resume Next

        Dim SetSetting As New XmlWriterSettings
        SetSetting.OmitXmlDeclaration = True
        SetSetting.NewLineOnAttributes = True
        Dim readxmlStr As New System.IO.StringWriter

        Dim EwrRead As XmlWriter
        Dim cell As String = ""

        Dim ELE_new As Xml.XmlElement
        Dim xmlHAHA As New XmlDocument
        Select Case KEY
            Case 3
                With FXMQD.GridM
                    EwrRead = System.Xml.XmlWriter.Create(readxmlStr, SetSetting)
                    EwrRead.WriteStartElement("KEY1")
                    EwrRead.WriteAttributeString("X", .ActiveCell.Row)
                    EwrRead.WriteAttributeString("Y", .ActiveCell.Col)
                    EwrRead.WriteAttributeString("TOP", .TopRow)
                    For i = 1 To .Rows - 1
                        ' Tree nodes run one ahead of grid rows, so row i maps to node i + 1;
                        ' gridload and QBL use the same offset.
                        DQNODE = m_Root.FindNode(i + 1)
                        For j = 1 To .Cols - 1
                            ' Resetting cell at column 1 starts each row's string afresh instead
                            ' of appending to the previous row.
                            If j = 1 Then
                                cell = .Cell(i, j).Text
                            Else
                                cell = cell & "|" & .Cell(i, j).Text
                            End If
                        Next
                        ELE_new = xmlHAHA.CreateElement("ROW" & i)
                        ELE_new.InnerText = cell
                        ' The Boolean is stored as "True" or "False", which gridload compares
                        ' against the string "False".
                        ELE_new.SetAttribute("Expand", DQNODE.Expanded)
                        ELE_new.SetAttribute("GUID", .Cell(i, 1).Tag)
                        ELE_new.SetAttribute("ROWID", .Cell(i, 2).Tag)
                        ELE_new.SetAttribute("QDTX", .Cell(i, 6).Tag)
                        ELE_new.SetAttribute("Mark", .Cell(i, 31).Tag)
                        ELE_new.SetAttribute("LINK", .Cell(i, 15).Tag)
                        ELE_new.SetAttribute("Level", .Cell(i, 5).Tag)
                        ELE_new.SetAttribute("SLYY", .Cell(i, 34).Tag)
                        ELE_new.SetAttribute("HPrice", .Cell(i, 17).Tag)
                        ELE_new.SetAttribute("XJH", .Cell(i, 16).Tag)
                        ELE_new.SetAttribute("FYX", .Cell(i, 30).Tag)
                        ELE_new.SetAttribute("HZBXX", .Cell(i, 32).Tag)
                        ELE_new.SetAttribute("GSLB", .Cell(i, 19).Tag)
                        ELE_new.SetAttribute("Origin", .Cell(i, 20).Tag)
                        ELE_new.SetAttribute("PType", .Cell(i, 21).Tag)
                        ELE_new.SetAttribute("Lock", .Cell(i, 22).Tag)
                        ELE_new.SetAttribute("PMVariable", .Cell(i, 35).Tag)
                        ELE_new.SetAttribute("PMType", .Cell(i, 36).Tag)
                        ELE_new.SetAttribute("PMFormulas", .Cell(i, 38).Tag)

                        ' The element is built in xmlHAHA with its attribute methods, and WriteTo
                        ' then copies it into the writer's output.
                        ELE_new.WriteTo(EwrRead)
                    Next
                    EwrRead.WriteEndElement()
                    EwrRead.Flush()
                    EwrRead.Close()
                    ' Closing the writer first gets its buffered output into readxmlStr before
                    ' ToString; ffcx reads HFCXSJ right after this call.
                    HFCXSJ = readxmlStr.ToString
                End With

            Case 4
                With FJCDJ.GridM
                    EwrRead = System.Xml.XmlWriter.Create(readxmlStr, SetSetting)
                    EwrRead.WriteStartElement("KEY2")
                    For i = 1 To .Rows - 1
                        DQNODE = m_Tree2.FindNode(i + 1)
                        For j = 1 To .Cols - 1
                            If j = 1 Then
                                cell = .Cell(i, j).Text
                            Else
                                cell = cell & "|" & .Cell(i, j).Text
                            End If
                        Next
                        ELE_new = xmlHAHA.CreateElement("ROW" & i)
                        ELE_new.InnerText = cell
                        ELE_new.SetAttribute("Expand", DQNODE.Expanded)
                        ELE_new.SetAttribute("GUID", .Cell(i, 1).Tag)
                        ELE_new.SetAttribute("ROWID", .Cell(i, 2).Tag)
                        ELE_new.SetAttribute("Mark", .Cell(i, 31).Tag)
                        ELE_new.SetAttribute("LINK", .Cell(i, 15).Tag)
                        ELE_new.SetAttribute("Level", .Cell(i, 5).Tag)
                        ELE_new.SetAttribute("SLYY", .Cell(i, 34).Tag)
                        ELE_new.WriteTo(EwrRead)
                    Next
                    EwrRead.WriteEndElement()
                    EwrRead.Flush()
                    EwrRead.Close()
                    HFCXSJ = readxmlStr.ToString
                End With

            ' Key 5 stores only cell text, with no tags or tree state.
            Case 5
                With FSL.Grid1
                    EwrRead = System.Xml.XmlWriter.Create(readxmlStr, SetSetting)
                    EwrRead.WriteStartElement("KEY3")
                    For i = 1 To .Rows - 1
                        For j = 1 To .Cols - 1
                            If j = 1 Then
                                cell = .Cell(i, j).Text
                            Else
                                cell = cell & "|" & .Cell(i, j).Text
                            End If
                        Next
                        EwrRead.WriteElementString("ROW" & i, cell)
                    Next
                    EwrRead.WriteEndElement()
                    EwrRead.Flush()
                    EwrRead.Close()
                    HFCXSJ = readxmlStr.ToString
                End With
        End Select

    End Sub

#End Region

#Region "从myAL中取回"
    ''' <summary>
    ''' stxml(1) must already hold one snapshot's XML; its children are read as ROW1, ROW2… in
    ''' order, and "|" is turned back into tabs so AddItem fills one column per field.
    ''' </summary>
    Sub gridload(ByRef key As Short)

        On Error Resume Next
        Dim js As Xml.XmlNode
        Dim str_row As String
        Dim cha As Integer

        Dim xmlHAHA As New Xml.XmlDocument
        xmlHAHA.LoadXml(stxml(1))
        Select Case key
            Case 3
                With FXMQD.GridM
                    ' Rows = 1 drops every data row and keeps the header before the saved rows are
                    ' added again.
                    .Rows = 1
                    For i = 1 To xmlHAHA.DocumentElement.ChildNodes.Count
                        js = xmlHAHA.DocumentElement.SelectSingleNode("ROW" & i)
                        str_row = js.InnerText
                        .AddItem(Replace(str_row, "|", vbTab), False)
                        .Cell(i, 1).Tag = js.Attributes("GUID").Value
                        .Cell(i, 2).Tag = js.Attributes("ROWID").Value
                        .Cell(i, 6).Tag = js.Attributes("QDTX").Value
                        .Cell(i, 31).Tag = js.Attributes("Mark").Value
                        .Cell(i, 15).Tag = js.Attributes("LINK").Value
                        .Cell(i, 5).Tag = js.Attributes("Level").Value
                        .Cell(i, 34).Tag = js.Attributes("SLYY").Value
                        ' The saved Expand flag is parked in column 10's Tag so the collapse pass
                        ' below can read it per row.
                        .Cell(i, 10).Tag = js.Attributes("Expand").Value
                        .Cell(i, 17).Tag = js.Attributes("HPrice").Value
                        .Cell(i, 16).Tag = js.Attributes("XJH").Value
                        .Cell(i, 30).Tag = js.Attributes("FYX").Value
                        .Cell(i, 32).Tag = js.Attributes("HZBXX").Value
                        .Cell(i, 19).Tag = js.Attributes("GSLB").Value
                        .Cell(i, 20).Tag = js.Attributes("Origin").Value
                        .Cell(i, 21).Tag = js.Attributes("PType").Value
                        .Cell(i, 22).Tag = js.Attributes("Lock").Value
                        .Cell(i, 35).Tag = js.Attributes("PMVariable").Value
                        .Cell(i, 36).Tag = js.Attributes("PMType").Value
                        .Cell(i, 38).Tag = js.Attributes("PMFormulas").Value
                    Next

                    XMQDJLS()
                    js = xmlHAHA.SelectSingleNode("KEY1")
                    ' TopRow and the focused cell come from the KEY1 attributes written by TOSTR.
                    .TopRow = js.Attributes("TOP").Value

                    .Cell(js.Attributes("X").Value, js.Attributes("Y").Value).SetFocus()
                    ' Rows are walked from the last up; each row flagged "False" has its node
                    ' collapsed and the next ChildrenCount rows hidden, so a collapsed row 4 with
                    ' 3 children hides rows 5 to 7.
                    For k = xmlHAHA.DocumentElement.ChildNodes.Count To 1 Step -1
                        If .Cell(k, 10).Tag = "False" Then
                            m_Root.FindNode(k + 1).Collapse()
                            cha = m_Root.FindNode(k + 1).ChildrenCount
                            For j = k + 1 To k + cha
                                .Row(j).Visible = False
                            Next
                        End If
                    Next
                    LockFXMQD_GridM()
                End With

            Case 4
                With FJCDJ.GridM
                    .Rows = 1
                    For i = 1 To xmlHAHA.DocumentElement.ChildNodes.Count
                        js = xmlHAHA.DocumentElement.SelectSingleNode("ROW" & i)
                        str_row = js.InnerText
                        .AddItem(Replace(str_row, "|", vbTab), False)
                        .Cell(i, 1).Tag = js.Attributes("GUID").Value
                        .Cell(i, 2).Tag = js.Attributes("ROWID").Value
                        .Cell(i, 31).Tag = js.Attributes("Mark").Value
                        .Cell(i, 15).Tag = js.Attributes("LINK").Value
                        .Cell(i, 5).Tag = js.Attributes("Level").Value
                        .Cell(i, 34).Tag = js.Attributes("SLYY").Value
                        .Cell(i, 10).Tag = js.Attributes("Expand").Value
                    Next
                    JCDJTREE()
                    For k = .Rows - 1 To 1 Step -1
                        If .Cell(k, 10).Tag = "False" Then
                            m_Tree2.FindNode(k + 1).Collapse()
                            cha = m_Tree2.FindNode(k + 1).ChildrenCount
                            For j = k + 1 To k + cha
                                .Row(j).Visible = False
                            Next
                        End If
                    Next
                    ' KEY2 carries no top-row attribute, so the top row comes from TQDETOPROW.
                    .TopRow = TQDETOPROW
                End With
            Case 5
                With FSL.Grid1
                    .Rows = 1
                    For i = 1 To xmlHAHA.DocumentElement.ChildNodes.Count
                        js = xmlHAHA.DocumentElement.SelectSingleNode("ROW" & i)
                        str_row = js.InnerText
                        .AddItem(Replace(str_row, "|", vbTab), False)
                    Next
                End With

        End Select

    End Sub
#End Region


    ''' <summary>
    ''' When False, ffcx takes no snapshot.
    ''' </summary>
    Public YNCX As Boolean = True
    Public CXROW As Short = 0
    ''' <summary>
    ''' Each new snapshot clears myhf and disables ToolStripButton41. The size check runs before the
    ''' add, so myAL tops out at eleven entries: with eleven, the oldest is removed and the new one
    ''' brings it back to eleven.
    ''' </summary>
    Sub ffcx()
        On Error Resume Next

        If YNCX = False Then Exit Sub

        myhf.Clear()
        FrmMAIN.ToolStripButton41.Enabled = False

        If myAL.Count > 10 Then myAL.RemoveAt(0)

        ' ToolStripButton40 is enabled only when myAL held entries before this snapshot.
        If myAL.Count > 0 Then
            FrmMAIN.ToolStripButton40.Enabled = True
        End If
        If myhf.Count > 0 Then
            FrmMAIN.ToolStripButton41.Enabled = True
        End If
        ' Tab 5, and any tab other than 3 and 4, adds nothing; tabs 3 and 4 serialize FXMQD.GridM
        ' and FJCDJ.GridM, and the prefix digit is the TOSTR key.
        Select Case FrmMAIN.TabControl3.SelectedIndex
            Case 5
                Exit Sub
            Case 3
                TOSTR(3)
                myAL.Add("3┇" & HFCXSJ)
                Exit Sub
            Case 4
                TOSTR(4)
                myAL.Add("4┇" & HFCXSJ)
                Exit Sub
        End Select
    End Sub
End Module
