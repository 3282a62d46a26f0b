' Stand-in for the controller that SearchDevice finds and configures; no real device is to be had.
' It answers the search on UDP port 30718 and Modbus TCP on port 502, and keeps what is written
' to it for as long as it runs.
Module Program
    Sub Main()
        Dim device As New Controller()
        device.Start(IPAddress.Loopback)
        Console.WriteLine("Device stand-in on 127.0.0.1: search on UDP 30718, Modbus TCP on 502")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module

Public Class Controller
    Public ReadOnly Eeprom(255) As Byte
    Public ReadOnly InputRegisters() As Integer = {255, &H102, &H304}
    Public ReadOnly HoldingRegisters(63) As Integer
    Public ReadOnly Mac() As Byte = {&H0, &H1A, &HC8, &HF1, &H9E, &HB7}
    Public Header As String = "DEVSTUB"
    Public ModbusAddress As Byte = 1
    Public Init As Byte = 1
    Private ReadOnly Sync As New Object

    Public Sub New()
        ' Byte 19: 85 Release; &H80: IP, mask, gateway; &H9C: NetBIOS name; &HB9: socket timeout.
        Eeprom(19) = 85
        Array.Copy(New Byte() {127, 0, 0, 1, 255, 0, 0, 0, 127, 0, 0, 1}, 0, Eeprom, &H80, 12)
        Encoding.ASCII.GetBytes("DEVSTUB").CopyTo(Eeprom, &H9C)
        Encoding.ASCII.GetBytes("30").CopyTo(Eeprom, &HB9)
    End Sub

    Public Sub Start(ByVal address As IPAddress)
        Dim udp As New UdpClient(New IPEndPoint(address, 30718))
        Dim tcp As New TcpListener(address, 502)
        tcp.Start()
        Background(Sub() Search(udp))
        Background(Sub()
                       Do
                           Dim client = tcp.AcceptTcpClient()
                           Background(Sub() Serve(client))
                       Loop
                   End Sub)
    End Sub

    Private Shared Sub Background(ByVal work As ThreadStart)
        Dim worker As New Thread(work)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub Search(ByVal udp As UdpClient)
        Do
            Dim sender As New IPEndPoint(IPAddress.Any, 0)
            Dim request = udp.Receive(sender)
            If Encoding.ASCII.GetString(request) = "0001" Then
                ' 0-6 header, 7 unused, 8-13 MAC, 14-17 IP, 18-21 mask, 22 Modbus address, 23 init.
                Dim reply(23) As Byte
                SyncLock Sync
                    Encoding.ASCII.GetBytes(Header).CopyTo(reply, 0)
                    Mac.CopyTo(reply, 8)
                    Array.Copy(Eeprom, &H80, reply, 14, 8)
                    reply(22) = ModbusAddress
                    reply(23) = Init
                End SyncLock
                udp.Send(reply, reply.Length, sender)
            End If
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Try
                Do
                    ' 0,0,0,0,length high,length low,unit; the length counts the unit and the PDU.
                    Dim header = ReadBytes(stream, 7)
                    If header Is Nothing Then Exit Do
                    Dim pdu = ReadBytes(stream, header(4) * 256 + header(5) - 1)
                    If pdu Is Nothing Then Exit Do
                    If header(6) = ModbusAddress Then
                        Dim reply = Answer(pdu)
                        ' Bytes 0 to 3 of every reply are zero whatever the request carried,
                        ' whereas a Modbus TCP server copies the request's transaction identifier
                        ' back into its reply.
                        Dim frame As New List(Of Byte) From {0, 0, 0, 0, (reply.Length + 1) \ 256, (reply.Length + 1) Mod 256, header(6)}
                        frame.AddRange(reply)
                        stream.Write(frame.ToArray(), 0, frame.Count)
                    End If
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Private Shared Function ReadBytes(ByVal stream As NetworkStream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done = 0
        While done < count
            Dim read = stream.Read(data, done, count - done)
            If read = 0 Then Return Nothing
            done += read
        End While
        Return data
    End Function

    Private Function Answer(ByVal pdu As Byte()) As Byte()
        SyncLock Sync
            Dim start = pdu(1) * 256 + pdu(2)
            Dim count = pdu(3) * 256 + pdu(4)
            Select Case pdu(0)
                Case 4
                    ' Any count passes this check, 0 included, whereas Modbus answers a read of
                    ' input registers with a quantity outside 1 to 125 with exception code 3; here
                    ' only a range past the last register faults, with code 2.
                    If start + count > InputRegisters.Length Then Return Fault(pdu(0), 2)
                    Dim reply As New List(Of Byte) From {4, count * 2}
                    For register = start To start + count - 1
                        reply.Add(InputRegisters(register) \ 256)
                        reply.Add(InputRegisters(register) Mod 256)
                    Next
                    Return reply.ToArray()
                Case 6
                    If start >= HoldingRegisters.Length Then Return Fault(pdu(0), 2)
                    HoldingRegisters(start) = count
                    If start = 6 Then ModbusAddress = pdu(4)
                    Return pdu
                Case &H14
                    ' 2 read or 4 write, a 3-byte address, a byte count, and for a write the bytes.
                    Dim address = pdu(2) * 65536 + pdu(3) * 256 + pdu(4)
                    count = pdu(5)
                    If address + count > Eeprom.Length Then Return Fault(pdu(0), 2)
                    If pdu(1) = 2 Then
                        Dim reply As New List(Of Byte) From {&H14, count}
                        reply.AddRange(Eeprom.Skip(address).Take(count))
                        Return reply.ToArray()
                    ElseIf pdu(1) = 4 Then
                        Array.Copy(pdu, 6, Eeprom, address, count)
                        Return New Byte() {&H14, 4}
                    End If
            End Select
            Return Fault(pdu(0), 1)
        End SyncLock
    End Function

    Private Shared Function Fault(ByVal code As Byte, ByVal reason As Byte) As Byte()
        Return New Byte() {code + &H80, reason}
    End Function
End Class
