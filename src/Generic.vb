' Talks to a device over TCP using Modbus TCP style frames, and keeps the link and its settings in
' shared properties so every caller works through one client. Connect opens the socket and records
' the mode and receive timeout, then probes the device with ReadRegister. The register and EEPROM
' helpers each build a payload of function code, address and count, and pass it to Transmit.
' Transmit adds the header and unit id, drains stale input, reconnects to the last device if the
' peer has dropped, sends the frame, and returns the reply after its first nine bytes. Any helper
' that gets Nothing back sets isConnected to False.
Imports System.Net.Sockets
Imports System.IO.Ports
Public Class Generic
    ''' <summary>
    ''' Returns "Connected" only when the socket opens within timeout milliseconds and the device
    ''' answers a read of one register at address 0. It returns "Socket Timeout" when the socket is
    ''' not up after the wait, and "Timeout Error" when the probe gets no valid reply. port and
    ''' timeout must be numeric strings, or CInt throws and the catch path applies.
    ''' </summary>
    Public Shared Function Connect(ByVal connectionMode As Device.ConnectionType, ByVal ip As String, ByVal port As String, ByVal timeout As String, ByVal portName As String, ByVal baudRate As String, ByVal deviceId As String, Optional ByVal databits As Integer = 8, Optional ByVal stopbits As System.IO.Ports.StopBits = StopBits.One, Optional ByVal parity As Parity = Parity.None, Optional ByVal handshake As Handshake = Handshake.None) As String
        Dim return_val As String
        return_val = ""
        ' Set before the probe because Transmit only sends when ConnectionType is SocketTcp; if it
        ' were set later, the probe's ReadRegister would get Nothing.
        ConnectionType = connectionMode

        Select Case connectionMode

            Case Device.ConnectionType.SocketTcp

                TcpClient = New System.Net.Sockets.TcpClient

                Try

                    ' Linger on with zero seconds makes Close reset the connection at once instead
                    ' of waiting to flush unsent data.
                    TcpClient.LingerState = New System.Net.Sockets.LingerOption(True, 0)
                    ' WaitOne blocks for at most timeout milliseconds and its result is ignored;
                    ' Connected is checked instead, so a connect still pending after the wait
                    ' counts as a timeout.
                    TcpClient.BeginConnect(ip, CInt(port), Nothing, Nothing).AsyncWaitHandle.WaitOne(CInt(timeout), True)

                    ' Transmit applies this as ReceiveTimeout before reading each reply, so a
                    ' silent device makes the read fail after this many milliseconds.
                    timeoutSocket = CInt(Val(timeout))

                    If Not (TcpClient.Connected) Then
                        TcpClient.Close()
                        return_val = "Socket Timeout"
                        isConnected = False
                    Else
                        Dim valore As List(Of Byte)
                        ' The probe asks unit deviceId for one register starting at address 0. A
                        ' failed read or an exception reply in Transmit comes back here as
                        ' Nothing.
                        valore = ReadRegister(deviceId, 0, 1)
                        If valore IsNot Nothing Then

                            return_val = "Connected"
                            isConnected = True
                        Else
                            return_val = "Timeout Error"
                            isConnected = False
                        End If

                    End If

                Catch ex As Exception
                    ' On any exception the result is "", the client is closed and isConnected is
                    ' False. Modes other than SocketTcp also return "", and the serial parameters
                    ' are not used.
                    Console.WriteLine(ex.ToString)
                    MessageBox.Show(ex.ToString)
                    TcpClient.Close()
                    isConnected = False
                End Try

        End Select

        Return return_val
    End Function
    ''' <summary>
    ''' Set True in this class only by a successful Connect probe. Set False by Disconnect, by a
    ''' failed Connect and by every helper whose Transmit returns Nothing.
    ''' </summary>
    Shared _isConnected As Boolean = False

    Public Shared Property isConnected() As Boolean
        Get
            Return _isConnected
        End Get
        Set(ByVal value As Boolean)
            _isConnected = value
        End Set
    End Property
    Shared _state As Integer

    Public Shared Property state() As Integer
        Get
            Return _state
        End Get
        Set(ByVal value As Integer)
            _state = value
        End Set
    End Property

    Shared _TcpClient As System.Net.Sockets.TcpClient

    Public Shared Property TcpClient() As System.Net.Sockets.TcpClient
        Get
            Return _TcpClient
        End Get
        Set(ByVal value As System.Net.Sockets.TcpClient)
            _TcpClient = value
        End Set
    End Property

    Shared _SerialPort As System.IO.Ports.SerialPort

    Public Shared Property SerialPort() As System.IO.Ports.SerialPort
        Get
            Return _SerialPort
        End Get
        Set(ByVal value As System.IO.Ports.SerialPort)
            _SerialPort = value
        End Set
    End Property

    Shared _frm As System.Windows.Forms.Form

    Public Shared Property frm() As System.Windows.Forms.Form
        Get
            Return _frm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            _frm = value
        End Set
    End Property

    Shared _LogToFile As System.Nullable(Of Boolean)

    Public Shared Property LogToFile() As System.Nullable(Of Boolean)
        Get
            Return _LogToFile
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            _LogToFile = value
        End Set
    End Property
    ''' <summary>
    ''' Transmit reconnects to the Ip, Porta and Id of this device when it finds that the peer has
    ''' closed the link.
    ''' </summary>
    Shared _ultimoDeviceCollegato As SearchDevice.Device

    Public Shared Property ultimoDeviceCollegato() As SearchDevice.Device
        Get
            Return _ultimoDeviceCollegato
        End Get
        Set(ByVal value As SearchDevice.Device)
            _ultimoDeviceCollegato = value
        End Set
    End Property
    Shared _NumeroRegistri As Integer

    Public Shared Property NumeroRegistri() As Integer
        Get
            Return _NumeroRegistri
        End Get
        Set(ByVal value As Integer)
            _NumeroRegistri = value
        End Set
    End Property
    ''' <summary>
    ''' Transmit sends only when this is SocketTcp, and returns Nothing for any other value.
    ''' </summary>
    Shared _ConnectionType As SearchDevice.Device.ConnectionType

    Public Shared Property ConnectionType() As SearchDevice.Device.ConnectionType
        Get
            Return _ConnectionType
        End Get
        Set(ByVal value As SearchDevice.Device.ConnectionType)
            _ConnectionType = value
        End Set
    End Property
    ''' <summary>
    ''' Milliseconds, set by Connect from its timeout argument; a reconnect from Transmit resets it
    ''' to 2000.
    ''' </summary>
    Shared _timeoutSocket As Integer

    Public Shared Property timeoutSocket() As Integer
        Get
            Return _timeoutSocket
        End Get
        Set(ByVal value As Integer)
            _timeoutSocket = value
        End Set
    End Property
    ''' <summary>
    ''' This always reports "Disconnected", even when closing throws. The serial port is cleared,
    ''' but TcpClient is only closed and kept. It is closed even when the peer has dropped the
    ''' link, which leaves Connected False.
    ''' </summary>
    Public Shared Function Disconnect() As String
        Try

            If TcpClient IsNot Nothing Then
                If TcpClient.Client IsNot Nothing Then
                    TcpClient.Close()
                    isConnected = False
                End If
            End If

            If SerialPort IsNot Nothing Then

                If SerialPort.IsOpen Then
                    SerialPort.Close()
                End If
                SerialPort = Nothing
                isConnected = False
            End If
            Return "Disconnected"
        Catch ex As Exception
            Return "Disconnected"
        End Try
    End Function
    ''' <summary>
    ''' StringaTX is changed in place, because the header and unit id are inserted at its front, so
    ''' a caller's list cannot be sent again unchanged. Ind is the unit id and must convert to a
    ''' byte from 0 to 255. Returns Nothing when the mode is not SocketTcp, the client is missing,
    ''' the reconnect fails, the read fails or times out, or the device sends an exception reply.
    ''' </summary>
    Public Shared Function Transmit(ByVal StringaTX As List(Of Byte), ByVal Ind As String) As Byte()


        ' Invio un comando Socket verso un tcp
        If ConnectionType = Device.ConnectionType.SocketTcp Then
            If TcpClient Is Nothing OrElse TcpClient.Client Is Nothing Then
                Return Nothing
            End If
            Dim AlenTx As Integer

            StringaTX.Insert(0, CByte(Ind))

            ' The length field counts the unit id plus the payload. Example: ReadRegister's 5-byte
            ' payload plus the unit id gives AlenTx 6, so the header is 00 00 00 00 00 06 and 12
            ' bytes are sent.
            AlenTx = StringaTX.Count

            ' Each insert goes at index 0, so the order is reversed: the frame starts with four
            ' zero bytes, then the length high byte, then its low byte.
            StringaTX.Insert(0, CType(AlenTx Mod 256, Byte))
            StringaTX.Insert(0, CType(AlenTx \ 256, Byte))
            StringaTX.Insert(0, CType(0, Byte))
            StringaTX.Insert(0, CType(0, Byte))
            StringaTX.Insert(0, CType(0, Byte))
            StringaTX.Insert(0, CType(0, Byte))

            Dim Buffer(150) As Byte

            ' Throws away anything left from earlier exchanges, so the read below starts with the
            ' reply to this request.
            While TcpClient.GetStream.DataAvailable
                ' Continua a leggere il canale finché c'è qualcosa da leggere
                TcpClient.GetStream.Read(Buffer, 0, Buffer.Length)
            End While

            Dim ReadBytes As New List(Of Byte)
            Dim NetStream As System.Net.Sockets.NetworkStream
            ' Poll waits 1000 microseconds. If it reports readable with nothing available, the
            ' peer has closed the connection, so it reconnects to ultimoDeviceCollegato, which
            ' must then be set. The old client is closed, and Connect replaces TcpClient and itself
            ' calls Transmit through ReadRegister. If the reconnect fails, Nothing is returned.
            If TcpClient.Client.Poll(1000, SelectMode.SelectRead) And TcpClient.Client.Available = 0 Then
                Dim ip As String = ultimoDeviceCollegato.Ip
                Dim porta As String = ultimoDeviceCollegato.Porta
                Dim id As String = ultimoDeviceCollegato.Id
                TcpClient.Close()
                ' Connect is given "2000" as its timeout, so the socket wait is 2 seconds and
                ' timeoutSocket becomes 2000 for this read and later ones.
                If Connect(Device.ConnectionType.SocketTcp, ip, porta, "2000", "", "", id) <> "Connected" Then Return Nothing
            End If

            ' When the receive timeout expires, Read throws, and the catch below turns that into
            ' Nothing.
            TcpClient.ReceiveTimeout = Generic.timeoutSocket
            Try
                NetStream = TcpClient.GetStream()
            Catch ex As Exception
                MessageBox.Show("Timeout connection")
                Return Nothing
            End Try

            If NetStream.CanWrite And NetStream.CanRead Then
                ' Send the message 
                NetStream.Write(StringaTX.ToArray(), 0, StringaTX.Count)
                ' Read the NetworkStream into a byte buffer.
                Dim bytes(150) As Byte
                Dim readbyte As Integer
                Try
                    ' The 151-byte buffer holds short replies in one read. Bytes 4 and 5 give the
                    ' length of everything after the first six bytes.
                    readbyte = NetStream.Read(bytes, 0, bytes.Length)
                    ' A reply may come in pieces: reading goes on until the 6-byte header and the
                    ' length it gives (bytes 4 and 5) are all in. If the peer closes first, Read
                    ' returns 0 and the reply is Nothing.
                    Do While readbyte < 6 + bytes(4) * 256 + bytes(5)
                        ' Grows the buffer to the exact frame size when the declared length does
                        ' not fit. Example: length 200 needs 206 bytes, so the top index becomes
                        ' 205; shorter frames keep the 151-byte buffer.
                        ReDim Preserve bytes(Math.Max(bytes.Length - 1, 5 + bytes(4) * 256 + bytes(5)))
                        Dim more As Integer = NetStream.Read(bytes, readbyte, bytes.Length - readbyte)
                        If more = 0 Then Return Nothing
                        readbyte += more
                    Loop
                Catch ex As Exception
                    Return Nothing
                End Try

                ' Byte 7 is the function code echoed by the device, and its top bit marks an
                ' exception reply. That reply is returned as Nothing, so the helpers also set
                ' isConnected to False.
                If bytes(7) >= 128 Then
                    Return Nothing
                Else
                    ' The first 9 bytes are dropped and the rest of what was read is returned.
                    For i As Integer = 9 To readbyte - 1
                        ReadBytes.Add(bytes(i))
                    Next
                    Return ReadBytes.ToArray

                End If
            Else
                Return {CByte("h")}
            End If
        End If


        ' Reached for any mode other than SocketTcp.
        Return Nothing
    End Function


    ''' <summary>
    ''' Splits inizio into three address bytes, highest first, and requests numByte bytes with the
    ''' payload 14 02. Example: inizio 70000 gives sistema 1 (65536), dataBuffer 17 (4352) and
    ''' posizione 112. inizio must be below 16777216 and numByte at most 255, or CByte throws
    ''' OverflowException. Returns the reply from its tenth byte on, or Nothing with isConnected set
    ''' to False.
    ''' </summary>
    Public Shared Function readEprom(ByVal ind As String, ByVal inizio As Integer, ByVal numByte As Integer) As List(Of Byte)

        Dim sistema, dataBuffer, posizione As Integer
        sistema = inizio \ (256 * 256)
        dataBuffer = (inizio - (sistema * 256 * 256)) \ (256)
        posizione = inizio - (sistema * 256 * 256) - (dataBuffer * 256)

        Dim Buf As New List(Of Byte)
        Buf.Add(CByte(&H14))
        Buf.Add(CByte(&H2))
        Buf.Add(CByte(sistema))
        Buf.Add(CByte(dataBuffer))
        Buf.Add(CByte(posizione))
        Buf.Add(CByte(numByte))


        Dim Data() As Byte
        Data = Transmit(Buf, ind)

        If Data Is Nothing Then
            isConnected = False
            Return Nothing
        End If

        Return New List(Of Byte)(Data)

    End Function

    ''' <summary>
    ''' Uses the same three-byte address split as readEprom, but with 14 04, followed by the byte
    ''' count and the bytes themselves. valori may hold at most 255 bytes, so that its count fits in
    ''' one byte.
    ''' </summary>
    Public Shared Function WriteEprom(ByVal ind As String, ByVal inizio As Integer, ByVal valori() As Byte) As List(Of Byte)

        Dim sistema, dataBuffer, posizione As Integer
        sistema = inizio \ (256 * 256)
        dataBuffer = (inizio - (sistema * 256 * 256)) \ (256)

        posizione = inizio - (sistema * 256 * 256) - (dataBuffer * 256)
        Dim Buf As New List(Of Byte)
        Buf.Add(CByte(&H14))
        Buf.Add(CByte(&H4))
        Buf.Add(CByte(sistema))
        Buf.Add(CByte(dataBuffer))
        Buf.Add(CByte(posizione))
        Buf.Add(CByte(valori.Count))
        For Each valoreByte As Byte In valori
            Buf.Add(valoreByte)
        Next

        Dim Data() As Byte

        Data = Transmit(Buf, ind)
        Dim ritorno As List(Of Byte)
        If Data IsNot Nothing Then
            ritorno = Data.ToList
        Else
            isConnected = False
            Return Nothing
        End If
        Return ritorno
    End Function

    ''' <summary>
    ''' Sends function 04 with a 16-bit start address and a 16-bit register count, each high byte
    ''' first. Example: inizio 300 goes out as 1 and 44, and numByte 2 as 0 and 2. Both values must
    ''' be from 0 to 65535, or CByte throws OverflowException.
    ''' </summary>
    Public Shared Function ReadRegister(ByVal ind As String, ByVal inizio As Integer, ByVal numByte As Integer) As List(Of Byte)
        Dim buf As New List(Of Byte)
        Dim addrMsb As Short = CType((inizio \ 256), Short)
        Dim addrLsb As Short = CType(inizio - (addrMsb * 256), Short)
        Dim byteMSB As Integer = numByte \ 256
        Dim byteLSB As Integer = numByte - (byteMSB * 256)

        buf.Add(CByte(&H4))
        buf.Add(CByte(addrMsb))
        buf.Add(CByte(addrLsb))
        buf.Add(CByte(byteMSB))
        buf.Add(CByte(byteLSB))

        Dim Data() As Byte
        Data = Transmit(buf, ind)

        If Data Is Nothing Then
            isConnected = False
            Return Nothing
        End If

        Return New List(Of Byte)(Data)


    End Function

    ''' <summary>
    ''' Sends function 06 with a 16-bit address and a 16-bit value, high bytes first; valore 1000
    ''' goes out as 3 and 232. Values outside 0 to 65535 make CByte throw. The returned list is
    ''' whatever follows the first nine bytes of the reply.
    ''' </summary>
    Public Shared Function WriteRegister(ByVal ind As String, ByVal inizio As Integer, ByVal valore As Integer) As List(Of Byte)
        Dim buf As New List(Of Byte)
        Dim addrMsb As Short = CType((inizio \ 256), Short)
        Dim addrLsb As Short = CType(inizio - (addrMsb * 256), Short)
        Dim byteMSB As Integer = valore \ 256
        Dim byteLSB As Integer = valore - (byteMSB * 256)

        buf.Add(CByte(&H6))
        buf.Add(CByte(addrMsb))
        buf.Add(CByte(addrLsb))
        buf.Add(CByte(byteMSB))
        buf.Add(CByte(byteLSB))

        Dim Data() As Byte

        Data = Transmit(buf, ind)

        If Data Is Nothing Then
            isConnected = False
            Return Nothing
        End If


        Return New List(Of Byte)(Data)

    End Function

    ''' <summary>
    ''' Sends function 10 hex with the address, the register count, the byte count and then the
    ''' data. Two bytes make one register, so 6 bytes give a count of 3 and a byte count of 6.
    ''' valori should have an even length: an odd one gives a half count that the Double-to-Short
    ''' conversion rounds to even, so 5 bytes give 2. At most 255 bytes fit the byte-count field.
    ''' </summary>
    Public Shared Function WriteRegisters(ByVal ind As String, ByVal inizio As Integer, ByVal valori() As Byte) As List(Of Byte)
        Dim buf As New List(Of Byte)
        Dim addrMsb As Short = CType((inizio \ 256), Short)
        Dim addrLsb As Short = CType(inizio - (addrMsb * 256), Short)
        Dim byteMSB As Short = CType((valori.Count / 2) \ 256, Short)
        Dim byteLSB As Short = CType((valori.Count / 2) - (byteMSB * 256), Short)

        buf.Add(CByte(&H10))
        buf.Add(CByte(addrMsb))
        buf.Add(CByte(addrLsb))
        buf.Add(CByte(byteMSB))
        buf.Add(CByte(byteLSB))
        buf.Add(CByte(valori.Count))
        For Each valoreByte As Byte In valori
            buf.Add(valoreByte)
        Next


        Dim Data() As Byte
        Data = Transmit(buf, ind)

        If Data Is Nothing Then
            isConnected = False
            Return Nothing
        End If

        Return New List(Of Byte)(Data)

    End Function

    ''' <summary>
    ''' Writes text into the status bar item at index position on frmConnect; that index must exist
    ''' in Items.
    ''' </summary>
    Public Shared Sub writeStatusBar(ByVal text As String, ByRef position As Integer)
        frmConnect.StatusBarDevice.Items(position).Text = text
    End Sub
End Class
