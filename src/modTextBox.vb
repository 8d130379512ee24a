''' <summary>
''' Puts a default address into the main form's IP box and switches whether it can be edited.
''' </summary>
Module modTextBox
    ''' <summary>
    ''' textboxの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitTextBox()
        FrmMain.MaskedTxtIp.Text = "192.168.000.001"
    End Sub

    Public Sub ControlReadOnlyTextBox(ByVal bIp As Boolean)
        FrmMain.MaskedTxtIp.ReadOnly = bIp
    End Sub
End Module
