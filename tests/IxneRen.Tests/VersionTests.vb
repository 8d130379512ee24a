Imports Xunit

''' <summary>
''' UTILITY > VERSION against the stand-in device, and the GUI detail version item.
''' </summary>
Public Class VersionTests
    <Fact>
    Public Sub VersionReadsTheDeviceVersions()
        Using device = StartDevice(ShowForm())
            device.MainCpuVersion = "2.01"
            device.RemoteCpuVersion = "3.04"
            Assert.Equal(MSG_APL_VERSION, Tl_Apl_Version_Job())
        End Using
        ' The job keeps the versions it read in these shared values, so they still hold after the
        ' device is gone.
        Assert.Equal({STR_EMBEDDED_PACKAGE_VERSION, "2.01", "3.04"}, {PackageVersion, MainCpuVersion, RemoteCpuVersion})
    End Sub

    <Fact>
    Public Sub VersionOfADeviceInBootLoaderIsABootError()
        Using StartDevice(ShowForm(), boot:=True)
            Assert.Equal(MSG_ERR_BOOT, Tl_Apl_Version_Job())
        End Using
    End Sub

    <Fact>
    Public Sub DetailVersionNamesTheDestinationLastFound()
        Dim frm = ShowForm()
        ' &HFF is shown as "Nothing" in the detail box.
        WriteDestinationType = &HFF
        Assert.EndsWith("Destination: Nothing", ReadMsgBox(Sub() frm.GUIDetailVersionToolStripMenuItem.PerformClick()))
        Using StartDevice(frm, CH_PLAN_U3032)
            Assert.True(ConnectTarget() AndAlso CheckDestination(WriteDestinationType))
            DisconnectTarget()
        End Using
        ' After CheckDestination on plan U3032, the box names U3040, the type last stored in
        ' WriteDestinationType.
        Assert.EndsWith("Destination: U3040", ReadMsgBox(Sub() frm.GUIDetailVersionToolStripMenuItem.PerformClick()))
    End Sub
End Class
