Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.IxneRen.FrmMain
        End Sub
    End Class
End Namespace
