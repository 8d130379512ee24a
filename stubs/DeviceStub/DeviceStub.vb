' Stand-in for the target device, which is not to be had here; not the device's own firmware.
' It answers the updater's packets on 127.0.0.1:50001, one connection at a time, in the layout set
' down at the top of src/modCmd.vb, and does the work on byte arrays that stand for the device's
' memories. It prints one line a packet.
'   DeviceStub [--plan HEX] [--kind XX] [--boot] [--main-version V] [--rm-version V] [--close-after N]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class Device
    Implements IDisposable

    Public Const MAIN_FLASH_BASE As Long = &HC000000
    Public MainFlash(&HFFFFFF) As Byte  ' main CPU flash from MAIN_FLASH_BASE, the application area within
    Public CfgFlash(&HFFFFF) As Byte    ' FPGA configuration flash
    Public RmFlash(&HFFFF) As Byte      ' remote CPU flash
    Public RxEeprom(&H7FF) As Byte
    Public BootMode As Boolean
    Public BootVersionInfo As String
    Public MainCpuVersion As String = "1.07"
    Public RemoteCpuVersion As String = "1.03"
    ''' <summary>
    ''' Packets answered on a connection before the link is closed, as by a device that fails; 0: never.
    ''' </summary>
    Public CloseAfter As Integer
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 50001)

    ''' <summary>
    ''' plan: the channel-plan code in the RX EEPROM; kind: characters 12 and 13 of the boot version
    ''' information; boot: start in boot mode.
    ''' </summary>
    Public Sub New(ByVal plan As Byte, ByVal kind As String, ByVal boot As Boolean)
        For Each mem As Byte() In {MainFlash, CfgFlash, RmFlash, RxEeprom}
            Fill(mem, 0, mem.Length)
        Next
        ' The machine-information page at &H200 points (low byte first) at &H220, whose byte 1 is the plan.
        RxEeprom(&H201) = &H20
        RxEeprom(&H202) = &H2
        RxEeprom(&H221) = plan
        BootVersionInfo = "BOOTLOADER_" & kind & "_01"
        BootMode = boot
    End Sub

    ''' <summary>
    ''' Starts listening; a background thread answers until Dispose.
    ''' </summary>
    Public Sub Start()
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Dim thread As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        thread.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub

    Private Sub Serve()
        Do
            Dim client As TcpClient
            Try
                client = listener.AcceptTcpClient()
            Catch ex As Exception   ' Dispose stopped the listener
                Return
            End Try
            Using client
                Try
                    Dim stream As NetworkStream = client.GetStream()
                    Dim head(3) As Byte
                    Dim count As Integer = 0
                    Do While (CloseAfter = 0 OrElse count < CloseAfter) AndAlso ReadBytes(stream, head, 0)
                        Dim packet(3 + head(2) * 256 + head(3)) As Byte
                        head.CopyTo(packet, 0)
                        If Not ReadBytes(stream, packet, 4) Then Exit Do
                        Dim reply As Byte() = Answer(packet)
                        stream.Write(reply, 0, reply.Length)
                        count += 1
                    Loop
                Catch ex As IOException     ' the updater dropped the link
                End Try
            End Using
        Loop
    End Sub

    Private Shared Function ReadBytes(ByVal stream As NetworkStream, ByVal buf As Byte(), ByVal offset As Integer) As Boolean
        Dim n As Integer
        Do While offset < buf.Length
            n = stream.Read(buf, offset, buf.Length - offset)
            If n = 0 Then Return False
            offset += n
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The reply to one packet: its first 14 bytes with the length and the E_CMD_RET set, the data
    ''' read, and the dummy check sum.
    ''' </summary>
    Private Function Answer(ByVal packet As Byte()) As Byte()
        Dim address As Long = ((CLng(packet(8)) * 256 + packet(9)) * 256 + packet(10)) * 256 + packet(11)
        Dim size As Integer = packet(12) * 256 + packet(13)
        Dim data As Byte() = {}
        Dim ret As E_CMD_RET
        Try
            ret = Work(packet(4), packet(5), address, size, packet, data)
        Catch ex As SystemException     ' an address or size outside the memory
            ret = E_CMD_RET.E_NAK
        End Try
        If ret <> E_CMD_RET.E_ACK Then data = {}
        Dim reply(14 + data.Length + CHECK_SUM_SIZE - 1) As Byte
        Array.Copy(packet, reply, 14)
        reply(2) = (reply.Length - 4) \ 256
        reply(3) = (reply.Length - 4) Mod 256
        reply(7) = ret
        data.CopyTo(reply, 14)
        Fill(reply, reply.Length - CHECK_SUM_SIZE, CHECK_SUM_SIZE, CHECK_SUM_DUMMY)
        Console.WriteLine("target {0} command {1} address &H{2:X} size {3}: {4}", packet(4), packet(5), address, size, ret)
        Return reply
    End Function

    Private Function Work(ByVal target As Byte, ByVal cmd As Byte, ByVal address As Long, ByVal size As Integer,
                          ByVal packet As Byte(), ByRef data As Byte()) As E_CMD_RET
        Dim mem As Byte() = RxEeprom
        Dim base As Long = 0
        Select Case target
            Case TARGET_MAIN_CPU
                mem = MainFlash
                base = MAIN_FLASH_BASE
            Case TARGET_FPGA_CFG
                mem = CfgFlash
            Case TARGET_RM_FLASH
                mem = RmFlash
            Case TARGET_TEST
                ' The boot loader answers no TEST command.
                If BootMode Then Return E_CMD_RET.E_NAK
        End Select

        Select Case target * 256 + cmd
            Case TARGET_MAIN_CPU * 256 + CMD_MAIN_CPU_BOOT_VERSION_INFO
                data = Encoding.ASCII.GetBytes(BootVersionInfo.PadRight(size))
            Case TARGET_MAIN_CPU * 256 + CMD_MAIN_CPU_ENTER_SELF_PROGRAM
                BootMode = True
            Case TARGET_MAIN_CPU * 256 + CMD_MAIN_CPU_REBOOT_REQUEST
                BootMode = False
            Case TARGET_MAIN_CPU * 256 + CMD_MAIN_CPU_FLASH_SECTOR_ERASE
                ' address: area * &H100 + number; a sector is 4 KiB, an area 64 KiB from MAIN_FLASH_BASE
                Fill(mem, (address >> 8) * &H10000 + (address And &HFF) * &H1000, &H1000)
            Case TARGET_FPGA_CFG * 256 + CMD_CFG_FLASH_BULK_ERASE, TARGET_RM_FLASH * 256 + CMD_RM_FLASH_BULK_ERASE
                Fill(mem, 0, mem.Length)
            Case TARGET_MAIN_CPU * 256 + CMD_MAIN_CPU_FLASH_PAGE_WRITE, TARGET_FPGA_CFG * 256 + CMD_CFG_FLASH_PAGE_PROGRAM,
                 TARGET_RM_FLASH * 256 + CMD_RM_FLASH_PAGE_PROGRAM, TARGET_TEST * 256 + CMD_TEST_WRITE_RX_EEPROM_PAGE
                Array.Copy(packet, 14, mem, address - base, size)
            Case TARGET_MAIN_CPU * 256 + CMD_MAIN_CPU_FLASH_PAGE_READ, TARGET_FPGA_CFG * 256 + CMD_CFG_FLASH_PAGE_READ,
                 TARGET_RM_FLASH * 256 + CMD_RM_FLASH_PAGE_READ, TARGET_TEST * 256 + CMD_TEST_READ_RX_EEPROM_PAGE
                data = New Byte(size - 1) {}
                Array.Copy(mem, address - base, data, 0, size)
            Case TARGET_TEST * 256 + CMD_TEST_READ_MAIN_CPU_VERSION
                data = Encoding.ASCII.GetBytes(MainCpuVersion.PadRight(size, ChrW(0)))
            Case TARGET_TEST * 256 + CMD_TEST_READ_RM_CPU_VERSION
                data = Encoding.ASCII.GetBytes(RemoteCpuVersion.PadRight(size, ChrW(0)))
            Case Else
                Return E_CMD_RET.E_NAK
        End Select
        Return E_CMD_RET.E_ACK
    End Function

    Private Shared Sub Fill(ByVal mem As Byte(), ByVal offset As Long, ByVal count As Integer, Optional ByVal value As Byte = &HFF)
        For i As Long = offset To offset + count - 1
            mem(i) = value
        Next
    End Sub
End Class

Module Program
    Private arguments As List(Of String)

    Private Function Opt(ByVal name As String, ByVal value As String) As String
        Dim i As Integer = arguments.IndexOf(name)
        Return If(i >= 0, arguments(i + 1), value)
    End Function

    Sub Main(ByVal args As String())
        arguments = New List(Of String)(args)
        Dim plan As Byte = CByte("&H" & Opt("--plan", Hex(CH_PLAN_CE33)))
        Dim device As New Device(plan, Opt("--kind", "RX"), arguments.Contains("--boot"))
        device.MainCpuVersion = Opt("--main-version", device.MainCpuVersion)
        device.RemoteCpuVersion = Opt("--rm-version", device.RemoteCpuVersion)
        device.CloseAfter = CInt(Opt("--close-after", "0"))
        device.Start()
        Console.WriteLine("Device stand-in on 127.0.0.1:50001, plan &H{0:X}; Ctrl+C ends it.", plan)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
