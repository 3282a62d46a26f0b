''' <summary>
''' The device last connected to, kept so that Generic.Transmit can reconnect to it.
''' </summary>
Public Class Device
    Public Enum ConnectionType
        SocketTcp
    End Enum

    Public Sub New(ByVal connectionMode As ConnectionType, ByVal id As String, ByVal ip As String, ByVal porta As String, ByVal mac As String, ByVal portName As String, ByVal baudRate As Integer, ByVal dataBits As Integer, ByVal parity As Parity, ByVal stopBits As StopBits, ByVal handshake As Handshake, ByVal name As String)
        Me.Id = id
        Me.Ip = ip
        Me.Porta = porta
    End Sub

    Public Property Id As String
    Public Property Ip As String
    Public Property Porta As String
End Class
