Imports Xunit

Public Class FormTests
    <Fact>
    Public Sub StartShowsTheUpdater()
        Dim frm = ShowForm()
        Assert.Equal("ZALMENEX-R02D Updater", frm.Text)
        Assert.Equal("192.168.000.001", frm.MaskedTxtIp.Text)
        Assert.False(frm.PrgBarUpdate.Visible)
        Assert.Equal("", frm.LblProgress.Text)
        Assert.True(frm.TimWait.Enabled)
    End Sub

    <Fact>
    Public Sub GuiVersionItemShowsItsBox()
        Dim frm = ShowForm()
        Dim text = ReadMsgBox(Sub() frm.GUIVersionToolStripMenuItem.PerformClick())
        Assert.Equal("ZALMENEX-R02D Updater|ZALMENEX-R02D_Version 1.07 Updater", text)
    End Sub
End Class
