Option Strict Off
Option Explicit On
Imports ADODB
Partial Public Class CG_QD
	Public Sub Jcdfxb()
		' Any failing step is skipped silently and execution continues with the next line.
		On Error Resume Next
		LSH = 0
		Dim Node1 As Node
		Dim i, j As Short
		With FCGXT.Grid1
			.AutoRedraw = False
			.Rows = 1
			For k = 1 To FJCDJ.GridM.Rows - 1
				If FJCDJ.GridM.Cell(k, 5).Tag = "1" And FJCDJ.GridM.Cell(k, 15).DoubleValue <> 0 Then
					.Rows = .Rows + FCGXT.Grid3.Rows - 1
					FCGXT.Grid3.Range(1, 1, FCGXT.Grid3.Rows - 1, FCGXT.Grid3.Cols - 1).CopyData()
					.Range(.Rows - FCGXT.Grid3.Rows + 1, 1, .Rows - 1, .Cols - 1).PasteData()
					' i is the row just before the pasted block; with 1 row in Grid1 and 4 in
					' Grid3, Rows becomes 4 and i is 0.
					i = .Rows - FCGXT.Grid3.Rows
					For m = i + 1 To .Rows - 1
						For n = 1 To .Cols - 1
							Select Case .Cell(m, n).Text
								Case "{XMMC}"
									.Cell(m, n).Text = FJCDJ.GridM.Cell(k, 6).Text
								Case "{JLDW}"
									.Cell(m, n).Text = FJCDJ.GridM.Cell(k, 10).Text
								Case "{HJ}"
									.Cell(m, n).Text = FJCDJ.GridM.Cell(k, 17).Text
								Case "{XMBZ}"
									.Cell(m, n).Text = FJCDJ.GridM.Cell(k, 20).Text
							End Select
						Next n
					Next m
					j = 1
					pd = False
					i = .Rows - FCGXT.Grid3.Rows
					' j stops at the first block row containing {DEMC}.
					For j = i + 1 To .Rows - 1
						For n = 1 To .Cols - 1
							If .Cell(j, n).Text = "{DEMC}" Then
								pd = True
								Exit For
							End If
						Next n
						If pd = True Then
							Exit For
						End If
					Next j
					' Tree node k + 1 matches GridM row k; children map back to GridM rows through
					' AbsIndex - 1.
					Node1 = m_Tree2.FindNode(k + 1)
					For l = 1 To CShort(Node1.ChildrenCount)
						' Inserting at j + l - 1 pushes the template down to j + l, which is
						' copied back into the new row, so the template stays below the filled
						' rows.
						FCGXT.Grid1.InsertRow(CShort(j + l) - 1, 1)
						FCGXT.Grid1.Range(CShort(j + l), 1, CShort(j + l), .Cols - 1).CopyData()
						For cf = 1 To 2
							FCGXT.Grid1.Range(CShort(j + l) - 1, 1, CShort(j + l) - 1, .Cols - 1).PasteData()
						Next cf
						For n = 1 To .Cols - 1
							Select Case .Cell(CShort(j + l) - 1, n).Text
								Case "{XH}"
									.Cell(CShort(j + l) - 1, n).Text = CStr(l)
								Case "{DEMC}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 6).Text
									FCGXT.Grid1.Row(CShort(j + l) - 1).AutoFit()
									' Rows are kept at least 30 high after auto-fitting.
									If FCGXT.Grid1.Row(CShort(j + l) - 1).Height < 30 Then FCGXT.Grid1.Row(CShort(j + l) - 1).Height = 30

								Case "{DEBH}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 5).Text
								Case "{DW}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 10).Text
								Case "{DJ}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 15).Text
								Case "{XS}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 12).Text
								Case "{XS-JSS}"
									' Uses the text before the first ┊ and then the first ┆ of
									' column 38, falling back to column 12 when that is empty.
									If FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 38).Text.Split("┊"c).GetValue(0).ToString.Split("┆"c).GetValue(0).ToString = "" Then
										.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 12).Text
									Else
										.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 38).Text.Split("┊"c).GetValue(0).ToString.Split("┆"c).GetValue(0).ToString
									End If
								Case "{XJ}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 17).Text
								Case "{BZ}"
									.Cell(CShort(j + l) - 1, n).Text = FJCDJ.GridM.Cell(Node1.Nodes.Item(l).AbsIndex - 1, 20).Text
							End Select
						Next n
					Next l
					' After the loop l is one past the child count, so this deletes the leftover
					' template row.
					FCGXT.Grid1.Row(CShort(j + l) - 1).Delete()
				End If
			Next k
			.AutoRedraw = True
			.Refresh()
		End With
	End Sub
End Class
