''' <summary>
''' Wraps the main form's update progress bar, covering hiding it at startup, showing or hiding it,
''' setting its value and switching its style.
''' </summary>
Module modProgressBar
    Public Sub InitProgressBar()
        FrmMain.PrgBarUpdate.Visible = False
    End Sub

    Public Sub ControlVisibleProgressBar(ByVal bVisible As Boolean)
        FrmMain.PrgBarUpdate.Visible = bVisible
    End Sub

    Public Sub SetProgressBarValue(ByVal val As Integer)
        ' The value must lie between the bar's Minimum and Maximum, or the control throws.
        FrmMain.PrgBarUpdate.Value = val
    End Sub

    Public Sub ControlBarStyleProgressBar(ByVal style As Integer)
        ' Any value other than the three STYLE_ codes leaves the style unchanged.
        Select Case style
            Case STYLE_BLOCKS
                FrmMain.PrgBarUpdate.Style = ProgressBarStyle.Blocks
            Case STYLE_CONTINUOUTS
                FrmMain.PrgBarUpdate.Style = ProgressBarStyle.Continuous
            Case STYLE_MARQUEE
                FrmMain.PrgBarUpdate.Style = ProgressBarStyle.Marquee
        End Select
    End Sub
End Module
