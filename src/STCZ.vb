''' <summary>
''' Recolours and folds the rows of FXMQD.GridM and FJCDJ.GridM. The colour methods pick fonts and
''' backgrounds from the scheme named in PSFA and from what DEMC says about column 23. The XS
''' methods show or hide rows through the tree in m_Root, where grid row i is the node found at i+1.
''' Each method clears YNCX and switches AutoRedraw off while it works. At the end it sets YNCX back
''' to True, turns AutoRedraw back on and refreshes the grid, so other code can tell a batch update
''' is under way.
''' </summary>
Public Class STCZ
    ''' <summary>
    ''' Holds the tree node last looked up by the XS methods; each lookup replaces it.
    ''' </summary>
    Dim node As Node
    Dim xmldoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
    ''' <summary>
    ''' J1YS to J5YS receive background colours as ARGB integers read from a scheme file.
    ''' </summary>
    Dim J1YS, J2YS, J3YS, J4YS, J5YS, J6YS, J10YS As Integer

    ''' <summary>
    ''' Colours FXMQD.GridM and then FJCDJ.GridM; under On Error Resume Next a failing line is
    ''' skipped and the loop goes on.
    ''' </summary>
    Public Sub Sxym()
        On Error Resume Next
        YNCX = False
        Dim BS As Node
        With FXMQD.GridM
            .AutoRedraw = False
            ' The classic scheme changes only font colour and size and leaves backgrounds as they
            ' are.
            If PSFA = "经典方案" Then
                For i = 1 To .Rows - 1
                    If DEMC(.Cell(i, 23).Text) = True Then
                        ' With this setting equal to 1, a DEMC row is maroon across columns 1 to
                        ' 26; otherwise columns 1 to 13 stay navy and only 15 to 26 turn maroon.
                        If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                            .Range(i, 1, i, 26).ForeColor = Color.Maroon
                            .Range(i, 1, i, 26).FontSize = 9
                        Else
                            .Range(i, 1, i, 13).ForeColor = Color.Navy
                            .Range(i, 1, i, 13).FontSize = 10
                            .Range(i, 15, i, 26).ForeColor = Color.Maroon
                            .Range(i, 15, i, 26).FontSize = 9
                        End If
                    Else
                        .Range(i, 1, i, 26).ForeColor = Color.Navy
                        .Range(i, 1, i, 26).FontSize = 10
                    End If
                Next
            Else
                ' The scheme file is named after PSFA, so each non-classic scheme needs its own
                ' XML file under this folder.
                xmldoc.Load(Application.StartupPath + "\SETTING\SYSTEM\配色方案\方案列表\" + PSFA + ".xml")
                ' InnerText is converted implicitly to Integer and later fed to Color.FromArgb.
                J1YS = xmldoc.DocumentElement.SelectSingleNode("L1").InnerText
                J2YS = xmldoc.DocumentElement.SelectSingleNode("L2").InnerText
                J3YS = xmldoc.DocumentElement.SelectSingleNode("L3").InnerText
                J4YS = xmldoc.DocumentElement.SelectSingleNode("L4").InnerText
                J5YS = xmldoc.DocumentElement.SelectSingleNode("L5").InnerText
                ' The first matching branch decides a row's background: DEMC rows, then tag "2",
                ' then rows with empty columns 3 and 5 but text in 15 or 16, then the light-cyan
                ' cases, then parent nodes.
                For i = 2 To .Rows - 1
                    If DEMC(.Cell(i, 23).Text) = True Then
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.White
                        If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                            .Range(i, 1, i, 26).ForeColor = Color.Maroon
                            .Range(i, 1, i, 26).FontSize = 9
                        End If
                    ElseIf .Cell(i, 5).Tag = "2" Then
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.FromArgb(J1YS)
                        .Range(i, 1, i, 26).ForeColor = Color.Black
                        .Range(i, 1, i, 26).FontSize = 10
                    ' Such a row gets a white background and a smaller 9-point font.
                    ElseIf .Cell(i, 3).Text.Trim + .Cell(i, 5).Text.Trim = "" And .Cell(i, 15).Text.Trim + .Cell(i, 16).Text.Trim <> "" Then
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.White
                        .Range(i, 1, i, 26).ForeColor = Color.Black
                        .Range(i, 1, i, 26).FontSize = 9
                    ElseIf .Cell(i, 15).Text.Trim + .Cell(i, 16).Text.Trim <> "" Or .Cell(i, 6).Text.Trim = "" Or .Cell(i, 23).Text = "小计行" Then
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.LightCyan
                        .Range(i, 1, i, 26).ForeColor = Color.Black
                        .Range(i, 1, i, 26).FontSize = 10
                        BS = m_Root.FindNode(i + 1)
                    Else
                        ' The tree node for grid row i is looked up with key i+1.
                        BS = m_Root.FindNode(i + 1)
                        ' Only nodes with children get a level colour; other rows keep whatever
                        ' background they had.
                        If BS.ChildrenCount > 0 Then
                            ' Tag 3, 4 or 5 selects colour L2, L3 or L4; any other tag leaves the
                            ' background unchanged.
                            Select Case .Cell(i, 5).Tag
                                Case 3
                                    .Range(i, 1, i, .Cols - 1).BackColor = Color.FromArgb(J2YS)
                                Case 4
                                    .Range(i, 1, i, .Cols - 1).BackColor = Color.FromArgb(J3YS)
                                Case 5
                                    .Range(i, 1, i, .Cols - 1).BackColor = Color.FromArgb(J4YS)
                            End Select

                            .Range(i, 1, i, 26).ForeColor = Color.Black
                            .Range(i, 1, i, 26).FontSize = 10
                        End If
                    End If
                    ' A "1" in column 48 overrides the font colour set above with dark blue,
                    ' whatever branch matched.
                    If .Cell(i, 48).Text = "1" Then
                        .Range(i, 1, i, 26).ForeColor = Color.DarkBlue
                    End If
                Next
            End If
            .AutoRedraw = True
            .Refresh()
        End With
        ' This second grid gets the same two-way rule in both schemes, starting at row 1.
        With FJCDJ.GridM
            .AutoRedraw = False
            .Refresh()
            For i = 1 To .Rows - 1
                If PSFA = "经典方案" Then
                    If DEMC(.Cell(i, 23).Text) = True Then
                        .Range(i, 1, i, 26).ForeColor = Color.Maroon
                        .Range(i, 1, i, 26).FontSize = 9
                    Else
                        .Range(i, 1, i, 26).ForeColor = Color.Navy
                        .Range(i, 1, i, 26).FontSize = 10
                    End If
                Else
                    If DEMC(.Cell(i, 23).Text) = True Then
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.White
                        .Range(i, 1, i, 26).ForeColor = Color.Maroon
                        .Range(i, 1, i, 26).FontSize = 9
                    Else
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.LightCyan
                        .Range(i, 1, i, 26).ForeColor = Color.Black
                        .Range(i, 1, i, 26).FontSize = 10
                    End If
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        YNCX = True
    End Sub
    ''' <summary>
    ''' Applies the FJCDJ.GridM part of Sxym alone, leaving FXMQD.GridM untouched.
    ''' </summary>
    Public Sub Sxjcdyym()
        On Error Resume Next
        YNCX = False
        With FJCDJ.GridM
            .AutoRedraw = False
            .Refresh()
            For i = 1 To .Rows - 1
                If PSFA = "经典方案" Then
                    If DEMC(.Cell(i, 23).Text) = True Then
                        .Range(i, 1, i, 26).ForeColor = Color.Maroon
                        .Range(i, 1, i, 26).FontSize = 9
                    Else
                        .Range(i, 1, i, 26).ForeColor = Color.Navy
                        .Range(i, 1, i, 26).FontSize = 10
                    End If
                Else
                    If DEMC(.Cell(i, 23).Text) = True Then
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.White
                        .Range(i, 1, i, 26).ForeColor = Color.Maroon
                        .Range(i, 1, i, 26).FontSize = 9
                    Else
                        .Range(i, 1, i, .Cols - 1).BackColor = Color.LightCyan
                        .Range(i, 1, i, 26).ForeColor = Color.Black
                        .Range(i, 1, i, 26).FontSize = 10
                    End If
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        YNCX = True
    End Sub
    ''' <summary>
    ''' Shows the tree down to level 2: everything is expanded first so that no row stays hidden
    ''' from an earlier fold.
    ''' </summary>
    Public Sub XS2()
        On Error Resume Next
        With FXMQD.GridM
            YNCX = False
            .AutoRedraw = False
            Dim i As Integer
            m_Root.ExpandAll()
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            ' Rows 0 and 1 are never shown or hidden here; the loop works from row 2.
            For i = 2 To .Rows - 1
                node = m_Root.FindNode(i + 1)
                If node.Level = 2 Then
                    node.Collapse()
                    ' Example: a level-2 node on row 5 with ChildrenCount 3 collapses and hides
                    ' rows 6, 7 and 8.
                    For j = i + 1 To i + node.ChildrenCount
                        .Row(j).Visible = False
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
    ''' <summary>
    ''' Same as XS2 but folds at level 3.
    ''' </summary>
    Public Sub XS3()
        On Error Resume Next
        With FXMQD.GridM
            YNCX = False
            .AutoRedraw = False
            m_Root.ExpandAll()
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            For i = 2 To .Rows - 1
                node = m_Root.FindNode(i + 1)
                If node.Level = 3 Then
                    node.Collapse()
                    For j = i + 1 To i + node.ChildrenCount
                        .Row(j).Visible = False
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
    ''' <summary>
    ''' Same as XS2 but folds at level 4.
    ''' </summary>
    Public Sub XS4()
        On Error Resume Next
        With FXMQD.GridM
            YNCX = False
            .AutoRedraw = False
            m_Root.ExpandAll()
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            For i = 2 To .Rows - 1
                node = m_Root.FindNode(i + 1)
                If node.Level = 4 Then
                    node.Collapse()
                    For j = i + 1 To i + node.ChildrenCount
                        .Row(j).Visible = False
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
    ''' <summary>
    ''' Same as XS2 but folds at level 5.
    ''' </summary>
    Public Sub XS45()
        On Error Resume Next
        With FXMQD.GridM
            YNCX = False
            .AutoRedraw = False
            m_Root.ExpandAll()
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            For i = 2 To .Rows - 1
                node = m_Root.FindNode(i + 1)
                If node.Level = 5 Then
                    node.Collapse()
                    For j = i + 1 To i + node.ChildrenCount
                        .Row(j).Visible = False
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
    ''' <summary>
    ''' Folds every node whose row i+1 passes DEMC on column 23, hiding the ChildrenCount rows after
    ''' row i.
    ''' </summary>
    Public Sub XS5()
        On Error Resume Next
        With FXMQD.GridM
            YNCX = False
            .AutoRedraw = False
            m_Root.ExpandAll()
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            For i = 2 To .Rows - 1
                node = m_Root.FindNode(i + 1)
                If DEMC(.Cell(i + 1, 23).Text) = True Then
                    node.Collapse()
                    For j = i + 1 To i + node.ChildrenCount
                        .Row(j).Visible = False
                    Next
                End If
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
    ''' <summary>
    ''' Expands the whole tree and shows every row from 2 on.
    ''' </summary>
    Public Sub XS6()
        On Error Resume Next
        YNCX = False
        With FXMQD.GridM
            .AutoRedraw = False
            m_Root.ExpandAll()
            For i = 2 To .Rows - 1
                .Row(i).Visible = True
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
    ''' <summary>
    ''' Shows only rows whose column 23 passes DEMC and hides all others from row 2 on, without
    ''' changing the tree's expanded state.
    ''' </summary>
    Public Sub XS7()
        On Error Resume Next
        YNCX = False
        With FXMQD.GridM
            .AutoRedraw = False
            Dim i As Integer
            For i = 2 To .Rows - 1
                If DEMC(.Cell(i, 23).Text) = True Then
                    .Row(i).Visible = True
                Else
                    .Row(i).Visible = False
                End If
            Next
            .AutoRedraw = True
            .Refresh()
            YNCX = True
        End With
    End Sub
End Class
