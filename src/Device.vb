''' <summary>
''' The device last connected to, kept so that Generic.Transmit can reconnect to it.
''' </summary>
Public Class Device
    Public Enum ConnectionType
        SocketTcp
    End Enum

    Public Sub New(ByVal connectionMode As ConnectionType, ByVal id As String, ByVal ip As String, ByVal porta As String, ByVal mac As String, ByVal portName As String, ByVal baudRate As Integer, ByVal dataBits As Integer, ByVal parity As Parity, ByVal stopBits As StopBits, ByVal handshake As Handshake, ByVal name As String)
        Me.ConnectionMode = connectionMode
        Me.Id = id
        Me.Ip = ip
        Me.Porta = porta
        Me.Mac = mac
        Me.PortName = portName
        Me.BaudRate = baudRate
        Me.DataBits = dataBits
        Me.Parity = parity
        Me.StopBits = stopBits
        Me.Handshake = handshake
        Me.Name = name
    End Sub

    Public Property ConnectionMode As ConnectionType
    Public Property Id As String
    Public Property Ip As String
    Public Property Porta As String
    Public Property Mac As String
    Public Property PortName As String
    Public Property BaudRate As Integer
    Public Property DataBits As Integer
    Public Property Parity As Parity
    Public Property StopBits As StopBits
    Public Property Handshake As Handshake
    Public Property Name As String
End Class
