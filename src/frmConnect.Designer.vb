<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnect
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StatusBarDevice = New System.Windows.Forms.StatusStrip()
        Me.IPAddressLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ModbusAddress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ConnectedDisconnected = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DebugRelease = New System.Windows.Forms.ToolStripStatusLabel()
        Me.RunStop = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Address_txt = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NetbiosName_txt = New System.Windows.Forms.TextBox()
        Me.ModbusAddress_btn = New System.Windows.Forms.Button()
        Me.NetbiosName_btn = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Gateway_txt4 = New System.Windows.Forms.TextBox()
        Me.Gateway_txt3 = New System.Windows.Forms.TextBox()
        Me.Gateway_txt2 = New System.Windows.Forms.TextBox()
        Me.Gateway_txt1 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.SocketTimeout_txt = New System.Windows.Forms.TextBox()
        Me.SubnetMask_txt4 = New System.Windows.Forms.TextBox()
        Me.SubnetMask_txt3 = New System.Windows.Forms.TextBox()
        Me.SubnetMask_txt2 = New System.Windows.Forms.TextBox()
        Me.SubnetMask_txt1 = New System.Windows.Forms.TextBox()
        Me.IPAddress_txt4 = New System.Windows.Forms.TextBox()
        Me.IPAddress_txt3 = New System.Windows.Forms.TextBox()
        Me.IPAddress_txt2 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.IPAddress_txt1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.StatusBarDevice.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBarDevice
        '
        Me.StatusBarDevice.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IPAddressLabel, Me.ModbusAddress, Me.ConnectedDisconnected, Me.DebugRelease, Me.RunStop})
        Me.StatusBarDevice.Location = New System.Drawing.Point(0, 238)
        Me.StatusBarDevice.Name = "StatusBarDevice"
        Me.StatusBarDevice.Size = New System.Drawing.Size(474, 22)
        Me.StatusBarDevice.TabIndex = 0
        Me.StatusBarDevice.Text = "StatusStrip1"
        '
        'IPAddressLabel
        '
        Me.IPAddressLabel.Margin = New System.Windows.Forms.Padding(0, 3, 20, 2)
        Me.IPAddressLabel.Name = "IPAddressLabel"
        Me.IPAddressLabel.Size = New System.Drawing.Size(120, 17)
        Me.IPAddressLabel.Text = "ToolStripStatusLabel1"
        '
        'ModbusAddress
        '
        Me.ModbusAddress.Margin = New System.Windows.Forms.Padding(0, 3, 20, 2)
        Me.ModbusAddress.Name = "ModbusAddress"
        Me.ModbusAddress.Size = New System.Drawing.Size(120, 17)
        Me.ModbusAddress.Text = "ToolStripStatusLabel1"
        '
        'ConnectedDisconnected
        '
        Me.ConnectedDisconnected.Margin = New System.Windows.Forms.Padding(0, 3, 20, 2)
        Me.ConnectedDisconnected.Name = "ConnectedDisconnected"
        Me.ConnectedDisconnected.Size = New System.Drawing.Size(120, 17)
        Me.ConnectedDisconnected.Text = "ToolStripStatusLabel4"
        '
        'DebugRelease
        '
        Me.DebugRelease.Margin = New System.Windows.Forms.Padding(0, 3, 20, 2)
        Me.DebugRelease.Name = "DebugRelease"
        Me.DebugRelease.Size = New System.Drawing.Size(120, 17)
        Me.DebugRelease.Text = "ToolStripStatusLabel2"
        '
        'RunStop
        '
        Me.RunStop.Margin = New System.Windows.Forms.Padding(0, 3, 20, 2)
        Me.RunStop.Name = "RunStop"
        Me.RunStop.Size = New System.Drawing.Size(120, 15)
        Me.RunStop.Text = "ToolStripStatusLabel3"
        '
        'Address_txt
        '
        Me.Address_txt.Location = New System.Drawing.Point(104, 12)
        Me.Address_txt.Name = "Address_txt"
        Me.Address_txt.Size = New System.Drawing.Size(100, 20)
        Me.Address_txt.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Modbus Address"
        '
        'NetbiosName_txt
        '
        Me.NetbiosName_txt.Location = New System.Drawing.Point(277, 70)
        Me.NetbiosName_txt.Name = "NetbiosName_txt"
        Me.NetbiosName_txt.Size = New System.Drawing.Size(152, 20)
        Me.NetbiosName_txt.TabIndex = 3
        '
        'ModbusAddress_btn
        '
        Me.ModbusAddress_btn.Image = Global.SearchDevice.My.Resources.Resources.pencil
        Me.ModbusAddress_btn.Location = New System.Drawing.Point(238, 11)
        Me.ModbusAddress_btn.Name = "ModbusAddress_btn"
        Me.ModbusAddress_btn.Size = New System.Drawing.Size(46, 23)
        Me.ModbusAddress_btn.TabIndex = 5
        Me.ModbusAddress_btn.UseVisualStyleBackColor = True
        '
        'NetbiosName_btn
        '
        Me.NetbiosName_btn.Image = Global.SearchDevice.My.Resources.Resources.pencil
        Me.NetbiosName_btn.Location = New System.Drawing.Point(333, 165)
        Me.NetbiosName_btn.Name = "NetbiosName_btn"
        Me.NetbiosName_btn.Size = New System.Drawing.Size(46, 23)
        Me.NetbiosName_btn.TabIndex = 6
        Me.NetbiosName_btn.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(65, 172)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(10, 13)
        Me.Label10.TabIndex = 97
        Me.Label10.Text = "."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(181, 172)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(10, 13)
        Me.Label11.TabIndex = 96
        Me.Label11.Text = "."
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(123, 172)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(10, 13)
        Me.Label31.TabIndex = 95
        Me.Label31.Text = "."
        '
        'Gateway_txt4
        '
        Me.Gateway_txt4.Location = New System.Drawing.Point(191, 165)
        Me.Gateway_txt4.Name = "Gateway_txt4"
        Me.Gateway_txt4.Size = New System.Drawing.Size(48, 20)
        Me.Gateway_txt4.TabIndex = 94
        Me.Gateway_txt4.Tag = "eth0"
        '
        'Gateway_txt3
        '
        Me.Gateway_txt3.Location = New System.Drawing.Point(133, 165)
        Me.Gateway_txt3.Name = "Gateway_txt3"
        Me.Gateway_txt3.Size = New System.Drawing.Size(48, 20)
        Me.Gateway_txt3.TabIndex = 93
        Me.Gateway_txt3.Tag = "eth0"
        '
        'Gateway_txt2
        '
        Me.Gateway_txt2.Location = New System.Drawing.Point(75, 165)
        Me.Gateway_txt2.Name = "Gateway_txt2"
        Me.Gateway_txt2.Size = New System.Drawing.Size(48, 20)
        Me.Gateway_txt2.TabIndex = 92
        Me.Gateway_txt2.Tag = "eth0"
        '
        'Gateway_txt1
        '
        Me.Gateway_txt1.Location = New System.Drawing.Point(16, 165)
        Me.Gateway_txt1.Name = "Gateway_txt1"
        Me.Gateway_txt1.Size = New System.Drawing.Size(48, 20)
        Me.Gateway_txt1.TabIndex = 91
        Me.Gateway_txt1.Tag = "eth0"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(12, 149)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(49, 13)
        Me.Label32.TabIndex = 90
        Me.Label32.Text = "Gateway"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(65, 77)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(10, 13)
        Me.Label28.TabIndex = 87
        Me.Label28.Text = "."
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(181, 77)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(10, 13)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "."
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(181, 127)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(10, 13)
        Me.Label26.TabIndex = 85
        Me.Label26.Text = "."
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(123, 127)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(10, 13)
        Me.Label21.TabIndex = 80
        Me.Label21.Text = "."
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(65, 128)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(10, 13)
        Me.Label20.TabIndex = 79
        Me.Label20.Text = "."
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(123, 77)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(10, 13)
        Me.Label19.TabIndex = 78
        Me.Label19.Text = "."
        '
        'SocketTimeout_txt
        '
        Me.SocketTimeout_txt.Location = New System.Drawing.Point(365, 117)
        Me.SocketTimeout_txt.Name = "SocketTimeout_txt"
        Me.SocketTimeout_txt.Size = New System.Drawing.Size(38, 20)
        Me.SocketTimeout_txt.TabIndex = 54
        '
        'SubnetMask_txt4
        '
        Me.SubnetMask_txt4.Location = New System.Drawing.Point(191, 120)
        Me.SubnetMask_txt4.Name = "SubnetMask_txt4"
        Me.SubnetMask_txt4.Size = New System.Drawing.Size(48, 20)
        Me.SubnetMask_txt4.TabIndex = 68
        Me.SubnetMask_txt4.Tag = "eth0"
        '
        'SubnetMask_txt3
        '
        Me.SubnetMask_txt3.Location = New System.Drawing.Point(133, 120)
        Me.SubnetMask_txt3.Name = "SubnetMask_txt3"
        Me.SubnetMask_txt3.Size = New System.Drawing.Size(48, 20)
        Me.SubnetMask_txt3.TabIndex = 67
        Me.SubnetMask_txt3.Tag = "eth0"
        '
        'SubnetMask_txt2
        '
        Me.SubnetMask_txt2.Location = New System.Drawing.Point(75, 120)
        Me.SubnetMask_txt2.Name = "SubnetMask_txt2"
        Me.SubnetMask_txt2.Size = New System.Drawing.Size(48, 20)
        Me.SubnetMask_txt2.TabIndex = 66
        Me.SubnetMask_txt2.Tag = "eth0"
        '
        'SubnetMask_txt1
        '
        Me.SubnetMask_txt1.Location = New System.Drawing.Point(16, 120)
        Me.SubnetMask_txt1.Name = "SubnetMask_txt1"
        Me.SubnetMask_txt1.Size = New System.Drawing.Size(48, 20)
        Me.SubnetMask_txt1.TabIndex = 65
        Me.SubnetMask_txt1.Tag = "eth0"
        '
        'IPAddress_txt4
        '
        Me.IPAddress_txt4.Location = New System.Drawing.Point(191, 70)
        Me.IPAddress_txt4.Name = "IPAddress_txt4"
        Me.IPAddress_txt4.Size = New System.Drawing.Size(48, 20)
        Me.IPAddress_txt4.TabIndex = 64
        Me.IPAddress_txt4.Tag = "eth0"
        '
        'IPAddress_txt3
        '
        Me.IPAddress_txt3.Location = New System.Drawing.Point(133, 70)
        Me.IPAddress_txt3.Name = "IPAddress_txt3"
        Me.IPAddress_txt3.Size = New System.Drawing.Size(48, 20)
        Me.IPAddress_txt3.TabIndex = 63
        Me.IPAddress_txt3.Tag = "eth0"
        '
        'IPAddress_txt2
        '
        Me.IPAddress_txt2.Location = New System.Drawing.Point(75, 70)
        Me.IPAddress_txt2.Name = "IPAddress_txt2"
        Me.IPAddress_txt2.Size = New System.Drawing.Size(48, 20)
        Me.IPAddress_txt2.TabIndex = 62
        Me.IPAddress_txt2.Tag = "eth0"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(274, 123)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(82, 13)
        Me.Label18.TabIndex = 61
        Me.Label18.Text = "Socket Timeout"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 104)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 13)
        Me.Label17.TabIndex = 60
        Me.Label17.Text = "Subnet Mask"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(274, 54)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(75, 13)
        Me.Label14.TabIndex = 57
        Me.Label14.Text = "NetBios Name"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(406, 123)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(23, 13)
        Me.Label13.TabIndex = 55
        Me.Label13.Text = "min"
        '
        'IPAddress_txt1
        '
        Me.IPAddress_txt1.Location = New System.Drawing.Point(16, 70)
        Me.IPAddress_txt1.Name = "IPAddress_txt1"
        Me.IPAddress_txt1.Size = New System.Drawing.Size(48, 20)
        Me.IPAddress_txt1.TabIndex = 53
        Me.IPAddress_txt1.Tag = "eth0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 54)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 52
        Me.Label12.Text = "IP Address"
        '
        'frmConnect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 260)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Gateway_txt4)
        Me.Controls.Add(Me.Gateway_txt3)
        Me.Controls.Add(Me.Gateway_txt2)
        Me.Controls.Add(Me.Gateway_txt1)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.SocketTimeout_txt)
        Me.Controls.Add(Me.SubnetMask_txt4)
        Me.Controls.Add(Me.SubnetMask_txt3)
        Me.Controls.Add(Me.SubnetMask_txt2)
        Me.Controls.Add(Me.SubnetMask_txt1)
        Me.Controls.Add(Me.IPAddress_txt4)
        Me.Controls.Add(Me.IPAddress_txt3)
        Me.Controls.Add(Me.IPAddress_txt2)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.IPAddress_txt1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.NetbiosName_btn)
        Me.Controls.Add(Me.ModbusAddress_btn)
        Me.Controls.Add(Me.NetbiosName_txt)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Address_txt)
        Me.Controls.Add(Me.StatusBarDevice)
        Me.Name = "frmConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Device Connected"
        Me.StatusBarDevice.ResumeLayout(False)
        Me.StatusBarDevice.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusBarDevice As System.Windows.Forms.StatusStrip
    Friend WithEvents IPAddressLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConnectedDisconnected As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DebugRelease As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RunStop As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Address_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NetbiosName_txt As System.Windows.Forms.TextBox
    Friend WithEvents ModbusAddress_btn As System.Windows.Forms.Button
    Friend WithEvents NetbiosName_btn As System.Windows.Forms.Button
    Friend WithEvents ModbusAddress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Gateway_txt4 As System.Windows.Forms.TextBox
    Friend WithEvents Gateway_txt3 As System.Windows.Forms.TextBox
    Friend WithEvents Gateway_txt2 As System.Windows.Forms.TextBox
    Friend WithEvents Gateway_txt1 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents SocketTimeout_txt As System.Windows.Forms.TextBox
    Friend WithEvents SubnetMask_txt4 As System.Windows.Forms.TextBox
    Friend WithEvents SubnetMask_txt3 As System.Windows.Forms.TextBox
    Friend WithEvents SubnetMask_txt2 As System.Windows.Forms.TextBox
    Friend WithEvents SubnetMask_txt1 As System.Windows.Forms.TextBox
    Friend WithEvents IPAddress_txt4 As System.Windows.Forms.TextBox
    Friend WithEvents IPAddress_txt3 As System.Windows.Forms.TextBox
    Friend WithEvents IPAddress_txt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents IPAddress_txt1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label

End Class
