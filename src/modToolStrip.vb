Module modToolStrip

    Public Sub InitToolStrip()
        ' Only ever sets Enabled to True; nothing here disables the entry again.
        FrmMain.GUIVersionToolStripMenuItem.Enabled = True
    End Sub

    Public Sub Tl_Gui_Version_Job()
        SubMsg(MSG_GUI_VERSION)
    End Sub

    ''' <summary>
    ''' Reads the versions of the device at MaskedTxtIp for SubMsg(MSG_APL_VERSION); returns the
    ''' SubMsg number to show.
    ''' </summary>
    Public Function Tl_Apl_Version_Job() As Integer
        Dim rtn As Integer = MSG_APL_VERSION

        If Not CheckIPAddress(FrmMain.MaskedTxtIp.Text) Then Return MSG_ERR_IPADDRESS
        If Not ConnectTarget() Then Return MSG_ERR_TARGET

        ' The boot loader answers no TEST command.
        If Not CmdTestReadMainCpuVersion(MainCpuVersion) OrElse Not CmdTestReadRmCpuVersion(RemoteCpuVersion) Then rtn = MSG_ERR_BOOT
        PackageVersion = STR_EMBEDDED_PACKAGE_VERSION
        DisconnectTarget()

        Return rtn
    End Function

End Module
