Imports Xunit

Public Class FormTests
    <Fact>
    Public Sub StartShowsTheUpdater()
        Dim frm = ShowForm()
        Assert.Equal("ZALMENEX-R02D Updater", frm.Text)
        Assert.Equal("192.168.000.001", frm.MaskedTxtIp.Text)
        Assert.False(frm.PrgBarUpdate.Visible)
        Assert.Equal("", frm.LblProgress.Text)
        ' The timer runs from the start, before any update.
        Assert.True(frm.TimWait.Enabled)
    End Sub

    <Fact>
    Public Sub LeavingTheIpBoxFillsItsPartsWithZeros()
        Dim frm = ShowForm()
        frm.MaskedTxtIp.Text = "127.0  .0  .1"
        frm.MaskedTxtIp.Focus()
        ' Moving focus to the button raises the IP box's Leave event, which zero-fills each part.
        frm.BtnUpdate.Focus()
        Assert.Equal("127.000.000.001", frm.MaskedTxtIp.Text)
    End Sub

    <Fact>
    Public Sub GuiVersionItemShowsItsBox()
        Dim frm = ShowForm()
        Dim text = ReadMsgBox(Sub() frm.GUIVersionToolStripMenuItem.PerformClick())
        ' ReadMsgBox returns "title|text" of the modal box the click opened.
        Assert.Equal("ZALMENEX-R02D Updater|ZALMENEX-R02D_Version 1.07 Updater", text)
    End Sub
End Class
