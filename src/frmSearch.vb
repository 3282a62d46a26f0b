' Discovers networked controllers by UDP broadcast and lets the user connect to one, view its
' network settings, set its IP address or open its web page. The user first binds a UDP socket to
' a local IPv4 address, and a background thread then receives replies on it while Search sends a
' request to the address in the search mask. Each reply is parsed on the UI thread into a root
' tree node "sender IP>header" with five children in fixed order (IP, MAC, Mask, Modbus Address,
' Init). The context-menu handlers find their data by those child indexes and text prefixes, and
' connecting calls ReadRegister and readEprom to fill frmConnect before showing it.
Imports System.Net
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

Public Class frmSearch


    ''' <summary>
    ''' Created and bound in Bind_btn_Click, so Search and updateConnection need Bind to have run
    ''' first. It is shared with the receive thread, which reads from it while the UI thread sends.
    ''' </summary>
    Dim socket As Socket
    Dim thread As Thread
    Dim stopReceive As Boolean = False
    ''' <summary>
    ''' directIP and messageContent carry one reply from ReceiveData to UpdateTextMessage. Invoke
    ''' waits until the UI thread has finished, so the next datagram cannot overwrite them while
    ''' they are being read.
    ''' </summary>
    Dim directIP As String
    Dim messageContent As String

    ''' <summary>
    ''' Index of the next root node to be added. It must equal the number of root nodes, so every
    ''' Nodes.Clear is paired with cont = 0.
    ''' </summary>
    Dim cont As Integer = 0
    Dim crc As Byte
    Dim stringa As String
    Dim pos As Integer

    Private Sub frmSearch_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load



        Bind_panel.Visible = True

        ' Only IPv4 addresses are listed, since the socket is created for
        ' AddressFamily.InterNetwork and Bind needs an address of that family.
        Dim hostInfo = Dns.GetHostEntry(Dns.GetHostName())
        Dim ipList As List(Of System.Net.IPAddress) = hostInfo.AddressList().ToList()
        For Each ip As System.Net.IPAddress In ipList
            If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                Bind_list.Nodes.Add(ip.ToString)
            End If
        Next
        Bind_list.SelectedNode = Bind_list.Nodes(0)

    End Sub


#Region "Binding"
    Private Sub Bind_btn_Click(sender As System.Object, e As System.EventArgs) Handles Bind_btn.Click

        Controller_treeview.Nodes.Clear()
        cont = 0

        ' Port 5150 is the local port. Devices reply to it, and ReceiveData reads every datagram
        ' that arrives there.
        socket = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)

        Dim ipAddr As IPAddress = System.Net.IPAddress.Parse(Bind_list.SelectedNode.Text)
        Dim ipEndPoint As New IPEndPoint(ipAddr, 5150)
        socket.Bind(ipEndPoint)


        ' Broadcast must be enabled for SendTo to reach a broadcast address typed as the search
        ' mask.
        socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, True)


        ' The flag is reset before the thread starts so that a loop stopped by Return runs again
        ' after a new Bind.
        stopReceive = False
        thread = New Thread(AddressOf ReceiveData)
        thread.Start()

        IPaddress_txt.Text = Bind_list.SelectedNode.Text
        Bind_panel.Visible = False


    End Sub
#End Region

#Region "Search Button"
    Private Sub search_Click(sender As System.Object, e As System.EventArgs) Handles Search_btn.Click

        Controller_treeview.Nodes.Clear()
        cont = 0


        ' The list text chooses the medium. Only the "TCP/IP" branch sends anything.
        If Port_list.Text = "TCP/IP" Then

            Dim searchmaskAddress As IPAddress
            Dim isValid As Boolean = IPAddress.TryParse(SearchMask_txt.Text, searchmaskAddress)
            If Not isValid Then
                MessageBox.Show("Search Mask Not Valide")
                Return
            End If
            Dim endPoint As New IPEndPoint(searchmaskAddress, 30718)
            ' The request is the four ASCII characters "0001", giving four bytes, sent to port
            ' 30718 at the mask address. Replies are not read here; they come back through
            ' ReceiveData.
            Dim sendBuf As Byte() = System.Text.Encoding.Default.GetBytes("0001")
            socket.SendTo(sendBuf, sendBuf.Length, SocketFlags.None, endPoint)

        Else
            If Port_list.Text.Contains("COM") Then

            End If

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Runs on the thread started by Bind. It loops until stopReceive is set, taking one datagram
    ''' per pass and handing it to the UI thread.
    ''' </summary>
    Private Sub ReceiveData()


        While Not stopReceive
            ' A fresh endpoint is made each pass because ReceiveFrom replaces remoteEP with the
            ' sender's address.
            Dim receiveEndPoint As New IPEndPoint(IPAddress.Any, 0)
            Dim remoteEP As EndPoint = receiveEndPoint

            ' Buffer is 256 bytes. A larger datagram raises error 10040, handled below: the buffer
            ' then holds its first 256 bytes. After any other error the message box is shown and
            ' nothing is added to the tree.
            Dim recData As Byte() = New Byte(255) {}
            Dim recMessage As String = ""

            Try
                socket.ReceiveFrom(recData, recData.Length, SocketFlags.None, remoteEP)
                recMessage = System.Text.Encoding.Default.GetString(recData)
            Catch ex As SocketException

                ' 10040 - The datagram was too large to fit into the receive buffer.
                If ex.ErrorCode = 10040 Then
                    recMessage = System.Text.Encoding.Default.GetString(recData) + "[truncado]"
                Else
                    MsgBox("Error '" + ex.ErrorCode.ToString() + "' " + ex.Message, MsgBoxStyle.Critical, "Error receive data")
                    Continue While
                End If
            End Try

            ' The sender's address becomes the text before ">" in the root node, and
            ' connecttodevice later splits it off again as the device IP.
            receiveEndPoint = remoteEP
            directIP = receiveEndPoint.Address.ToString
            messageContent = recMessage
            ' Controls may only be changed on the UI thread, so parsing runs there through Invoke.
            Controller_treeview.Invoke(New System.EventHandler(AddressOf UpdateTextMessage))

        End While

    End Sub

#Region "Return and Form close Event"
    Private Sub return_Click(sender As System.Object, e As System.EventArgs) Handles Return_btn.Click


        Bind_panel.Visible = True
        ' The flag is set before the thread is aborted and the socket closed. Bind must be pressed
        ' again before another search.
        stopReceive = True

        If (Not thread Is Nothing) Then
            thread.Abort()
        End If
        socket.Close()

    End Sub

    Private Sub frmSearch_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        stopReceive = True
        If (Not thread Is Nothing) Then
            thread.Abort()
        End If

        ' The socket is tested for Nothing because the form can close before any Bind.
        If (Not socket Is Nothing) Then
            socket.Close()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Parses one reply, assuming one character per byte so that character i is datagram byte i.
    ''' Bytes 0-6 form the header, 8-13 the MAC, 14-17 the IP, 18-21 the mask, 22 the Modbus address
    ''' and 23 Init. Byte 7 is not read.
    ''' </summary>
    Protected Sub UpdateTextMessage(ByVal sender As Object, ByVal e As EventArgs)

        Dim broadcastDataLen As String = Mid(messageContent, 1, 7)

        Controller_treeview.Nodes.Add(directIP + ">" + broadcastDataLen)
        Dim i As Integer
        Dim mac As String = ""
        Dim val As Integer
        Dim ip As String = ""
        Dim mask As String = ""
        Dim modbusAddress As String = ""
        Dim init As String = ""


        For i = 14 To 17
            If i = 14 Then
                ip = Asc(messageContent(i)).ToString
            Else
                ip = ip + "." + Asc(messageContent(i)).ToString
            End If
        Next
        ' Nodes(cont) is the root node added above, because cont counts the roots added so far.
        Controller_treeview.Nodes(cont).Nodes.Add("IP: " + ip)


        ' Each MAC byte is written as two hex digits joined by "-", so a value of 10 becomes "0A".
        For i = 8 To 13
            val = Asc(messageContent(i))
            If i = 8 Then
                mac = val.ToString("X2")
            Else
                mac = mac + "-" + val.ToString("X2")
            End If
        Next
        Controller_treeview.Nodes(cont).Nodes.Add("MAC: " + mac)

        For i = 18 To 21
            If i = 18 Then
                mask = Asc(messageContent(i)).ToString
            Else
                mask = mask + "." + Asc(messageContent(i)).ToString
            End If
        Next
        Controller_treeview.Nodes(cont).Nodes.Add("Mask: " + mask)

        modbusAddress = Asc(messageContent(22)).ToString
        Controller_treeview.Nodes(cont).Nodes.Add("Modbus Address: " + modbusAddress)

        init = Asc(messageContent(23)).ToString
        Controller_treeview.Nodes(cont).Nodes.Add("Init: " + init)

        ' The order of the children is a fixed layout: IP is 0, MAC 1, Mask 2, Modbus Address 3
        ' and Init 4. Other handlers depend on it.
        cont += 1

    End Sub

