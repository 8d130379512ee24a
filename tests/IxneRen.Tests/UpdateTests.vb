Imports DeviceStub
Imports Xunit

''' <summary>
''' The update job as FrmMain's Update button runs it, against the stand-in device.
''' </summary>
Public Class UpdateTests
    ''' <summary>
    ''' Asserts that mem, whose first byte stands at address base, holds the image of type.
    ''' </summary>
    Private Sub AssertHolds(ByVal type As Integer, ByVal mem As Byte(), ByVal base As Long)
        Dim tImage As New T_DATA
        Assert.True(ReadImage(type, tImage))
        ' The image address minus base gives the offset in mem. For the main CPU, base is
        ' MAIN_FLASH_BASE, &HC000000.
        Assert.Equal(tImage.data, mem.Skip(CInt(tImage.address - base)).Take(tImage.size))
    End Sub

    <Fact>
    Public Sub UpdateWritesEveryImageAndReboots()
        Dim frm = ShowForm()
        Using device = StartDevice(frm)
            Assert.Equal(MSG_COMPLETE, UpdateJob())
            ' The default plan CE33 must have been written as the CE3338 channel-plan image.
            AssertHolds(TYPE_CH_PLAN_CE3338, device.RxEeprom, 0)
            AssertHolds(TYPE_MAIN_CPU, device.MainFlash, Device.MAIN_FLASH_BASE)
            AssertHolds(TYPE_FPGA, device.CfgFlash, 0)
            AssertHolds(TYPE_RM_CPU, device.RmFlash, 0)
            Assert.False(device.BootMode)
        End Using
        ' UpdateJob's LockForm(False) must have re-enabled the button and menu and hidden the bar.
        Assert.True(frm.BtnUpdate.Enabled AndAlso frm.GUIVersionToolStripMenuItem.Enabled)
        Assert.False(frm.PrgBarUpdate.Visible OrElse frm.MaskedTxtIp.ReadOnly)
    End Sub

    <Fact>
    Public Sub ImpossibleAddressStopsBeforeConnecting()
        Dim frm = ShowForm()
        ' 256 is out of range for a part, so the job returns before locking the form or
        ' connecting.
        frm.MaskedTxtIp.Text = "127.000.000.256"
        Assert.Equal(MSG_ERR_IPADDRESS, UpdateJob())
    End Sub

    <Fact>
    Public Sub NoDeviceIsATargetError()
        Dim frm = ShowForm()
        frm.MaskedTxtIp.Text = "127.000.000.001"
        ' Nothing listens on the address, so the connect fails and the job reports a target error.
        Assert.Equal(MSG_ERR_TARGET, UpdateJob())
    End Sub

    <Fact>
    Public Sub DeviceInBootLoaderIsABootError()
        Using StartDevice(ShowForm(), boot:=True)
            Assert.Equal(MSG_ERR_BOOT, UpdateJob())
        End Using
    End Sub

    <Fact>
    Public Sub LinkLostPartwayIsAnUpdateErrorAndFreesTheForm()
        Dim frm = ShowForm()
        Using device = StartDevice(frm)
            device.CloseAfter = 20
            Assert.Equal(MSG_ERR_UPDATE, UpdateJob())
        End Using
        Assert.True(frm.BtnUpdate.Enabled)
        Assert.False(frm.PrgBarUpdate.Visible)
    End Sub
End Class
