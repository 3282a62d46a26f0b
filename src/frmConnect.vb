''' <summary>
''' Writes network settings to a device's EEPROM and sets its Modbus address. The NetBIOS button
''' checks all twelve IP, mask and gateway octets before writing anything. It then writes a
''' zero-padded 16-byte name at &amp;H9C, a 4-byte timeout at &amp;HB9 and the 12 octets at
''' &amp;H80, shows a message for five seconds and closes. Every write targets the text of the
''' status bar's second item from character 16 on.
''' </summary>
Public Class frmConnect


    Private Sub frmConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub


    Private Sub NetbiosName_btn_Click(sender As Object, e As EventArgs) Handles NetbiosName_btn.Click
        Dim values As New List(Of Byte)

        ' Every octet is checked before the first write, so that nothing is written if one is out
        ' of range.
        For Each field As String In {"IPAddress_txt", "SubnetMask_txt", "Gateway_txt"}
            For i = 1 To 4
                ' Val returns 0 for empty or non-numeric text, so such a box passes the check as
                ' 0.
                Dim octet As Double = Val(Me.Controls.Find(field & i, True)(0).Text)
                If octet < 0 Or octet > 255 Then
                    MsgBox("IP address, subnet mask and gateway must be included between 0 and 255")
                    Exit Sub
                End If
            Next
        Next

        For i = 1 To 16
            ' Names longer than 16 characters are cut off. "PLC1" gives four character codes
            ' followed by twelve zero bytes.
            If (i <= Len(NetbiosName_txt.Text)) Then
                values.Add(Asc(Mid(NetbiosName_txt.Text, i, 1)))
            Else
                values.Add(CByte(0))
            End If
        Next
        WriteEprom(StatusBarDevice.Items.Item(1).Text.Substring(16), &H9C, values.ToArray)


        values = New List(Of Byte)
        For i = 1 To 4
            ' The timeout is stored as text characters, not as a number: "30" becomes the codes of
            ' '3' and '0' plus two zeros.
            If (i <= Len(SocketTimeout_txt.Text)) Then
                values.Add(Asc(Mid(SocketTimeout_txt.Text, i, 1)))
            Else
                values.Add(CByte(0))
            End If
        Next
        WriteEprom(StatusBarDevice.Items.Item(1).Text.Substring(16), &HB9, values.ToArray)

        ' 12 bytes from &H80 in order IP, mask, gateway.
        values = New List(Of Byte)
        For i = 1 To 4
            Dim temp As TextBox = Me.Controls.Find("IPAddress_txt" & i, True)(0)
            values.Add(Val(temp.Text))
        Next

        'write Subnet Mask
        For i = 1 To 4
            Dim temp As TextBox = Me.Controls.Find("SubnetMask_txt" & i, True)(0)
            values.Add(Val(temp.Text))
        Next

        'write gateway 
        For i = 1 To 4
            Dim temp As TextBox = Me.Controls.Find("Gateway_txt" & i, True)(0)
            values.Add(Val(temp.Text))
        Next

        WriteEprom(StatusBarDevice.Items.Item(1).Text.Substring(16), &H80, values.ToArray)

        frmMessage.Show()
        delay(5000)
        frmMessage.Close()
        Me.Close()
    End Sub


    Sub delay(ByVal millisecondi As Long)
        Dim dataOra As Date = Now

        Dim fine As Date = dataOra.AddMilliseconds(millisecondi)
        ' The wait polls the clock, and DoEvents keeps processing window messages until it ends.
        Do Until Now > fine
            Application.DoEvents() ' To not freeze

            ' Only go from here if the time has come
        Loop
    End Sub

    Private Sub ModbusAddress_btn_Click(sender As Object, e As EventArgs) Handles ModbusAddress_btn.Click
        Dim value As String = Val(Address_txt.Text)

        ' Non-numeric text gives 0, which fails the lower bound.
        If value < 1 Or value > 247 Then
            MsgBox("Address must be included between 1 and 247")
        Else
            WriteRegister(StatusBarDevice.Items.Item(1).Text.Substring(16), &H6, value)
            ' "Modbus Address: " is 16 characters long, so Substring(16) later yields just the
            ' address.
            StatusBarDevice.Items.Item(1).Text = "Modbus Address: " & value
        End If
    End Sub


End Class
