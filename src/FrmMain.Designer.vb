<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.GUIVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GUIDetailVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UTILITYToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VERSIONToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LblIp = New System.Windows.Forms.Label()
        Me.MaskedTxtIp = New System.Windows.Forms.MaskedTextBox()
        Me.BtnUpdate = New System.Windows.Forms.Button()
        Me.LblProgress = New System.Windows.Forms.Label()
        Me.PrgBarUpdate = New System.Windows.Forms.ProgressBar()
        Me.TimWait = New System.Windows.Forms.Timer(Me.components)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UTILITYToolStripMenuItem, Me.GUIVersionToolStripMenuItem, Me.GUIDetailVersionToolStripMenuItem})
        Me.UTILITYToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VERSIONToolStripMenuItem})
        Me.UTILITYToolStripMenuItem.Text = "UTILITY"
        Me.VERSIONToolStripMenuItem.Text = "VERSION"
        Me.GUIVersionToolStripMenuItem.Text = "GUI Version"
        Me.GUIDetailVersionToolStripMenuItem.Text = "GUI Detail Version"
        '
        'LblIp
        '
        Me.LblIp.AutoSize = True
        Me.LblIp.Location = New System.Drawing.Point(12, 40)
        Me.LblIp.Text = "IP Address"
        '
        'MaskedTxtIp
        '
        Me.MaskedTxtIp.Location = New System.Drawing.Point(80, 37)
        Me.MaskedTxtIp.Mask = "000\.000\.000\.000"
        Me.MaskedTxtIp.Size = New System.Drawing.Size(120, 20)
        '
        'BtnUpdate
        '
        Me.BtnUpdate.Location = New System.Drawing.Point(215, 35)
        Me.BtnUpdate.Text = "Update"
        '
        'LblProgress
        '
        Me.LblProgress.Location = New System.Drawing.Point(12, 72)
        Me.LblProgress.Size = New System.Drawing.Size(396, 18)
        '
        'PrgBarUpdate
        '
        Me.PrgBarUpdate.Location = New System.Drawing.Point(12, 95)
        Me.PrgBarUpdate.Size = New System.Drawing.Size(396, 20)
        '
        'FrmMain
        '
        Me.ClientSize = New System.Drawing.Size(420, 130)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.MenuStrip1, Me.LblIp, Me.MaskedTxtIp, Me.BtnUpdate, Me.LblProgress, Me.PrgBarUpdate})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents GUIVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GUIDetailVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UTILITYToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VERSIONToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblIp As System.Windows.Forms.Label
    Friend WithEvents MaskedTxtIp As System.Windows.Forms.MaskedTextBox
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents LblProgress As System.Windows.Forms.Label
    Friend WithEvents PrgBarUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents TimWait As System.Windows.Forms.Timer
End Class
