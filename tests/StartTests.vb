' J1 Start: FrmMAIN_Load reads the settings, checks the dongle, embeds the panes and opens the grid templates.
Public Class StartTests
    <Fact>
    Public Sub WithoutDongle_ShowsItsMessageAndCloses()
        Dim f As garvidor.FrmMAIN = Nothing
        UI.Messages.Clear()
        UI.Run(Sub()
                   garvidor.qzhd.Present = False
                   f = New garvidor.FrmMAIN()
                   Try
                       f.Show()
                   Catch ex As ObjectDisposedException
                       ' FrmMAIN_Load closes and disposes the window it was showing.
                   End Try
               End Sub)
        Assert.Contains("加密狗不存在，或没有插好！", UI.Messages)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub WithDongle_EmbedsThePanesAndOpensTheTemplates()
        Dim m = UI.Main()
        UI.Run(Sub()
                   Assert.Same(m.TabPage15, garvidor.FXMQD.Parent)
                   Assert.Same(m.TabPage5, garvidor.FJCDJ.Parent)
                   Assert.Same(m.TabPage7, garvidor.FFLK.Parent)
                   Assert.True(garvidor.FXMQD.GridM.Cols > 40)
                   Assert.True(m.Grid4.Rows > 1)
               End Sub)
    End Sub
End Class
