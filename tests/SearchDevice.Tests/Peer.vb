''' <summary>
''' A loopback listener that plays the device for Generic's calls: it records each request frame
''' and answers with what reply makes of it, or closes the connection where that is Nothing. It may
''' close the first connection after one answer, and may send each answer in two pieces.
''' </summary>
Public Class Peer
    Implements IDisposable
    ''' <summary>
    ''' There is one entry per Read call, so a request counts as one frame only when it arrives
    ''' whole; Serve locks it because each connection runs on its own thread.
    ''' </summary>
    Public ReadOnly Frames As New List(Of Byte())
    Public ReadOnly Port As String
    Public Connections As Integer
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New(ByVal reply As Func(Of Byte(), Byte()), Optional ByVal closeFirst As Boolean = False, Optional ByVal split As Boolean = False)
        Listener.Start()
        ' Port 0 lets the system choose a free port, kept as a string for Generic.Connect.
        Port = DirectCast(Listener.LocalEndpoint, IPEndPoint).Port.ToString()
        Dim accepting As New Thread(Sub()
                                        Try
                                            Do
                                                Dim client = Listener.AcceptTcpClient()
                                                Connections += 1
                                                ' Only the first connection gets once True, and its
                                                ' Serve answers a single frame and then closes the
                                                ' client.
                                                Dim once = closeFirst AndAlso Connections = 1
                                                Dim serving As New Thread(Sub() Serve(client, reply, once, split))
                                                serving.IsBackground = True
                                                serving.Start()
                                            Loop
                                        Catch ex As SocketException
                                        End Try
                                    End Sub)
        accepting.IsBackground = True
        accepting.Start()
    End Sub

    Private Sub Serve(ByVal client As TcpClient, ByVal reply As Func(Of Byte(), Byte()), ByVal once As Boolean, ByVal split As Boolean)
        Using client
            ' 301 bytes hold the largest request the tests send, the 213-byte EEPROM write.
            Dim buffer(300) As Byte
            Try
                Do
                    Dim read = client.GetStream().Read(buffer, 0, buffer.Length)
                    If read = 0 Then Exit Do
                    Dim frame = buffer.Take(read).ToArray()
                    SyncLock Frames
                        Frames.Add(frame)
                    End SyncLock
                    Dim answer = reply(frame)
                    If answer Is Nothing Then Exit Do
                    ' With split, the first Write sends 8 bytes and the second sends the rest
                    ' after 100 ms; without it, the second sends none.
                    Dim first = If(split, 8, answer.Length)
                    client.GetStream().Write(answer, 0, first)
                    Thread.Sleep(If(split, 100, 0))
                    client.GetStream().Write(answer, first, answer.Length - first)
                Loop Until once
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Stop()
    End Sub
End Class
