' J1 Start: FrmMAIN_Load reads the settings, checks the dongle, embeds the panes and opens the grid templates.
Public Class StartTests
    <Fact>
    Public Sub WithoutDongle_ShowsItsMessageAndCloses()
        Dim f As garvidor.FrmMAIN = Nothing
        UI.Messages.Clear()
        UI.Run(Sub()
                   Dim present = garvidor.qzhd.Present, retCod = garvidor.NetDog.RetCod
                   garvidor.qzhd.Present = False
                   Dim cnn = garvidor.CNN, cnnbc = garvidor.CNNBC, cnnqd = garvidor.CNNQD, rst = garvidor.RST
                   f = New garvidor.FrmMAIN()
                   Try
                       f.Show()
                   Catch ex As ObjectDisposedException
                       ' FrmMAIN_Load closes and disposes the window it was showing.
                   End Try
                   ' Its Disposed handler releases the program's shared connections, as at the program's end: the
                   ' main window of the other tests gets them back as its Load opened them.
                   garvidor.CNN = cnn : garvidor.CNNBC = cnnbc : garvidor.CNNQD = cnnqd : garvidor.RST = rst
                   If cnnbc.State = 0 Then cnnbc.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & garvidor.BCDEStpath)
                   If cnnqd.State = 0 Then cnnqd.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & garvidor.qdkpath)
                   ' Its Load also marked the dongle as not found (NetDog.RetCod = 1), which the program's end would drop
                   ' with it: the dongle of the other tests' main window stays plugged in.
                   garvidor.qzhd.Present = present : garvidor.NetDog.RetCod = retCod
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
