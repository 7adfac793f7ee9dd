' The program's own missing classes: SimpleRPN on the formulas its callers build (J8, J9, J12, J18),
' Safer/Lglp round trip with the program's key placeholders (J4, J29), and the Dialogmm password path (J3, J5).
Imports System.Reflection

Public Class ClassesTests
    Private Shared ReadOnly Asm As Assembly = GetType(SimpleRPN).Assembly

    Private Shared Function Mk(ByVal mkm As String) As Type
        Return Asm.GetType("garvidor." & mkm)
    End Function

    <Fact>
    Public Sub SimpleRPN_EvaluatesCallerFormulas()
        Assert.Equal(7.0, SimpleRPN.ComputeRPN("1+2*3"))
        Assert.Equal(9.0, SimpleRPN.ComputeRPN("(1+2)*3"))
        Assert.Equal(-4.0, SimpleRPN.ComputeRPN("-2^2"))
        Assert.Equal(4.0, SimpleRPN.ComputeRPN("-(3-5)*2"))
        Assert.Equal(2.5, SimpleRPN.ComputeRPN("=10/4"))
        Assert.Equal(110.0, SimpleRPN.ComputeRPN("100*1.1"), 9)
        Assert.Equal(2469.0, SimpleRPN.ComputeRPN("1,234.5*2"))
        Assert.Equal(0.0, SimpleRPN.ComputeRPN(""))
        Assert.Throws(Of FormatException)(Function() SimpleRPN.ComputeRPN("1+"))
    End Sub

    <Fact>
    Public Sub SaferLglp_RoundTripWithProgramKeys()
        For Each k As String In {"mGetString_SAVE", "mGetString_NMM", "mGetString_JXKMM", "mGetString_DEMM", "mGetString_mStrsmmmm"}
            Dim key As String = Mk("Module1").GetMethod(k).Invoke(Nothing, Nothing)
            Assert.Equal(8, key.Length)
            Dim mw As String = Mk("Module3").GetMethod("Safer").Invoke(Nothing, {"甲|乙|1.5", key})
            Assert.Equal("甲|乙|1.5", Mk("Module3").GetMethod("Lglp").Invoke(Nothing, {mw, key}))
        Next
    End Sub

    <Fact>
    Public Sub Dialogmm_AcceptsOnlyTheProjectPassword()
        Mk("Module1").GetField("YZMM").SetValue(Nothing, "abcd1234")
        Mk("Module3").GetField("SoKEY").SetValue(Nothing, "")
        Assert.True(DaMM("abcd1234", "OK_Button"))
        Assert.Equal("abcd1234", Mk("Module3").GetField("SoKEY").GetValue(Nothing))
        Assert.False(DaMM("", "Cancel_Button"))
    End Sub

    <Fact>
    Public Sub TreeViewDataAccess_LoadsNodeTextsAndLevels()
        Dim lj As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(lj, "<TreeViewData><Nodes><TreeNodeData><Text>第一章 土方开挖工程</Text><Nodes>" & _
            "<TreeNodeData><Text>一、人工挖土方</Text><Nodes><TreeNodeData><Text>10001→人工挖一般土方</Text></TreeNodeData></Nodes></TreeNodeData>" & _
            "</Nodes></TreeNodeData></Nodes></TreeViewData>")
        Dim tv As New System.Windows.Forms.TreeView
        tv.Nodes.Add("旧")
        TreeViewDataAccess.LoadTreeViewData(tv, lj)
        IO.File.Delete(lj)
        Assert.Equal(1, tv.Nodes.Count)
        Assert.Equal("10001→人工挖一般土方", tv.Nodes(0).Nodes(0).Nodes(0).Text)
        Assert.Equal(2, tv.Nodes(0).Nodes(0).Nodes(0).Level)
        TreeViewDataAccess.LoadTreeViewData(tv, lj)
        Assert.Equal(0, tv.Nodes.Count)
    End Sub

    ''' <summary>Shows Dialogmm, types mm and presses the button an; returns mmzqyf.</summary>
    Private Shared Function DaMM(ByVal mm As String, ByVal an As String) As Boolean
        UI.Answers.Enqueue(Sub(f)
                               f.Controls.Find("TextBox1", True)(0).Text = mm
                               CType(f.Controls.Find(an, True)(0), System.Windows.Forms.Button).PerformClick()
                           End Sub)
        UI.Run(Sub()
                   Dim f As New Dialogmm
                   f.ShowDialog()
                   f.Dispose()
               End Sub)
        Return Mk("Module1").GetField("mmzqyf").GetValue(Nothing)
    End Function
End Class
