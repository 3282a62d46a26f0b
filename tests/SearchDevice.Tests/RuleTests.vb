''' <summary>The checks that the jobs rest on, through the forms.</summary>
Public Class RuleTests
    <Fact>
    Public Sub InvalidSearchMaskOrTypedIP_GiveTheirMessageAndSendNothing()
        ' A copy of the whole EEPROM, to show at the end that neither bad input wrote anything.
        Dim before = Stub.Eeprom.ToArray()
        Searching(Sub(search)
                      Dim shown As New List(Of String)
                      Dim typed = 0
                      search.Controller_treeview.SelectedNode = search.Controller_treeview.Nodes(0)
                      Answering(Sub(window)
                                    If Message(window) Is Nothing Then
                                        typed += 1
                                        ' The first input box gets text that is not an address,
                                        ' and any later one gets an empty string.
                                        Answer(window, If(typed = 1, "not an address", ""))
                                    Else
                                        shown.Add(Message(window))
                                        window.Close()
                                    End If
                                End Sub,
                                Sub()
                                    search.setipaddress_item.PerformClick()
                                    search.SearchMask_txt.Text = "not a mask"
                                    search.Search_btn.PerformClick()
                                End Sub)
                      Assert.Equal({"Insert a correct IP address", "Search Mask Not Valide"}, shown)
                      ' Searching left nodes in the tree, so an empty tree for one second shows
                      ' that the Search click cleared it and nothing refilled it.
                      Assert.False(WaitFor(Function() search.Controller_treeview.Nodes.Count > 0, 1))
                  End Sub)
        Assert.Equal(before, Stub.Eeprom)
    End Sub

    <Fact>
    Public Sub ModbusAddressOutside1To247_WritesNothing()
        ' Read first, since an earlier test may have changed the address.
        Dim address = Stub.ModbusAddress
        Dim status As String = Nothing
        Dim shown As List(Of String) = Nothing
        Searching(Sub(search) shown = Connecting(search, Sub(connect)
                                                             ' 0 and 248 each sit one step outside the range 1 to
                                                             ' 247.
                                                             For Each value In {"0", "248"}
                                                                 connect.Address_txt.Text = value
                                                                 connect.ModbusAddress_btn.PerformClick()
                                                             Next
                                                             status = connect.StatusBarDevice.Items(1).Text
                                                         End Sub))
        ' Connected comes before any click; each refused value then shows its own message box.
        Assert.Equal({"Connected", "Address must be included between 1 and 247", "Address must be included between 1 and 247"}, shown)
        Assert.Equal(address, Stub.ModbusAddress)
        ' The status bar still shows the old address, so neither refused value reached it.
        Assert.Equal("Modbus Address: " & address, status)
    End Sub
End Class
