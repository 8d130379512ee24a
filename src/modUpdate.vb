''' <summary>
''' The update job that FrmMain's Update button runs: the channel plan, main CPU, FPGA and remote
''' CPU images written page by page, read back and compared, then the device rebooted.
''' </summary>
Module modUpdate
    Private Const MAIN_CPU_PAGE_SIZE As Integer = 256

    ''' <summary>
    ''' Updates the device at MaskedTxtIp; returns the SubMsg number of the outcome.
    ''' </summary>
    Public Function UpdateJob() As Integer
        Dim rtn As Integer

        If Not CheckIPAddress(FrmMain.MaskedTxtIp.Text) Then Return MSG_ERR_IPADDRESS

        LockForm(True)
        rtn = UpdateTarget()
        DisconnectTarget()
        LockForm(False)

        Return rtn
    End Function

    ''' <summary>
    ''' Locks the IP box, the button and the menu items and shows the bar and label for a run, or
    ''' undoes that.
    ''' </summary>
    Private Sub LockForm(ByVal bLock As Boolean)
        ControlReadOnlyTextBox(bLock)
        FrmMain.BtnUpdate.Enabled = Not bLock
        For Each item As ToolStripItem In FrmMain.MenuStrip1.Items
            item.Enabled = Not bLock
        Next
        ControlVisibleProgressBar(bLock)
        ControlVisibleProgressBarLabel(bLock)
    End Sub

    Private Function UpdateTarget() As Integer
        Dim tImage As New T_DATA
        Dim area, number As Byte

        ShowWait(UPDATE_MSG_TCP_CONECT)
        If Not ConnectTarget() OrElse Not CheckTarget() Then Return MSG_ERR_TARGET
        If Not CheckDestination(WriteDestinationType) Then Return MSG_ERR_BOOT

        ' TEST commands are answered only in application mode, so the channel plan goes first.
        If Not ReadImage(WriteDestinationType, tImage) OrElse
           Not WriteVerify(VERIFY_CH_PLAN, UPDATE_MSG_TYPE_CH_PLAN, RX_EEPROM_PAGE_SIZE, tImage) Then Return MSG_ERR_UPDATE

        ShowWait(UPDATE_MSG_ENTER_BOOT)
        If Not CmdMainCpuEnterSelfProgram() Then Return MSG_ERR_UPDATE

        ShowWait(UPDATE_MSG_TYPE_MAIN_CPU & " " & UPDATE_MSG_ERASE)
        For area = START_SECTOR_AREA To END_SECTOR_AREA
            For number = START_SECTOR_NUMBER To END_SECTOR_NUMBER
                If Not CmdMainCpuFlashSectorErase(area, number) Then Return MSG_ERR_UPDATE
            Next
        Next
        If Not ReadImage(TYPE_MAIN_CPU, tImage) OrElse
           Not WriteVerify(VERIFY_MAIN_CPU, UPDATE_MSG_TYPE_MAIN_CPU, MAIN_CPU_PAGE_SIZE, tImage) Then Return MSG_ERR_UPDATE

        ShowWait(UPDATE_MSG_PREPARE_FPGA)
        If Not CmdCfgFlashBulkErase() OrElse Not ReadImage(TYPE_FPGA, tImage) OrElse
           Not WriteVerify(VERIFY_FPGA, UPDATE_MSG_TYPE_FPGA, CFG_PAGE_SIZE, tImage) Then Return MSG_ERR_UPDATE

        ShowWait(UPDATE_MSG_TYPE_RM_CPU & " " & UPDATE_MSG_ERASE)
        If Not CmdRmFlashBulkErase() OrElse Not ReadImage(TYPE_RM_CPU, tImage) OrElse
           Not WriteVerify(VERIFY_RM_CPU, UPDATE_MSG_TYPE_RM_CPU, RM_CPU_PAGE_SIZE, tImage) Then Return MSG_ERR_UPDATE

        ShowWait(UPDATE_MSG_RESET)
        If Not CmdMainCpuRebootRequest() Then Return MSG_ERR_UPDATE

        Return MSG_COMPLETE
    End Function

    Private Sub ShowWait(ByVal strMsg As String)
        PutProgressBarMsg(strMsg)
        ControlBarStyleProgressBar(STYLE_MARQUEE)
    End Sub

    ''' <summary>
    ''' Reads the S-record image of the type's resource into ptImage: the first data record's
    ''' address, and the data from there on, a gap filled with &amp;HFF. Of a main CPU image only
    ''' the records from APL_START_ADDRESS to APL_START_ADDRESS Or APL_ADDRESS_MASK are kept.
    ''' </summary>
    Public Function ReadImage(ByVal type As Integer, ByRef ptImage As T_DATA) As Boolean
        Dim strLines As String() = Nothing
        Dim data As New List(Of Byte)
        Dim addrLen, i As Integer
        Dim address As Long

        If Not ReadResource(type, strLines) Then Return False

        ptImage.address = -1
        For Each strLine As String In strLines
            ' S1, S2 and S3 data records carry 2, 3 and 4 address bytes
            addrLen = InStr("123", Mid(strLine, 2, 1)) + 1
            If Left(strLine, 1) <> "S" OrElse addrLen = 1 Then Continue For

            address = CLng("&H" & Mid(strLine, 5, addrLen * 2))
            If type = TYPE_MAIN_CPU AndAlso (address < APL_START_ADDRESS OrElse address > (APL_START_ADDRESS Or APL_ADDRESS_MASK)) Then Continue For
            If ptImage.address < 0 Then ptImage.address = address

            Do While data.Count < address - ptImage.address
                data.Add(&HFF)
            Loop
            ' the data bytes, without the record's check sum
            For i = 5 + addrLen * 2 To Len(strLine) - 3 Step 2
                data.Add(CByte("&H" & Mid(strLine, i, 2)))
            Next
        Next
        ptImage.data = data.ToArray()
        ptImage.size = data.Count

        Return ptImage.size > 0
    End Function

    ''' <summary>
    ''' Writes tImage in pages of pageSize to the memory that verifyType names, then reads each page
    ''' back and compares it.
    ''' </summary>
    Private Function WriteVerify(ByVal verifyType As Short, ByVal strType As String, ByVal pageSize As Integer, ByVal tImage As T_DATA) As Boolean
        Dim tPage As T_DATA
        Dim pos, len As Integer

        ControlBarStyleProgressBar(STYLE_BLOCKS)
        For Each bWrite As Boolean In {True, False}
            PutProgressBarMsg(strType & " " & If(bWrite, UPDATE_MSG_WRITE, UPDATE_MSG_VERIFY))
            For pos = 0 To tImage.size - 1 Step pageSize
                len = Math.Min(pageSize, tImage.size - pos)
                tPage.address = tImage.address + pos
                tPage.size = len
                tPage.data = New Byte(pageSize - 1) {}
                If bWrite Then Array.Copy(tImage.data, pos, tPage.data, 0, len)

                If Not PageCmd(verifyType, bWrite, tPage) Then Return False
                If Not bWrite AndAlso Not VbMemCmp(tPage.data, tImage.data.Skip(pos).ToArray(), len) Then Return False
                SetProgressBarValue((pos + len) * 100 \ tImage.size)
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Writes or reads one page of the memory that verifyType names.
    ''' </summary>
    Private Function PageCmd(ByVal verifyType As Short, ByVal bWrite As Boolean, ByRef ptData As T_DATA) As Boolean
        Select Case verifyType
            Case VERIFY_MAIN_CPU
                Return If(bWrite, CmdMainCpuFlashPageWrite(ptData), CmdMainCpuFlashPageRead(ptData))
            Case VERIFY_FPGA
                Return If(bWrite, CmdCfgFlashPageProgram(ptData), CmdCfgFlashPageRead(ptData))
            Case VERIFY_RM_CPU
                Return If(bWrite, CmdRmFlashPageProgram(ptData), CmdRmFlashPageRead(ptData))
            Case Else
                Return If(bWrite, CmdTestWriteRxEepromPage(ptData), CmdTestReadRxEepromPage(ptData))
        End Select
    End Function
End Module
