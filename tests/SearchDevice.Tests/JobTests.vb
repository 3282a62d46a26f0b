''' <summary>One test a job, through the forms as the program joins them, against the stand-in.</summary>
Public Class JobTests
    <Fact>
    Public Sub Start_ListsThisMachinesIPv4AddressToBind()
        Dim bindList As New List(Of String)
        ' The entry point runs inside Answering, whose timer hands the frmSearch it opens to this
        ' callback, which records Bind_list and closes the window.
        OnUi(Sub() Answering(Sub(window)
                                 bindList.AddRange(From node As TreeNode In DirectCast(window, frmSearch).Bind_list.Nodes Select node.Text)
                                 window.Close()
                             End Sub,
                             Sub() GetType(frmSearch).Assembly.EntryPoint.Invoke(Nothing, Nothing)))
        Assert.Equal({"127.0.0.1"}, bindList)
    End Sub

    <Fact>
    Public Sub BindThenSearch_ShowsTheReplyInTheTree()
        Searching(Sub(search)
                      ' Searching already waited for this node; its text joins the bound address
                      ' and the header from bytes 0-6 of the stub's UDP reply.
                      Dim root = search.Controller_treeview.Nodes(0)
                      Assert.Equal("127.0.0.1>" & Stub.Header, root.Text)
                      ' IP and mask come from reply bytes 14-21, which the stub copies from EEPROM
                      ' &H80 to &H87, so they are compared with the stored bytes.
                      Assert.Equal({"IP: " & String.Join(".", Stored(&H80, 4)), "MAC: 00-1A-C8-F1-9E-B7", "Mask: " & String.Join(".", Stored(&H84, 4)),
                                    "Modbus Address: " & Stub.ModbusAddress, "Init: 1"}, From node As TreeNode In root.Nodes Select node.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub GetLocalIP_FillsTheTextBox()
        OnUi(Sub()
                 Dim search As New frmSearch()
                 search.Show()
                 search.GetLocalIp_btn.PerformClick()
                 search.Close()
                 Assert.Equal("127.0.0.1", search.IPaddress_txt.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub Return_ShowsBindAgainAndFreesPort5150()
        Searching(Sub(search)
                      search.Return_btn.PerformClick()
                      Assert.True(search.Bind_panel.Visible)
                      ' Binding a new UdpClient to 5150 throws if the Search window still holds
                      ' that port, so this fails unless Return released it.
                      Using New UdpClient(New IPEndPoint(IPAddress.Loopback, 5150))
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub ConnectSetDevice_FillsFrmConnectFromTheDevice()
        Call New Byte() {127, 0, 0, 1, 255, 255, 255, 0, 127, 0, 0, 254}.CopyTo(Stub.Eeprom, &H80)
        ' Ten zero bytes after the 7-character name clear the rest of any older name up to &HAC.
        Encoding.ASCII.GetBytes("BENCH-7" & New String(ChrW(0), 10)).CopyTo(Stub.Eeprom, &H9C)
        ' Overwrites the first four bytes at &HB9, where the stub's constructor wrote 30.
        Encoding.ASCII.GetBytes("1234").CopyTo(Stub.Eeprom, &HB9)
        Dim fields, status As String()
        Dim pencils As Drawing.Image()
        Searching(Sub(search)
                      Dim shown = Connecting(search, Sub(connect)
                                                         ' Two From clauses put the name outermost, giving
                                                         ' IPAddress_txt1-4, then SubnetMask_txt1-4, then
                                                         ' Gateway_txt1-4.
                                                         fields = (From name In {"IPAddress_txt", "SubnetMask_txt", "Gateway_txt"}, i In {1, 2, 3, 4}
                                                                   Select connect.Controls.Find(name & i, True)(0).Text).
                                                                   Concat({connect.SocketTimeout_txt.Text, connect.NetbiosName_txt.Text.TrimEnd(ChrW(0))}).ToArray()
                                                         status = (From item As ToolStripItem In connect.StatusBarDevice.Items Select item.Text).ToArray()
                                                         pencils = {connect.ModbusAddress_btn.Image, connect.NetbiosName_btn.Image}
                                                     End Sub)
                      Assert.Equal({"Connected"}, shown)
                  End Sub)
        Assert.Equal({"127", "0", "0", "1", "255", "255", "255", "0", "127", "0", "0", "254", "1234", "BENCH-7"}, fields)
        Assert.Equal({"127.0.0.1", "Modbus Address: " & Stub.ModbusAddress, "Connected", "Release", "Run"}, status)
        Assert.All(pencils, Sub(image) Assert.Equal(New Drawing.Size(16, 16), image.Size))
    End Sub

    <Fact>
    Public Sub SetIPAddress_WritesItAt80AndSearchesAgain()
        Searching(Sub(search)
                      Dim shown As New List(Of String)
                      search.Controller_treeview.SelectedNode = search.Controller_treeview.Nodes(0)
                      Answering(Sub(window)
                                    ' An input box has no msgbox_text field, so Message gives
                                    ' Nothing and the callback types the new address into it.
                                    If Message(window) Is Nothing Then
                                        Answer(window, "127.0.0.9")
                                    Else
                                        shown.Add(Message(window))
                                        window.Close()
                                    End If
                                End Sub, Sub() search.setipaddress_item.PerformClick())
                      Assert.Equal({"Ora è possibile collegarsi al controller"}, shown)
                      ' The new address lands at &H80, which the stub then sends as IP in its next
                      ' search reply.
                      Assert.Equal({127, 0, 0, 9}, Stored(&H80, 4))
                      ' Waits until the search that follows the write shows one device with the
                      ' new IP.
                      Assert.True(WaitFor(Function() search.Controller_treeview.Nodes.Count = 1 AndAlso search.Controller_treeview.Nodes(0).Nodes(0).Text = "IP: 127.0.0.9"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub ViewHomePage_StartsTheDevicesAddress()
        ' Mono's shell execute does not reach xdg-open on this machine: it runs the name as a
        ' command found on PATH, so the stand-in that records its start is made under that name.
        Dim address = "http://" & String.Join(".", Stored(&H80, 4))
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(folder, "http:"))
        Dim started = Path.Combine(folder, "started")
        File.WriteAllText(Path.Combine(folder, address), "#!/bin/sh" & vbLf & "echo ""$0"" > " & started & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(folder, address)).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Searching(Sub(search)
                      search.Controller_treeview.SelectedNode = search.Controller_treeview.Nodes(0)
                      search.viewhomepage_item.PerformClick()
                      ' Waiting for the trailing line feed lets echo finish before the file is
                      ' read.
                      Assert.True(WaitFor(Function() File.Exists(started) AndAlso File.ReadAllText(started).EndsWith(vbLf)))
                  End Sub)
        ' A recorded $0 ending in the address shows the click started exactly that name.
        Assert.EndsWith(address, File.ReadAllText(started).Trim())
    End Sub

    <Fact>
    Public Sub FrmConnect_WritesTheModbusAddress()
        Dim status As String = Nothing
        Searching(Sub(search) Connecting(search, Sub(connect)
                                                     connect.Address_txt.Text = "7"
                                                     connect.ModbusAddress_btn.PerformClick()
                                                     status = connect.StatusBarDevice.Items(1).Text
                                                 End Sub))
        ' The stub takes a write to holding register 6 as its unit address, keeping the low byte;
        ' later tests read Stub.ModbusAddress, since this test leaves it at 7.
        Assert.Equal(7, Stub.ModbusAddress)
        Assert.Equal("Modbus Address: 7", status)
    End Sub

    <Fact>
    Public Sub FrmConnect_WritesNameTimeoutAndAddresses()
        Dim closed As Boolean
        Dim shown As List(Of String) = Nothing
        ' Copies the EEPROM so that the first, refused save can be shown to change nothing.
        Dim before = Stub.Eeprom.ToArray()
        Dim afterOctet256 As Byte() = Nothing
        Searching(Sub(search) shown = Connecting(search, Sub(connect)
                                                             connect.NetbiosName_txt.Text = "NEWNAME"
                                                             connect.SocketTimeout_txt.Text = "45"
                                                             ' The last gateway octet, 256, is out of range.
                                                             Dim values = "127.0.0.1.255.255.0.0.127.0.0.256".Split("."c)
                                                             For i = 0 To 11
                                                                 ' i \ 4 picks the group and i Mod 4 + 1 the octet: i
                                                                 ' = 9 gives Gateway_txt2.
                                                                 connect.Controls.Find({"IPAddress_txt", "SubnetMask_txt", "Gateway_txt"}(i \ 4) & (i Mod 4 + 1), True)(0).Text = values(i)
                                                             Next
                                                             connect.NetbiosName_btn.PerformClick()
                                                             afterOctet256 = Stub.Eeprom.ToArray()
                                                             ' With 254 every octet is valid, so the second click
                                                             ' writes all fields, shows frmMessage and closes the
                                                             ' form.
                                                             connect.Gateway_txt4.Text = "254"
                                                             connect.NetbiosName_btn.PerformClick()
                                                             closed = Not connect.Visible
                                                         End Sub))
        Assert.Equal({"Connected", "IP address, subnet mask and gateway must be included between 0 and 255", "frmMessage"}, shown)
        Assert.Equal(before, afterOctet256)
        Assert.True(closed)
        ' NEWNAME and nine zero bytes fill the 16 bytes from &H9C.
        Assert.Equal(Encoding.ASCII.GetBytes("NEWNAME").Concat(New Byte(8) {}), Stored(&H9C, 16))
        ' 45 is stored as ASCII 52 and 53, followed by two zeros.
        Assert.Equal({52, 53, 0, 0}, Stored(&HB9, 4))
        Assert.Equal({127, 0, 0, 1, 255, 255, 0, 0, 127, 0, 0, 254}, Stored(&H80, 12))
    End Sub
End Class
