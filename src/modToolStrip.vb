Module modToolStrip

    Public Sub InitToolStrip()
        ' Only ever sets Enabled to True; nothing here disables the entry again.
        FrmMain.GUIVersionToolStripMenuItem.Enabled = True
    End Sub

    Public Sub Tl_Gui_Version_Job()
        SubMsg(0)
    End Sub

End Module
