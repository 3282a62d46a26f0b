''' <summary>Generic's Modbus TCP calls against a loopback peer.</summary>
Public Class GenericTests
    ''' <summary>
    ''' Answers each request with itself, so each call's result can be checked against its own
    ''' frame.
    ''' </summary>
    Private Shared ReadOnly Echo As Func(Of Byte(), Byte()) = Function(frame) frame

    <Fact>
    Public Sub Calls_FrameTheirRequestsAndReturnTheWholeReplyFromIndex9_InPiecesAndOver151Bytes()
        ' These values make the WriteEprom frame 213 bytes: its length field, 207, is one unit
        ' byte, six PDU bytes and the 200 values.
        Dim values = Enumerable.Range(1, 200).Select(Function(i) CByte(i)).ToArray()
        ' split sends each answer as 8 bytes, then the rest 100 ms later, so every reply arrives
        ' in two pieces.
        Using remote As New Peer(Echo, split:=True)
            ' Connect's probe read, function 4 at register 0 for one register, is recorded as
            ' Frames(0).
            Assert.Equal("Connected", Generic.Connect(Device.ConnectionType.SocketTcp, "127.0.0.1", remote.Port, "2000", "", "", "5"))
            ' Traced below: 300 is 1*256+44, 1000 is 3*256+232, and 70000 is 1*65536+17*256+112,
            ' sent as 1, 17, 112.
            Dim replies = {Generic.ReadRegister("5", 300, 2), Generic.WriteRegister("5", 6, 1000), Generic.WriteRegisters("5", 2, {1, 2, 3, 4}),
                           Generic.readEprom("5", 70000, 3), Generic.WriteEprom("5", &H80, values)}
            Assert.Equal("Disconnected", Generic.Disconnect())
            Assert.False(Generic.isConnected)
            Assert.Equal(New Byte()() {
                New Byte() {0, 0, 0, 0, 0, 6, 5, 4, 0, 0, 0, 1},
                New Byte() {0, 0, 0, 0, 0, 6, 5, 4, 1, 44, 0, 2},
                New Byte() {0, 0, 0, 0, 0, 6, 5, 6, 0, 6, 3, 232},
                New Byte() {0, 0, 0, 0, 0, 11, 5, &H10, 0, 2, 0, 2, 4, 1, 2, 3, 4},
                New Byte() {0, 0, 0, 0, 0, 7, 5, &H14, 2, 1, 17, 112, 3},
                New Byte() {0, 0, 0, 0, 0, 207, 5, &H14, 4, 0, 0, &H80, 200}.Concat(values).ToArray()}, remote.Frames)
            ' Call i matches frame i + 1 after the probe, and returns that echo from index 9, past
            ' the header, the function code and byte 8.
            For i = 0 To replies.Length - 1
                Assert.Equal(remote.Frames(i + 1).Skip(9), replies(i))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ErrorReplyClosedLinkOrNoListener_LeaveItNotConnected()
        ' Setting the high bit of the function code at index 7 makes each echo a Modbus exception
        ' reply.
        Using remote As New Peer(Function(frame) frame.Select(Function(value, i) If(i = 7, CByte(value Or &H80), value)).ToArray())
            Assert.Equal("Timeout Error", Generic.Connect(Device.ConnectionType.SocketTcp, "127.0.0.1", remote.Port, "2000", "", "", "5"))
            Assert.False(Generic.isConnected)
            ' Forcing isConnected True shows that the exception reply itself clears it.
            Generic.isConnected = True
            Assert.Null(Generic.readEprom("5", 19, 1))
            Assert.False(Generic.isConnected)
            Generic.isConnected = True
            Assert.Null(Generic.WriteEprom("5", &H80, {9}))
            Assert.False(Generic.isConnected)
        End Using
        ' The device answers the probe read, then closes the link on the EEPROM read.
        Using remote As New Peer(Function(frame) If(frame(7) = 4, frame, Nothing))
            Assert.Equal("Connected", Generic.Connect(Device.ConnectionType.SocketTcp, "127.0.0.1", remote.Port, "2000", "", "", "5"))
            Assert.Null(Generic.readEprom("5", 19, 1))
            Assert.False(Generic.isConnected)
        End Using
        ' Binding port 0 and then stopping yields a free loopback port with no listener.
        Dim unused As New TcpListener(IPAddress.Loopback, 0)
        unused.Start()
        Dim port = DirectCast(unused.LocalEndpoint, IPEndPoint).Port.ToString()
        unused.Stop()
        Assert.Equal("Socket Timeout", Generic.Connect(Device.ConnectionType.SocketTcp, "127.0.0.1", port, "2000", "", "", "5"))
        Assert.False(Generic.isConnected)
    End Sub

    <Fact>
    Public Sub Transmit_ReconnectsAfterTheDeviceClosedTheConnection()
        ' closeFirst closes the first connection once the probe is answered.
        Using remote As New Peer(Echo, closeFirst:=True)
            Generic.Connect(Device.ConnectionType.SocketTcp, "127.0.0.1", remote.Port, "2000", "", "", "5")
            ' Device keeps Ip and Porta, which aim the reconnect at this Peer.
            Generic.ultimoDeviceCollegato = New Device(Device.ConnectionType.SocketTcp, "5", "127.0.0.1", remote.Port, "", "", 0, 0, Parity.None, StopBits.None, Handshake.None, "")
            Thread.Sleep(200)
            ' The echoed request 0,0,0,0,0,6,5,4,0,1,0,2 read from index 9 is 1, 0, 2.
            Assert.Equal(New Byte() {1, 0, 2}, Generic.ReadRegister("5", 1, 2))
            Assert.Equal(2, remote.Connections)
            Assert.Equal({0, 0, 0, 0, 0, 6, 5, 4, 0, 1, 0, 2}, remote.Frames.Last())
        End Using
        ' Once the device is gone, the reconnect fails and the call returns Nothing.
        Using remote As New Peer(Echo, closeFirst:=True)
            Generic.Connect(Device.ConnectionType.SocketTcp, "127.0.0.1", remote.Port, "2000", "", "", "5")
            Generic.ultimoDeviceCollegato = New Device(Device.ConnectionType.SocketTcp, "5", "127.0.0.1", remote.Port, "", "", 0, 0, Parity.None, StopBits.None, Handshake.None, "")
        End Using
        ' The listener is stopped by now, so the reconnect finds nothing to connect to.
        Thread.Sleep(200)
        Assert.Null(Generic.ReadRegister("5", 1, 2))
        Assert.False(Generic.isConnected)
    End Sub
End Class
