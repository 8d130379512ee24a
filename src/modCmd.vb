''' <summary>
''' Command layer: each Cmd function sends one packet through SendEthernetPacket and checks the one
''' reply. Packet and reply share one layout, numbers high byte first:
'''   0 PACKET_KIND, 1 PACKET_CH, 2-3 number of bytes after these four (as SendEthernetPacket reads)
'''   4 TARGET_*, 5 CMD_*, 6 PACKET_READ or PACKET_WRITE
'''   7 DATA_DUMMY in a packet, the E_CMD_RET in a reply
'''   8-11 address, 12-13 size: the bytes to read or written
'''   14- size data bytes: in a write packet and in a read's ACK reply, nowhere else
'''   then CHECK_SUM_SIZE bytes of CHECK_SUM_DUMMY.
''' A main CPU sector erase carries area * &amp;H100 + number as its address.
''' </summary>
Module modCmd
    Private Const CMD_HEAD_SIZE As Integer = 14
    Private Const VERSION_SIZE As Integer = &H10

    ''' <summary>
    ''' Sends ptData (address, size, and data for a write) as one command; a read fills ptData.data.
    ''' </summary>
    Private Function SendCmd(ByVal target As Byte, ByVal cmd As Byte, ByVal rw As Byte, ByRef ptData As T_DATA) As Boolean
        Dim sndLen As Integer = If(rw = PACKET_WRITE, ptData.size, 0)
        Dim rcvLen As Integer = If(rw = PACKET_READ, ptData.size, 0)
        Dim sndData(CMD_HEAD_SIZE + sndLen + CHECK_SUM_SIZE - 1) As Byte
        Dim rcvData(CMD_HEAD_SIZE + rcvLen + CHECK_SUM_SIZE - 1) As Byte
        Dim rcvSize As Integer
        Dim i As Integer

        sndData(0) = PACKET_KIND
        sndData(1) = PACKET_CH
        sndData(2) = (sndData.Length - 4) \ 256
        sndData(3) = (sndData.Length - 4) Mod 256
        sndData(4) = target
        sndData(5) = cmd
        sndData(6) = rw
        sndData(7) = DATA_DUMMY
        For i = 0 To 3
            sndData(8 + i) = (ptData.address >> (24 - i * 8)) And &HFF
        Next
        sndData(12) = ptData.size \ 256
        sndData(13) = ptData.size Mod 256
        If sndLen > 0 Then Array.Copy(ptData.data, 0, sndData, CMD_HEAD_SIZE, sndLen)
        For i = 1 To CHECK_SUM_SIZE
            sndData(sndData.Length - i) = CHECK_SUM_DUMMY
        Next

        If Not SendEthernetPacket(sndData, sndData.Length, rcvData, rcvSize) Then Return False
        If rcvData(7) <> E_CMD_RET.E_ACK OrElse rcvSize <> rcvData.Length Then Return False
        If rcvLen > 0 Then Array.Copy(rcvData, CMD_HEAD_SIZE, ptData.data, 0, rcvLen)
        Return True
    End Function

    ''' <summary>
    ''' Reads the 16 ASCII bytes of the boot version information into pData.
    ''' </summary>
    Public Function CmdMainCpuBootVersionInfo(ByVal pData As Byte()) As Boolean
        Dim tData As New T_DATA With {.size = VERSION_SIZE, .data = pData}
        Return SendCmd(TARGET_MAIN_CPU, CMD_MAIN_CPU_BOOT_VERSION_INFO, PACKET_READ, tData)
    End Function

    Public Function CmdTestReadRxEepromPage(ByRef ptData As T_DATA) As Boolean
        ptData.size = RX_EEPROM_PAGE_SIZE
        Return SendCmd(TARGET_TEST, CMD_TEST_READ_RX_EEPROM_PAGE, PACKET_READ, ptData)
    End Function

    Public Function CmdTestReadMainCpuVersion(ByRef pStrVersion As String) As Boolean
        Return ReadVersion(CMD_TEST_READ_MAIN_CPU_VERSION, pStrVersion)
    End Function

    Public Function CmdTestReadRmCpuVersion(ByRef pStrVersion As String) As Boolean
        Return ReadVersion(CMD_TEST_READ_RM_CPU_VERSION, pStrVersion)
    End Function

    ''' <summary>
    ''' Reads a version: VERSION_SIZE ASCII bytes, padded with zero bytes.
    ''' </summary>
    Private Function ReadVersion(ByVal cmd As Byte, ByRef pStrVersion As String) As Boolean
        Dim tData As New T_DATA With {.size = VERSION_SIZE, .data = New Byte(VERSION_SIZE - 1) {}}

        If Not SendCmd(TARGET_TEST, cmd, PACKET_READ, tData) Then Return False
        pStrVersion = System.Text.Encoding.ASCII.GetString(tData.data).TrimEnd(Chr(0))
        Return True
    End Function

    Public Function CmdTestWriteRxEepromPage(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_TEST, CMD_TEST_WRITE_RX_EEPROM_PAGE, PACKET_WRITE, ptData)
    End Function

    Public Function CmdMainCpuEnterSelfProgram() As Boolean
        Return SendCmd(TARGET_MAIN_CPU, CMD_MAIN_CPU_ENTER_SELF_PROGRAM, PACKET_WRITE, New T_DATA)
    End Function

    Public Function CmdMainCpuRebootRequest() As Boolean
        Return SendCmd(TARGET_MAIN_CPU, CMD_MAIN_CPU_REBOOT_REQUEST, PACKET_WRITE, New T_DATA)
    End Function

    Public Function CmdMainCpuFlashSectorErase(ByVal area As Byte, ByVal number As Byte) As Boolean
        Return SendCmd(TARGET_MAIN_CPU, CMD_MAIN_CPU_FLASH_SECTOR_ERASE, PACKET_WRITE, New T_DATA With {.address = area * &H100 + number})
    End Function

    Public Function CmdMainCpuFlashPageWrite(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_MAIN_CPU, CMD_MAIN_CPU_FLASH_PAGE_WRITE, PACKET_WRITE, ptData)
    End Function

    Public Function CmdMainCpuFlashPageRead(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_MAIN_CPU, CMD_MAIN_CPU_FLASH_PAGE_READ, PACKET_READ, ptData)
    End Function

    Public Function CmdCfgFlashBulkErase() As Boolean
        Return SendCmd(TARGET_FPGA_CFG, CMD_CFG_FLASH_BULK_ERASE, PACKET_WRITE, New T_DATA)
    End Function

    Public Function CmdCfgFlashPageProgram(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_FPGA_CFG, CMD_CFG_FLASH_PAGE_PROGRAM, PACKET_WRITE, ptData)
    End Function

    Public Function CmdCfgFlashPageRead(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_FPGA_CFG, CMD_CFG_FLASH_PAGE_READ, PACKET_READ, ptData)
    End Function

    Public Function CmdRmFlashBulkErase() As Boolean
        Return SendCmd(TARGET_RM_FLASH, CMD_RM_FLASH_BULK_ERASE, PACKET_WRITE, New T_DATA)
    End Function

    Public Function CmdRmFlashPageProgram(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_RM_FLASH, CMD_RM_FLASH_PAGE_PROGRAM, PACKET_WRITE, ptData)
    End Function

    Public Function CmdRmFlashPageRead(ByRef ptData As T_DATA) As Boolean
        Return SendCmd(TARGET_RM_FLASH, CMD_RM_FLASH_PAGE_READ, PACKET_READ, ptData)
    End Function
End Module
