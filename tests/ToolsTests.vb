' J30 工具: 人民币大小写 (F_DXXZH) turns an amount into capitals through DX.DaXie.
Public Class ToolsTests
    <Fact>
    Public Sub DaXie_WritesYuanJiaoFenInCapitals()
        Dim dx As New DX()
        Assert.Equal("壹仟贰佰叁拾肆元伍角", dx.DaXie(1234.5))
        Assert.Equal("叁元零伍分", dx.DaXie(3.05))
        Assert.Equal("零元整", dx.DaXie(0))
    End Sub
End Class