#Region "Treeview Mouse Event"
    Private Sub GetLocalIP_Click(sender As System.Object, e As System.EventArgs) Handles GetLocalIp_btn.Click


        'nel caso lancio la funzione da VB6 devo controllare se ci sono più schede
        ' di rete in modo tale da individuare quella con la configurazione statica
        ' VB.Net passa al primo Address 
        'Cerco il SO  

        Dim osInfo As String = My.Computer.Info.OSFullName
        Dim myHost As String = Dns.GetHostName()
        Dim myIP As String
        ' On Windows 7 the first host address is used; on any other system the last one is.
        If osInfo.Contains("Windows 7") Then

            myIP = Dns.GetHostByName(myHost).AddressList(0).ToString

        Else

            Dim count As Integer = Dns.GetHostByName(myHost).AddressList.Count - 1
            myIP = Dns.GetHostByName(myHost).AddressList(count).ToString

        End If
        IPaddress_txt.Text = myIP

    End Sub


    Private Sub Controller_treeview_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Controller_treeview.MouseDown
        If e.Button = MouseButtons.Right And Controller_treeview.SelectedNode IsNot Nothing Then
            rightclick_menu.Show(MousePosition)
        End If
    End Sub

    Private Sub connecttodevice_Click(sender As System.Object, e As System.EventArgs) Handles connectdevice_item.Click
        Dim root As TreeNode
        Dim msgAnswer As String

        ' Works whether the user right-clicked a device node or one of its children, because both
        ' lead to the same root.
        If Controller_treeview.SelectedNode.Parent Is Nothing Then
            root = Controller_treeview.SelectedNode
        Else
            root = Controller_treeview.SelectedNode.Parent
        End If

        Dim dataIp As String = Split(root.Text, ">")(0)
        ' "Modbus Address: " is 16 characters long, so Mid from position 17 returns the value. A
        ' child text of "Modbus Address: 5" gives "5".
        Dim addressModbusCn As String = Mid(root.Nodes(3).Text, 17)
        Dim status As String = Connect(Device.ConnectionType.SocketTcp, dataIp, "502", "2000", "", "", addressModbusCn, 8, StopBits.One, Parity.None, Handshake.None)

        Dim vstring As String
        Dim modbusAddress As String
        Dim confStatus, confDevice As String
        Dim statusResponse As List(Of Byte)
        Dim responseAsc As List(Of Byte)
        Dim vrisponse As String
        Dim ritornoContent As List(Of Byte)


        If status = "Connected" Then



            'Lettura versione software
            modbusAddress = Mid(root.Nodes(3).Text, 17)
            msgAnswer = ReadRegister(modbusAddress, 1, 2).ToString()
            responseAsc = ReadRegister(modbusAddress, 1, 2)
            ' Hex does not pad, so bytes 1, 2, &H2A and 0 give "122A0".
            vstring = Hex(responseAsc(0)) + Hex(responseAsc(1)) + Hex(responseAsc(2)) + Hex(responseAsc(3))

            'Lettura configurazione   
            statusResponse = readEprom(modbusAddress, 19, 1)
            ' The byte is converted to its decimal text. 85 maps to "Release", 86 to "Debug" and
            ' any other value to "Errore".
            vrisponse = statusResponse(0)
            If vrisponse = "85" Then
                confDevice = "Release"
                writeStatusBar(confDevice, 3)
            ElseIf vrisponse = "86" Then
                confDevice = "Debug"
                writeStatusBar(confDevice, 3)
            Else
                confDevice = "Errore"
                writeStatusBar(confDevice, 3)
            End If

            'Lettura status device
            responseAsc = ReadRegister(modbusAddress, 0, 1)
            ' The two bytes are joined as decimal text with no separator. Bytes 0 and 255 give
            ' "0255" (Run), 0 and 90 give "090" (Run), and 0 and 101 give "0101" (Stop).
            vrisponse = responseAsc(0).ToString + responseAsc(1).ToString
            If vrisponse = "0255" Or vrisponse = "090" Then
                confStatus = "Run"
                writeStatusBar(confStatus, 4)
            ElseIf vrisponse = "0101" Then
                confStatus = "Stop"
                writeStatusBar(confStatus, 4)
            Else
                confStatus = "Errore"
                writeStatusBar(confStatus, 4)
            End If

            'creo istanza classe Device da utilizzare durante la connessione
            ultimoDeviceCollegato = New Device(Device.ConnectionType.SocketTcp, root.Nodes(3).Text.Split(New Char() {" "c})(2), dataIp, "502", root.Nodes(1).Text.Split(" "c)(1), "", 0, 0, Parity.None, StopBits.None, Handshake.None, root.Text.Split(">")(1))
            confDevice = "Modbus Address: " + modbusAddress
            writeStatusBar(confDevice, 1)

            frmConnect.Address_txt.Text = modbusAddress
            ' The 12 bytes at &H80 are IP (0-3), mask (4-7) and gateway (8-11). Nothing returned
            ' from this or the two reads below ends the handler before the dialog is shown.
            ritornoContent = readEprom(modbusAddress, &H80, 12)
            If ritornoContent Is Nothing Then
                MessageBox.Show("Errore connessione al device", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Each byte is shown as its decimal text, so 192 becomes "192".
            frmConnect.IPAddress_txt1.Text = ritornoContent(0)
            frmConnect.IPAddress_txt2.Text = ritornoContent(1)
            frmConnect.IPAddress_txt3.Text = ritornoContent(2)
            frmConnect.IPAddress_txt4.Text = ritornoContent(3)
            frmConnect.SubnetMask_txt1.Text = ritornoContent(4)
            frmConnect.SubnetMask_txt2.Text = ritornoContent(5)
            frmConnect.SubnetMask_txt3.Text = ritornoContent(6)
            frmConnect.SubnetMask_txt4.Text = ritornoContent(7)
            frmConnect.Gateway_txt1.Text = ritornoContent(8)
            frmConnect.Gateway_txt2.Text = ritornoContent(9)
            frmConnect.Gateway_txt3.Text = ritornoContent(10)
            frmConnect.Gateway_txt4.Text = ritornoContent(11)

            ritornoContent = readEprom(frmConnect.Address_txt.Text, &HB9, 4)
            If ritornoContent Is Nothing Then
                MessageBox.Show("Errore connessione al device", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Four bytes are read as characters and Val takes their leading number, so "2000"
            ' gives 2000.
            stringa = ""
            For i As Integer = 0 To 3
                stringa += Chr(ritornoContent(i))
            Next
            frmConnect.SocketTimeout_txt.Text = Val(stringa)
            ' Seventeen bytes are read but only the first fifteen form the NetBIOS name.
            ritornoContent = readEprom(frmConnect.Address_txt.Text, &H9C, 17)
            If ritornoContent Is Nothing Then
                MessageBox.Show("Errore connessione al device", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            stringa = ""
            For i As Integer = 0 To 14
                stringa += Chr(ritornoContent(i))
            Next
            frmConnect.NetbiosName_txt.Text = stringa


        End If
        ' This step runs whether or not the connection succeeded. After the dialog closes, the
        ' search is sent again to rebuild the tree.
        MessageBox.Show(status)
        writeStatusBar(status, 2)
        writeStatusBar(dataIp, 0)
        frmConnect.ShowDialog()
        search_Click(Me, EventArgs.Empty)

    End Sub

    Private Sub setipaddress_item_Click(sender As System.Object, e As System.EventArgs) Handles setipaddress_item.Click

        Dim root As TreeNode
        If Controller_treeview.SelectedNode.Parent Is Nothing Then
            root = Controller_treeview.SelectedNode
        Else
            root = Controller_treeview.SelectedNode.Parent
        End If




        Dim inputValue As String
        Dim myIP As System.Net.IPAddress = Nothing
        ' The loop repeats until the text parses as an IP address or is empty. InputBox returns ""
        ' on Cancel, which ends the handler without writing.
        Do
            inputValue = InputBox("Insert IP address", root.Text, "192.168.1.100")
            myIP = Nothing

            Dim IsValid As Boolean = System.Net.IPAddress.TryParse(inputValue, myIP)

            If IsValid Then
                Exit Do
            Else
                If inputValue = "" Then
                    Exit Do
                End If
                MessageBox.Show("Insert a correct IP address")
            End If
        Loop


        If inputValue <> "" Then


            Dim address As String = ""
            ' hideConnect reconnects and rebuilds ultimoDeviceCollegato, or clears it when the
            ' connection fails. Reading Id then throws and the handler exits without writing.
            hideConnect(sender, e)
            Try
                address = ultimoDeviceCollegato.Id
            Catch ex As Exception
                Exit Sub
            End Try

            ' An IPv4 entry gives four bytes. They are written at &H80, the same offsets 0-3 that
            ' connecttodevice reads as the IP.
            WriteEprom(address, &H80, myIP.GetAddressBytes)
            Cursor.Current = Cursors.WaitCursor
            Me.Show()
            ' The device must be found again after the address change, so the tree is rebuilt.
            Call updateConnection()
            Cursor.Current = Cursors.Default
            MessageBox.Show("Ora è possibile collegarsi al controller")
        End If

    End Sub
    ''' <summary>
    ''' Connects exactly as connecttodevice does and makes the same three reads, keeping none of
    ''' their results. Its effect is to set or clear ultimoDeviceCollegato and the status text at
    ''' index 2.
    ''' </summary>
    Private Sub hideConnect(sender As Object, e As EventArgs)
        Dim root As TreeNode
        Dim msgAnswer As String

        If Controller_treeview.SelectedNode.Parent Is Nothing Then
            root = Controller_treeview.SelectedNode
        Else
            root = Controller_treeview.SelectedNode.Parent
        End If

        Dim dataIp As String = Split(root.Text, ">")(0)
        Dim addressModbusCn As String = Mid(root.Nodes(3).Text, 17)
        Dim status As String = Connect(Device.ConnectionType.SocketTcp, dataIp, "502", "2000", "", "", addressModbusCn, 8, StopBits.One, Parity.None, Handshake.None)

        If status = "Connected" Then
            Dim modbusAddress As String


            'Lettura versione software
            modbusAddress = Mid(root.Nodes(3).Text, 17)
            msgAnswer = ReadRegister(modbusAddress, 1, 2).ToString()
            msgAnswer = readEprom(modbusAddress, 19, 1).ToString()
            msgAnswer = ReadRegister(modbusAddress, 0, 1).ToString()

            ultimoDeviceCollegato = New Device(Device.ConnectionType.SocketTcp, root.Nodes(3).Text.Split(New Char() {" "c})(2), dataIp, "502", root.Nodes(1).Text.Split(" "c)(1), "", 0, 0, Parity.None, StopBits.None, Handshake.None, root.Text.Split(">")(1))
        Else
            ultimoDeviceCollegato = Nothing
        End If

        writeStatusBar(status, 2)

    End Sub
    Private Sub viewhomepage_item_Click(sender As System.Object, e As System.EventArgs) Handles viewhomepage_item.Click
        Dim root As TreeNode
        If Controller_treeview.SelectedNode.Parent Is Nothing Then
            root = Controller_treeview.SelectedNode
        Else
            root = Controller_treeview.SelectedNode.Parent
        End If

        ' "IP: " is four characters, so Mid from position 5 of child 0 gives the device address.
        ' Process.Start then opens it in the default browser.
        Dim myIP As String = Mid(root.Nodes(0).Text, 5)
        System.Diagnostics.Process.Start("http://" + myIP)
    End Sub

    Private Sub updateConnection()

        ' Sleep runs on the UI thread, so the form does not respond for 5 s; the caller's wait
        ' cursor covers that time. The broadcast below is the same as in search_Click, but there
        ' is no COM branch.
        Thread.Sleep(5000)
        Controller_treeview.Nodes.Clear()
        cont = 0

        If Port_list.Text = "TCP/IP" Then

            Dim searchmaskAddress As IPAddress
            ' An invalid mask is checked with TryParse, as in search_Click.
            If Not IPAddress.TryParse(SearchMask_txt.Text, searchmaskAddress) Then
                MessageBox.Show("Search Mask Not Valide")
                Return
            End If
            Dim endPoint As New IPEndPoint(searchmaskAddress, 30718)
            Dim sendBuf As Byte() = System.Text.Encoding.Default.GetBytes("0001")
            socket.SendTo(sendBuf, sendBuf.Length, SocketFlags.None, endPoint)

        End If


    End Sub


#End Region

End Class
