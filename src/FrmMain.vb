''' <summary>
''' Event handlers for the updater's main window. On load, a second instance ends the process with
''' End before any setup runs. Otherwise the Init routines run in order, and TimWait's tick hands
''' off to JobTimer. The menu items and the Update button pass a message number to SubMsg, which
''' shows it. Leaving the IP box rewrites a valid address in zero-filled form.
''' </summary>
Public Class FrmMain

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If PrevInstance() Then End

        InitDefine()
        InitForm()
        InitTextBox()
        InitLbl()
        InitProgressBar()
        InitTimer()
        InitToolStrip()
    End Sub

    Private Sub TimWait_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimWait.Tick
        JobTimer()
    End Sub

    Private Sub GUIVersionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GUIVersionToolStripMenuItem.Click
        Tl_Gui_Version_Job()
    End Sub

    Private Sub GUIDetailVersionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GUIDetailVersionToolStripMenuItem.Click
        SubMsg(MSG_GUI_DETAIL_VERSION)
    End Sub

    Private Sub VERSIONToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VERSIONToolStripMenuItem.Click
        SubMsg(Tl_Apl_Version_Job())
    End Sub

    Private Sub BtnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnUpdate.Click
        ' UpdateJob locks the form for the whole run and unlocks it again before it returns the
        ' outcome's message number.
        SubMsg(UpdateJob())
    End Sub

    Private Sub MaskedTxtIp_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTxtIp.Leave
        If CheckIPAddress(MaskedTxtIp.Text) Then MaskedTxtIp.Text = ZeroFillStrIp(MaskedTxtIp.Text)
    End Sub
End Class
