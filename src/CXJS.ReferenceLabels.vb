' Builds a reference label in column 40 of FXMQD.GridM for rows tied to 引用单价 pricing. Each label
' joins column 3 text, a chain of ancestor codes and column 5 text with "┆". Grid row i maps to
' tree node i+1, and a node's own row is AbsIndex-1, so the grid and m_Root must stay in step.
Imports FlexCell

Partial Public Class CXJS



    ''' <summary>
    ''' 添加引用工料机显示信息
    ''' </summary>
    Sub Yy()
        ' A failing statement is skipped and the loop carries on, so a bad row can leave a partial
        ' label.
        On Error Resume Next
        Dim gch = "", nd As Node, FXMQD_GridM_Text_1 As String
        Dim bj As String
        With FXMQD.GridM
            ' Column 40 is cleared first because every later step appends to it.
            For i = 1 To .Rows - 1
                .Cell(i, 40).Text = ""
            Next
            For i = 1 To .Rows - 1
                nd = m_Root.FindNode(i + 1)
                ' Rows with children are labelled when DEMC accepts the column 23 text; leaf rows
                ' only when column 23 reads 引用单价.
                If nd.ChildrenCount > 0 Then
                    If DEMC(.Cell(i + 1, 23).Text) Then
                        ' Walks up to level 2, prepending each ancestor's column 3 code and a
                        ' hyphen, skipping empty or "*" codes. For a level-3 node "03" under "02",
                        ' gch is "02-03".
                        For k = nd.Level To 2 Step -1
                            If k = nd.Level Then
                                gch = .Cell(nd.AbsIndex - 1, 3).Text
                            Else
                                nd = nd.Parent
                                If .Cell(nd.AbsIndex - 1, 3).Text <> "" And .Cell(nd.AbsIndex - 1, 3).Text <> "*" Then
                                    gch = gch.Insert(0, .Cell(nd.AbsIndex - 1, 3).Text & "-")
                                End If
                            End If
                        Next
                        ' Labels written here earlier by 引用单价 rows above are kept after this
                        ' row's own.
                        .Cell(i, 40).Text = .Cell(i, 3).Text & "┆" & gch & "┆" & .Cell(i, 5).Text & IIf(.Cell(i, 40).Text = "", "", "┆" & .Cell(i, 40).Text)
                    End If
                Else
                    If .Cell(i, 23).Text = "引用单价" Then
                        FXMQD_GridM_Text_1 = ""
                        For k = nd.Level To 2 Step -1
                            If k = nd.Level Then
                                gch = .Cell(nd.AbsIndex - 1, 3).Text
                            Else
                                nd = nd.Parent
                                If .Cell(nd.AbsIndex - 1, 3).Text <> "" And .Cell(nd.AbsIndex - 1, 3).Text <> "*" Then
                                    gch = gch.Insert(0, .Cell(nd.AbsIndex - 1, 3).Text & "-")
                                End If
                            End If
                        Next
                        ' Later labels are added after the existing text.
                        If .Cell(i, 40).Text = "" Then
                            .Cell(i, 40).Text = .Cell(i, 3).Text & "┆" & gch & "┆" & .Cell(i, 5).Text
                        Else
                            .Cell(i, 40).Text = .Cell(i, 40).Text & "┆" & .Cell(i, 3).Text & "┆" & gch & "┆" & .Cell(i, 5).Text
                        End If
                        bj = .Cell(i, 15).Tag
                        ' Only the first row whose column 2 tag equals bj gets this label.
                        For j = 1 To .Rows - 1
                            If .Cell(j, 2).Tag = bj Then
                                If .Cell(j, 40).Text = "" Then
                                    .Cell(j, 40).Text = .Cell(i, 3).Text & "┆" & gch & "┆" & .Cell(i, 5).Text
                                Else
                                    .Cell(j, 40).Text = .Cell(j, 40).Text & "┆" & .Cell(i, 3).Text & "┆" & gch & "┆" & .Cell(i, 5).Text
                                End If
                                Exit For
                            End If
                        Next j
                    End If
                End If
            Next
        End With
    End Sub

End Class
