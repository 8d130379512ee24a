Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' The connect and target-check path of the first commit, against the stand-in device.
''' </summary>
Public Class DeviceTests
    <Fact>
    Public Sub ConnectTargetReachesTheDeviceAndFailsAtOnceWithNoneListening()
        Dim frm = ShowForm()
        frm.MaskedTxtIp.Text = "127.000.000.001"
        Dim watch = Stopwatch.StartNew()
        ' Nothing listens yet, so the connect must fail within 1.5 s: a refused loopback
        ' connection has to fail at once, not wait out a timeout.
        Assert.False(ConnectTarget())
        Assert.InRange(watch.ElapsedMilliseconds, 0, 1500)
        Using StartDevice(frm)
            Assert.True(ConnectTarget())
            DisconnectTarget()
        End Using
    End Sub

    <Fact>
    Public Sub CheckTargetComparesTheKind()
        Dim frm = ShowForm()
        Using StartDevice(frm)
            Assert.True(ConnectTarget() AndAlso CheckTarget())
            DisconnectTarget()
        End Using
        ' BootVersionInfo becomes "BOOTLOADER_RY_01", so characters 12 and 13 are "RY". The
        ' connect succeeds, but CheckTarget rejects the kind.
        Using StartDevice(frm, kind:="RY")
            Assert.True(ConnectTarget())
            Assert.False(CheckTarget())
            DisconnectTarget()
        End Using
    End Sub

    <Fact>
    Public Sub CheckDestinationTakesTheFirstCodeOfAGroupAndRejectsAnUnknownPlan()
        Dim frm = ShowForm()
        ' Starting at &HFF shows that CheckDestination wrote the type.
        Dim type As Integer = &HFF
        Using StartDevice(frm, CH_PLAN_U3032)
            Assert.True(ConnectTarget() AndAlso CheckDestination(type))
            ' Plan U3032 comes back as the type named for U3040, the first code of its group.
            Assert.Equal(TYPE_CH_PLAN_U3040, type)
            DisconnectTarget()
        End Using
        Using StartDevice(frm, CH_PLAN_U3436)
            Assert.True(ConnectTarget())
            ' U3436 is an unknown plan, so CheckDestination fails even though the link is up.
            Assert.False(CheckDestination(type))
            DisconnectTarget()
        End Using
    End Sub

    <Fact>
    Public Sub SendEthernetPacketJoinsAReplyHeaderSplitAcrossSegments()
        Dim frm = ShowForm()
        frm.MaskedTxtIp.Text = "127.000.000.001"
        Dim listener As New TcpListener(IPAddress.Loopback, 50001)
        listener.Start()
        Dim peer = Task.Run(Sub()
                                Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                                    ' The peer splits the reply inside its header. First come
                                    ' bytes 0-1, then after 300 ms bytes 2-3 (0, 3), which say
                                    ' three bytes follow the four-byte head, so the reply totals 7
                                    ' bytes.
                                    stream.Read(New Byte(13) {}, 0, 14)
                                    stream.Write({1, 2}, 0, 2)
                                    Threading.Thread.Sleep(300)
                                    stream.Write({0, 3, 7, 8, 9}, 0, 5)
                                End Using
                            End Sub)
        Dim rcv(&H800) As Byte
        Dim size As Integer
        Try
            Assert.True(ConnectTarget())
            Assert.True(SendEthernetPacket(New Byte(13) {}, 14, rcv, size))
            ' size must be 7, the whole reply joined from both segments.
            Assert.Equal(New Byte() {1, 2, 0, 3, 7, 8, 9}, rcv.Take(size))
            DisconnectTarget()
        Finally
            peer.Wait()
            listener.Stop()
        End Try
    End Sub
End Class
