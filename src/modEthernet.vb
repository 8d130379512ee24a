' Manages one TCP connection to the device through the module-level client and stream.
' ConnectTarget pings the address typed on the main form and then connects; SendEthernetPacket
' writes one request and reads back one framed reply; IsConnect reports the link state;
' DisconnectTarget closes it. ConnectTarget has to run first, because the other three work on the
' client it creates.
Imports System.Net.Sockets

Module modEthernet
    ''' <summary>
    ''' Replaced by a fresh GetStream call on every send.
    ''' </summary>
    Private objNetStream As NetworkStream
    Private objTcpClient As TcpClient

    ''' <summary>
    ''' Length of the reply header; its last two bytes hold the payload length, high byte first.
    ''' </summary>
    Private Const GET_RCV_SIZE As Integer = &H4

    Public Function ConnectTarget() As Boolean
        Dim objPing As New System.Net.NetworkInformation.Ping
        Dim reply As System.Net.NetworkInformation.PingReply
        ' IPAddress.Parse runs before the Try, so text that is not an address throws to the caller
        ' instead of returning False.
        Dim strIP As String = TrimStrIp(FrmMain.MaskedTxtIp.Text)
        Dim ipAddress As System.Net.IPAddress = System.Net.IPAddress.Parse(strIP)
        Dim portNum As Integer = &HC351
        Dim cnt As Integer

        ' Each call replaces the module-level client with a new one.
        objTcpClient = New TcpClient()
        With objTcpClient
            While True
                My.Application.DoEvents()
                Try
                    ' A failed ping is retried after a wait: cnt goes 0, 1, ... 5, so six pings in
                    ' all are tried before the function gives up with False.
                    reply = objPing.Send(ipAddress, &H1F4)
                    If reply.Status <> System.Net.NetworkInformation.IPStatus.Success Then
                        If cnt < MAX_CONNECT_CNT Then
                            cnt = cnt + 1
                            SoftWait(WAIT_2SEC)
                            Continue While
                        Else
                            Return False
                        End If
                    End If
                    .Connect(ipAddress, portNum)
                    Exit While
                Catch ex As Exception
                    Return False
                End Try
            End While
        End With

        Return True
    End Function

    Public Function DisconnectTarget() As Boolean

        With objTcpClient
            Try
                .Close()
            Catch ex As Exception
                ' Shows the error to the user and then returns False.
                MsgBox(ex.Message)
                GoTo ERR_DISCONNECT
            End Try
        End With

        Return True

        ' Error handling
ERR_DISCONNECT:
        Return False
    End Function

    Public Function IsConnect() As Boolean
        ' A Nothing client raises an error here, which the handler turns into False.
        On Error GoTo ERR_IS_CONNECT

        Return objTcpClient.Connected

        ' error handling
ERR_IS_CONNECT:
        Return False

    End Function

    ''' <summary>
    ''' pRcvData must already be sized by the caller. The reply is read into it with the 4-byte
    ''' header at index 0 and the payload after it, and pRcvSize gets the total length. The two
    ''' timeout lines above run outside the Try, so they need the client from ConnectTarget.
    ''' </summary>
    Public Function SendEthernetPacket(ByVal sndData As Byte(), ByVal sndSize As Integer, ByRef pRcvData As Byte(), _
                                       ByRef pRcvSize As Integer) As Boolean
        Dim rtn As Integer          ' TCP受信処理の結果
        Dim rcvDataLen As Integer   ' endianをすり替えて受信するデータdumpのサイズをget
        Dim sts As Integer = 0
        Dim rcvCnt As Integer = 0

        ' TCPの受信
        objTcpClient.SendTimeout = TCP_SEND_TIMEOUT
        objTcpClient.ReceiveTimeout = TCP_RCV_TIMEOUT

        With objTcpClient
            Try
                objNetStream = .GetStream()
                With objNetStream
                    ' TCPの送信
                    .Write(sndData, 0, sndSize)

                    ' State 0 gathers the header, possibly over several reads; state 1 gathers the
                    ' payload. DoEvents keeps the UI responsive between reads.
                    While True
                        My.Application.DoEvents()
                        Select Case sts
                            ' status:受信サイズget
                            Case 0
                                ' The header may arrive split across reads.
                                rtn = .Read(pRcvData, rcvCnt, GET_RCV_SIZE - rcvCnt)

                                ' Zero bytes means the peer closed the connection.
                                If rtn = 0 Then
                                    Return False
                                End If

                                rcvCnt = rcvCnt + rtn
                                If rcvCnt = GET_RCV_SIZE Then
                                    ' Example: header bytes 2 and 3 of &H01 and &H10 give 256 + 16
                                    ' = 272 payload bytes, so 276 bytes in all must fit in
                                    ' pRcvData.
                                    rcvDataLen = (pRcvData(2) * 256) + pRcvData(3)
                                    If GET_RCV_SIZE + rcvDataLen > pRcvData.Length Then
                                        Return False
                                    End If
                                    rcvCnt = 0
                                    sts = 1
                                End If
                                ' status:受信データget
                            Case 1
                                ' Reads at offset 4 + rcvCnt so partial reads append; when the
                                ' header gives a length of 0, the read count is 0 and the loop
                                ' exits on the next check.
                                rtn = .Read(pRcvData, GET_RCV_SIZE + rcvCnt, rcvDataLen - rcvCnt)

                                If rtn = 0 AndAlso rcvDataLen > rcvCnt Then
                                    Return False
                                End If

                                rcvCnt = rcvCnt + rtn

                                If rcvCnt = rcvDataLen Then
                                    pRcvSize = GET_RCV_SIZE + rcvDataLen
                                    Exit While
                                End If
                        End Select
                    End While
                End With

            Catch ex As Exception
                ' Timeouts and socket errors arrive here as exceptions.
                GoTo ERR_TCP_COMMUNICATION
            End Try
        End With

        Return True
        '****************** error handling **********************************
ERR_TCP_COMMUNICATION:
        Return False
    End Function
End Module
