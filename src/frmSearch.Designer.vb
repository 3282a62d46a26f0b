<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.rightclick_menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.connectdevice_item = New System.Windows.Forms.ToolStripMenuItem()
        Me.viewhomepage_item = New System.Windows.Forms.ToolStripMenuItem()
        Me.setipaddress_item = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bind_panel = New System.Windows.Forms.Panel()
        Me.Bind_btn = New System.Windows.Forms.Button()
        Me.Bind_list = New System.Windows.Forms.TreeView()
        Me.panel_tcp = New System.Windows.Forms.Panel()
        Me.SearchMask_txt = New System.Windows.Forms.TextBox()
        Me.IPaddress_txt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GetLocalIp_btn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Search_btn = New System.Windows.Forms.Button()
        Me.Return_btn = New System.Windows.Forms.Button()
        Me.Controller_treeview = New System.Windows.Forms.TreeView()
        Me.Timeout_txt = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Port_list = New System.Windows.Forms.ComboBox()
        Me.rightclick_menu.SuspendLayout()
        Me.Bind_panel.SuspendLayout()
        Me.panel_tcp.SuspendLayout()
        Me.SuspendLayout()
        '
        'rightclick_menu
        '
        Me.rightclick_menu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.rightclick_menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.connectdevice_item, Me.viewhomepage_item, Me.setipaddress_item})
        Me.rightclick_menu.Name = "rightclick_menu"
        Me.rightclick_menu.Size = New System.Drawing.Size(179, 92)
        '
        'connectdevice_item
        '
        Me.connectdevice_item.Name = "connectdevice_item"
        Me.connectdevice_item.Size = New System.Drawing.Size(178, 22)
        Me.connectdevice_item.Text = "Connect/Set Device"
        '
        'viewhomepage_item
        '
        Me.viewhomepage_item.Name = "viewhomepage_item"
        Me.viewhomepage_item.Size = New System.Drawing.Size(178, 22)
        Me.viewhomepage_item.Text = "View HomePage"
        '
        'setipaddress_item
        '
        Me.setipaddress_item.Name = "setipaddress_item"
        Me.setipaddress_item.Size = New System.Drawing.Size(178, 22)
        Me.setipaddress_item.Text = "Set IP address"
        '
        'Bind_panel
        '
        Me.Bind_panel.Controls.Add(Me.Bind_btn)
        Me.Bind_panel.Controls.Add(Me.Bind_list)
        Me.Bind_panel.Location = New System.Drawing.Point(268, 32)
        Me.Bind_panel.Name = "Bind_panel"
        Me.Bind_panel.Size = New System.Drawing.Size(265, 302)
        Me.Bind_panel.TabIndex = 13
        '
        'Bind_btn
        '
        Me.Bind_btn.Location = New System.Drawing.Point(3, 5)
        Me.Bind_btn.Name = "Bind_btn"
        Me.Bind_btn.Size = New System.Drawing.Size(87, 23)
        Me.Bind_btn.TabIndex = 5
        Me.Bind_btn.Text = "Bind"
        Me.Bind_btn.UseVisualStyleBackColor = True
        '
        'Bind_list
        '
        Me.Bind_list.Location = New System.Drawing.Point(3, 46)
        Me.Bind_list.Name = "Bind_list"
        Me.Bind_list.Size = New System.Drawing.Size(231, 230)
        Me.Bind_list.TabIndex = 4
        '
        'panel_tcp
        '
        Me.panel_tcp.Controls.Add(Me.SearchMask_txt)
        Me.panel_tcp.Controls.Add(Me.IPaddress_txt)
        Me.panel_tcp.Controls.Add(Me.Label3)
        Me.panel_tcp.Controls.Add(Me.GetLocalIp_btn)
        Me.panel_tcp.Location = New System.Drawing.Point(31, 125)
        Me.panel_tcp.Name = "panel_tcp"
        Me.panel_tcp.Size = New System.Drawing.Size(200, 209)
        Me.panel_tcp.TabIndex = 20
        '
        'SearchMask_txt
        '
        Me.SearchMask_txt.Location = New System.Drawing.Point(91, 46)
        Me.SearchMask_txt.Name = "SearchMask_txt"
        Me.SearchMask_txt.Size = New System.Drawing.Size(100, 20)
        Me.SearchMask_txt.TabIndex = 8
        Me.SearchMask_txt.Text = "192.168.1.255"
        '
        'IPaddress_txt
        '
        Me.IPaddress_txt.Location = New System.Drawing.Point(91, 18)
        Me.IPaddress_txt.Name = "IPaddress_txt"
        Me.IPaddress_txt.Size = New System.Drawing.Size(100, 20)
        Me.IPaddress_txt.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Search Mask"
        '
        'GetLocalIp_btn
        '
        Me.GetLocalIp_btn.Location = New System.Drawing.Point(9, 16)
        Me.GetLocalIp_btn.Name = "GetLocalIp_btn"
        Me.GetLocalIp_btn.Size = New System.Drawing.Size(75, 23)
        Me.GetLocalIp_btn.TabIndex = 5
        Me.GetLocalIp_btn.Text = "Get local IP"
        Me.GetLocalIp_btn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Port"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(140, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Timeout"
        '
        'Search_btn
        '
        Me.Search_btn.Location = New System.Drawing.Point(268, 37)
        Me.Search_btn.Name = "Search_btn"
        Me.Search_btn.Size = New System.Drawing.Size(75, 23)
        Me.Search_btn.TabIndex = 23
        Me.Search_btn.Text = "Search"
        Me.Search_btn.UseVisualStyleBackColor = True
        '
        'Return_btn
        '
        Me.Return_btn.Location = New System.Drawing.Point(445, 37)
        Me.Return_btn.Name = "Return_btn"
        Me.Return_btn.Size = New System.Drawing.Size(75, 23)
        Me.Return_btn.TabIndex = 24
        Me.Return_btn.Text = "Return"
        Me.Return_btn.UseVisualStyleBackColor = True
        '
        'Controller_treeview
        '
        Me.Controller_treeview.Location = New System.Drawing.Point(268, 88)
        Me.Controller_treeview.Name = "Controller_treeview"
        Me.Controller_treeview.Size = New System.Drawing.Size(252, 246)
        Me.Controller_treeview.TabIndex = 25
        '
        'Timeout_txt
        '
        Me.Timeout_txt.Location = New System.Drawing.Point(143, 72)
        Me.Timeout_txt.Name = "Timeout_txt"
        Me.Timeout_txt.Size = New System.Drawing.Size(34, 20)
        Me.Timeout_txt.TabIndex = 26
        Me.Timeout_txt.Text = "1000"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(183, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "mSec"
        '
        'Port_list
        '
        Me.Port_list.FormattingEnabled = True
        Me.Port_list.Items.AddRange(New Object() {"TCP/IP"})
        Me.Port_list.Location = New System.Drawing.Point(31, 72)
        Me.Port_list.Name = "Port_list"
        Me.Port_list.Size = New System.Drawing.Size(84, 21)
        Me.Port_list.TabIndex = 28
        Me.Port_list.Text = "TCP/IP"
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(566, 369)
        Me.Controls.Add(Me.Port_list)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Timeout_txt)
        Me.Controls.Add(Me.Bind_panel)
        Me.Controls.Add(Me.Controller_treeview)
        Me.Controls.Add(Me.Return_btn)
        Me.Controls.Add(Me.Search_btn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.panel_tcp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search"
        Me.rightclick_menu.ResumeLayout(False)
        Me.Bind_panel.ResumeLayout(False)
        Me.panel_tcp.ResumeLayout(False)
        Me.panel_tcp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rightclick_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents connectdevice_item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents viewhomepage_item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents setipaddress_item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bind_panel As System.Windows.Forms.Panel
    Friend WithEvents panel_tcp As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Bind_btn As System.Windows.Forms.Button
    Friend WithEvents Bind_list As System.Windows.Forms.TreeView
    Friend WithEvents Search_btn As System.Windows.Forms.Button
    Friend WithEvents Return_btn As System.Windows.Forms.Button
    Friend WithEvents Controller_treeview As System.Windows.Forms.TreeView
    Friend WithEvents SearchMask_txt As System.Windows.Forms.TextBox
    Friend WithEvents IPaddress_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GetLocalIp_btn As System.Windows.Forms.Button
    Friend WithEvents Timeout_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Port_list As System.Windows.Forms.ComboBox

End Class
