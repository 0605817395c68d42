<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTAdminXXL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XTAdminXXL))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelOS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.BUTTON_EXIT = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_ABOUT = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_SETIP = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_TELNET = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_BROWSER = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_CONNECT = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_SERIAL = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_VCOM = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_UPDATE = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_PLACE = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_HELP = New System.Windows.Forms.ToolStripButton()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.XTConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.BUTTON_SCAN = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BUTTON_POLL = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_REFRESH = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_IPV4 = New System.Windows.Forms.ToolStripButton()
        Me.BUTTON_IPV6 = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.ImageList24 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStrip1.SuspendLayout
        Me.StatusStrip1.SuspendLayout
        Me.ToolStrip1.SuspendLayout
        Me.ContextMenuStrip2.SuspendLayout
        Me.ToolStrip2.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.SuspendLayout
        '
        'Timer1
        '
        Me.Timer1.Enabled = true
        Me.Timer1.Interval = 5000
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(113, 22)
        Me.ToolStripMenuItem1.Tag = "SETIP"
        Me.ToolStripMenuItem1.Text = "Set IP"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(113, 22)
        Me.ToolStripMenuItem2.Tag = "BROWSER"
        Me.ToolStripMenuItem2.Text = "Browser"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(113, 22)
        Me.ToolStripMenuItem3.Tag = "TELNET"
        Me.ToolStripMenuItem3.Text = "Telnet"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(114, 70)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 36)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 36)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 36)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.LabelOS})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 495)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(710, 22)
        Me.StatusStrip1.TabIndex = 15
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(96, 17)
        Me.ToolStripStatusLabel1.Text = "Operating system:"
        '
        'LabelOS
        '
        Me.LabelOS.Name = "LabelOS"
        Me.LabelOS.Size = New System.Drawing.Size(53, 17)
        Me.LabelOS.Text = " unknown"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BUTTON_EXIT, Me.BUTTON_ABOUT, Me.ToolStripSeparator2, Me.BUTTON_SETIP, Me.BUTTON_TELNET, Me.BUTTON_BROWSER, Me.ToolStripSeparator4, Me.BUTTON_CONNECT, Me.BUTTON_SERIAL, Me.BUTTON_VCOM, Me.BUTTON_UPDATE, Me.ToolStripSeparator5, Me.BUTTON_PLACE, Me.BUTTON_HELP})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(10, 0, 5, 0)
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(710, 36)
        Me.ToolStrip1.TabIndex = 22
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'BUTTON_EXIT
        '
        Me.BUTTON_EXIT.Image = CType(resources.GetObject("BUTTON_EXIT.Image"),System.Drawing.Image)
        Me.BUTTON_EXIT.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_EXIT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_EXIT.Name = "BUTTON_EXIT"
        Me.BUTTON_EXIT.Size = New System.Drawing.Size(29, 33)
        Me.BUTTON_EXIT.Text = "&Exit"
        Me.BUTTON_EXIT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_EXIT.ToolTipText = "Exit"
        '
        'BUTTON_ABOUT
        '
        Me.BUTTON_ABOUT.Image = CType(resources.GetObject("BUTTON_ABOUT.Image"),System.Drawing.Image)
        Me.BUTTON_ABOUT.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_ABOUT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_ABOUT.Name = "BUTTON_ABOUT"
        Me.BUTTON_ABOUT.Size = New System.Drawing.Size(40, 33)
        Me.BUTTON_ABOUT.Text = "&About"
        Me.BUTTON_ABOUT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_ABOUT.ToolTipText = "About"
        '
        'BUTTON_SETIP
        '
        Me.BUTTON_SETIP.Image = CType(resources.GetObject("BUTTON_SETIP.Image"),System.Drawing.Image)
        Me.BUTTON_SETIP.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_SETIP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_SETIP.Name = "BUTTON_SETIP"
        Me.BUTTON_SETIP.Size = New System.Drawing.Size(37, 33)
        Me.BUTTON_SETIP.Text = "&SetIP"
        Me.BUTTON_SETIP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BUTTON_TELNET
        '
        Me.BUTTON_TELNET.Image = CType(resources.GetObject("BUTTON_TELNET.Image"),System.Drawing.Image)
        Me.BUTTON_TELNET.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_TELNET.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_TELNET.Name = "BUTTON_TELNET"
        Me.BUTTON_TELNET.Size = New System.Drawing.Size(41, 33)
        Me.BUTTON_TELNET.Text = "&Telnet"
        Me.BUTTON_TELNET.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_TELNET.ToolTipText = "Telnet"
        '
        'BUTTON_BROWSER
        '
        Me.BUTTON_BROWSER.Image = CType(resources.GetObject("BUTTON_BROWSER.Image"),System.Drawing.Image)
        Me.BUTTON_BROWSER.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_BROWSER.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_BROWSER.Name = "BUTTON_BROWSER"
        Me.BUTTON_BROWSER.Size = New System.Drawing.Size(50, 33)
        Me.BUTTON_BROWSER.Text = "&Browser"
        Me.BUTTON_BROWSER.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_BROWSER.ToolTipText = "Browser"
        '
        'BUTTON_CONNECT
        '
        Me.BUTTON_CONNECT.Image = CType(resources.GetObject("BUTTON_CONNECT.Image"),System.Drawing.Image)
        Me.BUTTON_CONNECT.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_CONNECT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_CONNECT.Name = "BUTTON_CONNECT"
        Me.BUTTON_CONNECT.Size = New System.Drawing.Size(63, 33)
        Me.BUTTON_CONNECT.Text = "XT&Connect"
        Me.BUTTON_CONNECT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_CONNECT.ToolTipText = "Network tool"
        '
        'BUTTON_SERIAL
        '
        Me.BUTTON_SERIAL.Image = CType(resources.GetObject("BUTTON_SERIAL.Image"),System.Drawing.Image)
        Me.BUTTON_SERIAL.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_SERIAL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_SERIAL.Name = "BUTTON_SERIAL"
        Me.BUTTON_SERIAL.Size = New System.Drawing.Size(49, 33)
        Me.BUTTON_SERIAL.Text = "XT&Serial"
        Me.BUTTON_SERIAL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_SERIAL.ToolTipText = "Serial tool"
        '
        'BUTTON_VCOM
        '
        Me.BUTTON_VCOM.Image = CType(resources.GetObject("BUTTON_VCOM.Image"),System.Drawing.Image)
        Me.BUTTON_VCOM.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_VCOM.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_VCOM.Name = "BUTTON_VCOM"
        Me.BUTTON_VCOM.Size = New System.Drawing.Size(62, 33)
        Me.BUTTON_VCOM.Text = "&VirtualCom"
        Me.BUTTON_VCOM.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_VCOM.ToolTipText = "Virtual com tool"
        Me.BUTTON_VCOM.Visible = false
        '
        'BUTTON_UPDATE
        '
        Me.BUTTON_UPDATE.Image = CType(resources.GetObject("BUTTON_UPDATE.Image"),System.Drawing.Image)
        Me.BUTTON_UPDATE.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_UPDATE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_UPDATE.Name = "BUTTON_UPDATE"
        Me.BUTTON_UPDATE.Size = New System.Drawing.Size(46, 33)
        Me.BUTTON_UPDATE.Text = "&Update"
        Me.BUTTON_UPDATE.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_UPDATE.ToolTipText = "Update"
        '
        'BUTTON_PLACE
        '
        Me.BUTTON_PLACE.Image = CType(resources.GetObject("BUTTON_PLACE.Image"),System.Drawing.Image)
        Me.BUTTON_PLACE.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_PLACE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_PLACE.Name = "BUTTON_PLACE"
        Me.BUTTON_PLACE.Size = New System.Drawing.Size(36, 33)
        Me.BUTTON_PLACE.Text = "&Place"
        Me.BUTTON_PLACE.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_PLACE.ToolTipText = "Place forms"
        '
        'BUTTON_HELP
        '
        Me.BUTTON_HELP.Image = CType(resources.GetObject("BUTTON_HELP.Image"),System.Drawing.Image)
        Me.BUTTON_HELP.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_HELP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_HELP.Name = "BUTTON_HELP"
        Me.BUTTON_HELP.Size = New System.Drawing.Size(32, 33)
        Me.BUTTON_HELP.Text = "&Help"
        Me.BUTTON_HELP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_HELP.ToolTipText = "Help"
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList2
        Me.TreeView1.ItemHeight = 32
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.ShowNodeToolTips = true
        Me.TreeView1.Size = New System.Drawing.Size(258, 417)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "SYSTEM")
        Me.ImageList2.Images.SetKeyName(1, "IP")
        Me.ImageList2.Images.SetKeyName(2, "UNKNOWN")
        Me.ImageList2.Images.SetKeyName(3, "ANDERE")
        Me.ImageList2.Images.SetKeyName(4, "COMPOINT-AS")
        Me.ImageList2.Images.SetKeyName(5, "COMPOINT-LIB")
        Me.ImageList2.Images.SetKeyName(6, "COMPOINT-XXL")
        Me.ImageList2.Images.SetKeyName(7, "COMPOINT-XXR")
        Me.ImageList2.Images.SetKeyName(8, "XT-PICO")
        Me.ImageList2.Images.SetKeyName(9, "XT-SOC")
        Me.ImageList2.Images.SetKeyName(10, "XT-OEM")
        Me.ImageList2.Images.SetKeyName(11, "CONLINE-USB")
        Me.ImageList2.Images.SetKeyName(12, "CONLINE-V24")
        Me.ImageList2.Images.SetKeyName(13, "XT-MINI-V")
        Me.ImageList2.Images.SetKeyName(14, "XT-MINI-C")
        Me.ImageList2.Images.SetKeyName(15, "DIN-RAIL")
        Me.ImageList2.Images.SetKeyName(16, "EVA-KIT")
        Me.ImageList2.Images.SetKeyName(17, "COM")
        Me.ImageList2.Images.SetKeyName(18, "NIC")
        Me.ImageList2.Images.SetKeyName(19, "PRINTER")
        Me.ImageList2.Images.SetKeyName(20, "CARD")
        Me.ImageList2.Images.SetKeyName(21, "CHIP")
        Me.ImageList2.Images.SetKeyName(22, "BOARD")
        Me.ImageList2.Images.SetKeyName(23, "DINRAIL")
        Me.ImageList2.Images.SetKeyName(24, "RAILPORT")
        Me.ImageList2.Images.SetKeyName(25, "POWERSWITCH")
        Me.ImageList2.Images.SetKeyName(26, "SOCKETSWITCH")
        Me.ImageList2.Images.SetKeyName(27, "MINIC")
        Me.ImageList2.Images.SetKeyName(28, "FEMTO")
        Me.ImageList2.Images.SetKeyName(29, "XT-NANO")
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XTConnectToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(131, 26)
        '
        'XTConnectToolStripMenuItem
        '
        Me.XTConnectToolStripMenuItem.Name = "XTConnectToolStripMenuItem"
        Me.XTConnectToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.XTConnectToolStripMenuItem.Tag = "CONNECT"
        Me.XTConnectToolStripMenuItem.Text = "XT-Connect"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BUTTON_SCAN, Me.ToolStripSeparator1, Me.BUTTON_POLL, Me.BUTTON_REFRESH, Me.BUTTON_IPV4, Me.BUTTON_IPV6})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 417)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Padding = New System.Windows.Forms.Padding(10, 3, 5, 3)
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(258, 42)
        Me.ToolStrip2.TabIndex = 26
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'BUTTON_SCAN
        '
        Me.BUTTON_SCAN.Image = CType(resources.GetObject("BUTTON_SCAN.Image"),System.Drawing.Image)
        Me.BUTTON_SCAN.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_SCAN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_SCAN.Name = "BUTTON_SCAN"
        Me.BUTTON_SCAN.Size = New System.Drawing.Size(34, 33)
        Me.BUTTON_SCAN.Text = "Sca&n"
        Me.BUTTON_SCAN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_SCAN.ToolTipText = "Scan in subnet"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 36)
        '
        'BUTTON_POLL
        '
        Me.BUTTON_POLL.Checked = true
        Me.BUTTON_POLL.CheckOnClick = true
        Me.BUTTON_POLL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BUTTON_POLL.Image = CType(resources.GetObject("BUTTON_POLL.Image"),System.Drawing.Image)
        Me.BUTTON_POLL.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_POLL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_POLL.Name = "BUTTON_POLL"
        Me.BUTTON_POLL.Size = New System.Drawing.Size(27, 33)
        Me.BUTTON_POLL.Text = "P&oll"
        Me.BUTTON_POLL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_POLL.ToolTipText = "Polling enable/disable"
        '
        'BUTTON_REFRESH
        '
        Me.BUTTON_REFRESH.Image = CType(resources.GetObject("BUTTON_REFRESH.Image"),System.Drawing.Image)
        Me.BUTTON_REFRESH.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_REFRESH.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_REFRESH.Name = "BUTTON_REFRESH"
        Me.BUTTON_REFRESH.Size = New System.Drawing.Size(49, 33)
        Me.BUTTON_REFRESH.Text = "&Refresh"
        Me.BUTTON_REFRESH.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BUTTON_REFRESH.ToolTipText = "Refresh list"
        '
        'BUTTON_IPV4
        '
        Me.BUTTON_IPV4.Checked = true
        Me.BUTTON_IPV4.CheckOnClick = true
        Me.BUTTON_IPV4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BUTTON_IPV4.Image = CType(resources.GetObject("BUTTON_IPV4.Image"),System.Drawing.Image)
        Me.BUTTON_IPV4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_IPV4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_IPV4.Name = "BUTTON_IPV4"
        Me.BUTTON_IPV4.Size = New System.Drawing.Size(33, 33)
        Me.BUTTON_IPV4.Text = "IPv&4"
        Me.BUTTON_IPV4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'BUTTON_IPV6
        '
        Me.BUTTON_IPV6.CheckOnClick = true
        Me.BUTTON_IPV6.Image = CType(resources.GetObject("BUTTON_IPV6.Image"),System.Drawing.Image)
        Me.BUTTON_IPV6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BUTTON_IPV6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BUTTON_IPV6.Name = "BUTTON_IPV6"
        Me.BUTTON_IPV6.Size = New System.Drawing.Size(33, 33)
        Me.BUTTON_IPV6.Text = "IPv&6"
        Me.BUTTON_IPV6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(258, 459)
        Me.Panel1.TabIndex = 27
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter1.Location = New System.Drawing.Point(258, 36)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 459)
        Me.Splitter1.TabIndex = 28
        Me.Splitter1.TabStop = false
        '
        'ImageList24
        '
        Me.ImageList24.ImageStream = CType(resources.GetObject("ImageList24.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ImageList24.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList24.Images.SetKeyName(0, "EXIT")
        Me.ImageList24.Images.SetKeyName(1, "SETIP1")
        Me.ImageList24.Images.SetKeyName(2, "BROWSER")
        Me.ImageList24.Images.SetKeyName(3, "ABOUT1")
        Me.ImageList24.Images.SetKeyName(4, "REFRESH")
        Me.ImageList24.Images.SetKeyName(5, "SERIAL")
        Me.ImageList24.Images.SetKeyName(6, "CONNECT")
        Me.ImageList24.Images.SetKeyName(7, "UPDATE1")
        Me.ImageList24.Images.SetKeyName(8, "TELNET")
        Me.ImageList24.Images.SetKeyName(9, "UPDATE")
        Me.ImageList24.Images.SetKeyName(10, "SETIP")
        Me.ImageList24.Images.SetKeyName(11, "ABOUT")
        Me.ImageList24.Images.SetKeyName(12, "PLACE1")
        Me.ImageList24.Images.SetKeyName(13, "PLACE2")
        Me.ImageList24.Images.SetKeyName(14, "VCOM1")
        Me.ImageList24.Images.SetKeyName(15, "VCOM")
        Me.ImageList24.Images.SetKeyName(16, "POLL")
        Me.ImageList24.Images.SetKeyName(17, "SCAN")
        Me.ImageList24.Images.SetKeyName(18, "IPV")
        Me.ImageList24.Images.SetKeyName(19, "HELP")
        '
        'XTAdminXXL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImage = My.Resources.Resources.AK_Kopie
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(710, 517)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.DoubleBuffered = true
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.IsMdiContainer = true
        Me.KeyPreview = true
        Me.Name = "XTAdminXXL"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XTAdminXXL"
        Me.ContextMenuStrip1.ResumeLayout(false)
        Me.StatusStrip1.ResumeLayout(false)
        Me.StatusStrip1.PerformLayout
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.ContextMenuStrip2.ResumeLayout(false)
        Me.ToolStrip2.ResumeLayout(false)
        Me.ToolStrip2.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents BUTTON_EXIT As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_BROWSER As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_TELNET As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_UPDATE As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BUTTON_SETIP As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_ABOUT As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_CONNECT As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents XTConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BUTTON_SERIAL As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_PLACE As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BUTTON_VCOM As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents BUTTON_SCAN As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_POLL As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_REFRESH As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImageList24 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LabelOS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BUTTON_IPV4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_IPV6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BUTTON_HELP As System.Windows.Forms.ToolStripButton

End Class
