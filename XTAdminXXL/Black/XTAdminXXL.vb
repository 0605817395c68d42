' Main MDI window that finds devices on the network by SNMP, lists them with the local network
' adapters in a tree, and opens tool child windows on them. On load and on refresh, AKNIC reports
' each local address to AKNET_IPAddress, and SNMP_POLL pings the configured poll address. Each
' poll reply is recorded in ProductTable and shown as model, host and IP nodes, then pinged again
' through SNMP_DIRECT, whose reply adds the device's port nodes. ProductTable, keyed by IP without
' any "%" zone suffix, decides whether a reply is new, and every tree change is marshalled to the
' UI thread with Invoke. Tree clicks set ClickedIP and ClickedPort, which FunctionClick then
' passes to the chosen child window.
Imports SolveTro
Imports ObbeVan


Imports VirtualComServer
Imports Microsoft.Win32
Imports AKHelp
Imports System.ServiceProcess

Public Class XTAdminXXL
    Inherits Form

    ''' <summary>
    ''' First IPv4 address reported during adapter enumeration; it is handed to the SETIP and SCAN
    ''' windows and is cleared on refresh so the next enumeration sets it again.
    ''' </summary>
    Private MyIPV4Address As String = ""
    Private MyIPV4Subnet As String = ""
    Private MyIPV6Address As String = ""
    ''' <summary>
    ''' Relative file name passed to Help.ShowHelp for both the help button and F1.
    ''' </summary>
    Private HelpFile As String = "xtadmin.chm"


    ''' <summary>
    ''' Signatures match AddTreeView and AddTreeNode so those methods can be run on the UI thread
    ''' through Control.Invoke.
    ''' </summary>
    Private Delegate Sub TreeViewDelegate(ByVal MyControl As Control, tn As TreeNode)
    Private Delegate Sub TreeNodeDelegate(ByVal MyControl As Control, key As String, tn As TreeNode())

    ''' <summary>
    ''' Two separate AKSNMP instances, so replies to the poll-address ping and to pings of
    ''' individual devices arrive in different handlers.
    ''' </summary>
    Private WithEvents SNMP_POLL As New AKSNMP()
    Private WithEvents SNMP_DIRECT As New AKSNMP()
    Private WithEvents AKNIC As New AKNIC()
    Private WithEvents AKInfo As New AKHelp.Info()
    Private WithEvents XTDialog As XTDialog
    Private WithEvents XTBrowser As XTBrowser
    Private WithEvents XTConnect As XTConnect
    Private WithEvents XTSerial As XTSerial
    Private WithEvents XTTelnet As XTTelnet
    Private WithEvents XTUpdate As XTUpdate
    Private WithEvents XTScanIPv4 As XTScanIPv4
    Private WithEvents XTSetIPv4 As XTSetIPV4
    Private WithEvents XTVCom As XTVCom
    

    ''' <summary>
    ''' Name of the last clicked IP node, or of the IP parent of a clicked port node; read by both
    ''' context menus and by FunctionClick.
    ''' </summary>
    Private ClickedIP As String = ""
    Private ClickedPort As String = ""

    ''' <summary>
    ''' Maps a device IP (zone suffix removed) to its AKSNMP.sModel. A reply for an IP already
    ''' present creates no second set of model, host and IP nodes.
    ''' </summary>
    Private ProductTable As New Hashtable()

    ''' <summary>
    ''' Startup order: configure the controls, empty the tree, list the local adapters, then ping
    ''' the poll address. Unlike refresh and the timer, this ping does not depend on BUTTON_POLL.
    ''' </summary>
    Private Sub XTAdmin_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Width = 850
        Me.Height = 650
        Me.StartPosition = FormStartPosition.CenterScreen

        CustomConfiguration()


        InitTreeView()

        AKNIC.Init()
        ' Sends the poll ping three times; duplicate replies are dropped by the ProductTable check
        ' in SNMP_POLL_DataArrival.
        For i As Integer = 0 To 2
            If SNMP_POLL.SupportIPv4() And BUTTON_IPV4.Checked Then SNMP_POLL.PingV4(My.Settings.PollAddressIPv4)
            If SNMP_POLL.SupportIPv6() And BUTTON_IPV6.Checked Then SNMP_POLL.PingV6(My.Settings.PollAddressIPv6)
        Next
       
        LabelOS.Text = (AKInfo.GetOSName() + " " + AKInfo.GetOSArchitecture())


    End Sub

    Private Sub XTAdminXXL_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowMyHelp()
    End Sub


    ''' <summary>
    ''' Retiles the child windows whenever the main window size changes.
    ''' </summary>
    Private Sub XTAdmin_SizeChanged(sender As System.Object, e As System.EventArgs) Handles MyBase.SizeChanged
        LayoutMdi(MdiLayout.TileHorizontal)
        Me.Refresh()

    End Sub
    Private Sub Splitter1_SplitterMoved(sender As Object, e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        LayoutMdi(MdiLayout.TileHorizontal)
        Me.Refresh()

    End Sub

    Private Sub BUTTON_EXIT_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_EXIT.Click
        Me.Close()
    End Sub

    Private Sub BUTTON_PLACE_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_PLACE.Click
        ' Arranges the MDI child forms
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    ''' <summary>
    ''' Passing True closes every open child window before the requested one is created.
    ''' </summary>
    Private Sub BUTTON_BROWSER_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_BROWSER.Click

        FunctionClick(True, "", "BROWSER")

    End Sub
    Private Sub BUTTON_TELNET_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_TELNET.Click

        FunctionClick(True, "", "TELNET")

    End Sub
    Private Sub BUTTON_UPDATE_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_UPDATE.Click

        FunctionClick(True, "", "UPDATE")

    End Sub

    Private Sub BUTTON_SETIP_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_SETIP.Click

        FunctionClick(True, "", "SETIP")

    End Sub
    Private Sub BUTTON_ABOUT_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_ABOUT.Click

        FunctionClick(True, "", "ABOUT")

    End Sub

    ''' <summary>
    ''' Passing False keeps an open CONNECT window and reuses it instead of opening a second one.
    ''' </summary>
    Private Sub BUTTON_CONNECT_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_CONNECT.Click

        FunctionClick(False, "", "CONNECT")

    End Sub
    Private Sub BUTTON_SERIAL_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_SERIAL.Click

        FunctionClick(False, "", "SERIAL")

    End Sub
    Private Sub BUTTON_VCOM_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_VCOM.Click

        FunctionClick(False, "", "VCOM")

    End Sub

    Private Sub BUTTON_POLL_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_POLL.Click

    End Sub

    ''' <summary>
    ''' Clears the tree, the device table and the remembered IPv4 address and subnet before
    ''' enumerating again. This lets every device and adapter be added afresh, since adding is
    ''' skipped for known IPs.
    ''' </summary>
    Private Sub BUTTON_REFRESH_Click_1(sender As System.Object, e As System.EventArgs) Handles BUTTON_REFRESH.Click
        InitTreeView()
        ProductTable.Clear()
        MyIPV4Address = ""
        MyIPV4Subnet = ""
        AKNIC.Init()
        If (BUTTON_POLL.Checked = True) Then
            If SNMP_POLL.SupportIPv4() And BUTTON_IPV4.Checked Then SNMP_POLL.PingV4(My.Settings.PollAddressIPv4)
            If SNMP_POLL.SupportIPv6() And BUTTON_IPV6.Checked Then SNMP_POLL.PingV6(My.Settings.PollAddressIPv6)
        End If
      


    End Sub

    Private Sub BUTTON_SCAN_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_SCAN.Click
        FunctionClick(True, "", "SCAN")

    End Sub

    ''' <summary>
    ''' The clicked item's Tag, upper-cased, becomes the program name, so menu Tags must match the
    ''' Prg strings tested in FunctionClick.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Try

            FunctionClick(True, ClickedIP, UCase(e.ClickedItem.Tag))


        Catch xx As Exception

        End Try
    End Sub
    Private Sub BUTTON_HELP_Click(sender As System.Object, e As System.EventArgs) Handles BUTTON_HELP.Click
        ShowMyHelp()

    End Sub

    Private Sub ContextMenuStrip2_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked
        Try

            FunctionClick(True, ClickedIP, UCase(e.ClickedItem.Tag))


        Catch xx As Exception

        End Try
    End Sub


    Private Sub InitTreeView()
        TreeView1.Nodes.Clear()
    End Sub


    ''' <summary>
    ''' tn is a holder node whose first child starts a three-level chain. The holder itself is never
    ''' added; the chain is merged at the first level missing from the tree. Example: if model "A"
    ''' exists but host "H" does not, host H and its IP node go under A. If all three levels exist,
    ''' nothing is added, and neither are any new children below the third level.
    ''' </summary>
    Private Sub AddTreeView(ByVal MyControl As Control, tn As TreeNode)
        ' Each lookup matches by Name among the children of the node found one level up, so a host
        ' of the same name under another model does not count as present.
        Dim tns_l1 As TreeNode() = TreeView1.Nodes.Find(tn.Nodes(0).Text, False)
        Dim tns_l2 As TreeNode() = If(tns_l1.Length = 0, tns_l1, tns_l1(0).Nodes.Find(tn.Nodes(0).Nodes(0).Text, False))
        Dim tns_l3 As TreeNode() = If(tns_l2.Length = 0, tns_l2, tns_l2(0).Nodes.Find(tn.Nodes(0).Nodes(0).Nodes(0).Text, False))


        Try

            If tns_l1.Length = 0 Then
                TreeView1.BeginUpdate()
                TreeView1.Nodes.Add(tn.Nodes(0))
            ElseIf tns_l2.Length = 0 Then
                TreeView1.BeginUpdate()
                TreeView1.Nodes(tn.Nodes(0).Text).Nodes.Add(tn.Nodes(0).Nodes(0))
            ElseIf tns_l3.Length = 0 Then
                TreeView1.BeginUpdate()
                TreeView1.Nodes(tn.Nodes(0).Text).Nodes(tn.Nodes(0).Nodes(0).Text).Nodes.Add(tn.Nodes(0).Nodes(0).Nodes(0))
            End If
        Catch xx As Exception

        End Try

        ' EndUpdate runs after the Try, so it is reached even when an add fails.
        TreeView1.EndUpdate()

    End Sub
    ''' <summary>
    ''' Attaches the port nodes to every third-level node whose Name equals key, but only if that
    ''' node has no children yet. Repeated replies for the same IP therefore do not add its ports
    ''' twice. An empty array adds nothing.
    ''' </summary>
    Private Sub AddTreeNode(ByVal MyControl As Control, key As String, tn As TreeNode())
        Dim Lvl1 As Integer
        Dim Lvl2 As Integer
        Dim Lvl3 As Integer

        Try

            For Lvl1 = 0 To TreeView1.GetNodeCount(False) - 1

                For Lvl2 = 0 To TreeView1.Nodes(Lvl1).GetNodeCount(False) - 1

                    For Lvl3 = 0 To TreeView1.Nodes(Lvl1).Nodes(Lvl2).GetNodeCount(False) - 1
                        If (TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Name = key) Then
                            If (TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).GetNodeCount(True) = 0) Then
                                If (tn.Count > 0) Then
                                    TreeView1.BeginUpdate()
                                    TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Nodes.AddRange(tn)
                                End If
                            End If
                        End If
                    Next
                Next
            Next

        Catch xx As Exception

        End Try

        TreeView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Removes third-level nodes whose Name equals key. Their model and host parents stay in the
    ''' tree even when they become empty.
    ''' </summary>
    Private Sub DelTreeNode(ByVal MyControl As Control, key As String)
        Dim Lvl1 As Integer
        Dim Lvl2 As Integer
        Dim Lvl3 As Integer

        Try

            For Lvl1 = 0 To TreeView1.GetNodeCount(False) - 1

                For Lvl2 = 0 To TreeView1.Nodes(Lvl1).GetNodeCount(False) - 1

                    For Lvl3 = 0 To TreeView1.Nodes(Lvl1).Nodes(Lvl2).GetNodeCount(False) - 1
                        If (TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Name = key) Then
                            TreeView1.BeginUpdate()
                            TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Remove()
                        End If
                    Next
                Next
            Next

        Catch xx As Exception

        End Try

        TreeView1.EndUpdate()

    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Try
            ' Keeps a node's icon unchanged when it is selected.
            e.Node.SelectedImageKey = e.Node.ImageKey

        Catch xx As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Only nodes tagged IP or PORT react to clicks. Adapter nodes have no Tag, so StartsWith fails
    ''' on them and the empty Catch makes the click do nothing.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim ListProgram As String = ""

        Try

            ' The active child window's Tag is used as the program, so a left click sends the IP
            ' to whichever tool is in front. FunctionClick with False then reuses that window.
            If MdiChildren.Count <> 0 Then ListProgram = ActiveMdiChild.Tag

            If e.Node.Tag.StartsWith("IP") = True Then

                ClickedIP = e.Node.Name
                ClickedPort = ""
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    FunctionClick(False, ClickedIP, ListProgram)
                End If
            ElseIf e.Node.Tag.StartsWith("PORT") = True Then
                ' For a port node, the IP comes from the parent IP node's Name, with the zone
                ' removed, and the port from the node's displayed text, which is the port value
                ' from NPorts.
                ClickedIP = e.Node.Parent.Name
                ClickedPort = e.Node.Text
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    FunctionClick(False, ClickedIP, ListProgram)
                End If
            End If

        Catch xx As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a holder chain Host, adapter description, "(index) IP version", with the address and
    ''' subnet as leaves. Example: Index 2 and IPV "IPV4" give the third-level text "(2) IPV4". The
    ''' third argument of each Nodes.Add is the image key.
    ''' </summary>
    Private Sub AKNET_IPAddress(n As SolveTro.AKNIC.sNic, Host As String) Handles AKNIC.onIPAddressFound
        Dim IPV As String
        Dim tn As TreeNode
        Try

            IPV = "(" + CStr(n.Index) + ") " + n.IPV

            tn = New TreeNode()
            tn.Nodes.Add(Host, Host, "SYSTEM")
            tn.Nodes(Host).Nodes.Add(n.Desc, n.Desc, "NIC")
            tn.Nodes(Host).Nodes(n.Desc).Nodes.Add(IPV, IPV, "IP")
            tn.Nodes(Host).Nodes(n.Desc).Nodes(IPV).Nodes.Add(n.IP, n.IP, "IP")
            tn.Nodes(Host).Nodes(n.Desc).Nodes(IPV).Nodes.Add(n.SN, n.SN, "IP")

            ' Only the first IPv4 address and subnet reported are kept, because later ones find
            ' the fields already set.
            If n.IPV = "IPV4" Then
                If MyIPV4Address = "" Then
                    MyIPV4Address = n.IP
                End If
                If MyIPV4Subnet = "" Then
                    MyIPV4Subnet = n.SN
                End If
            End If

            If n.IPV = "IPV6" And n.IsIPv6LinkLocal Then
                tn.Nodes(Host).Nodes(n.Desc).Nodes(IPV).Nodes.Add("LinkLocal", "LinkLocal", "IP")
            End If

            If n.IPV = "IPV6" And n.IsIPv6SiteLocal Then
                tn.Nodes(Host).Nodes(n.Desc).Nodes(IPV).Nodes.Add("SiteLocal", "SiteLocal", "IP")
            End If

            If n.IPV = "IPV6" And n.IsIPv6Multicast Then
                tn.Nodes(Host).Nodes(n.Desc).Nodes(IPV).Nodes.Add("Multicast", "Multicast", "IP")
            End If

            ' The event may arrive off the UI thread, so the tree is changed through Invoke in
            ' that case.
            If Me.TreeView1.InvokeRequired Then
                Dim d As New TreeViewDelegate(AddressOf AddTreeView)
                Me.TreeView1.Invoke(d, New Object() {TreeView1, tn})
            Else
                AddTreeView(TreeView1, tn)
            End If


        Catch xx As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Creates the model, host and IP chain for one device. The IP node's Name is keyIP (zone
    ''' removed) but its Text is orgIP, which may include "%zone". The MODEL, HOST and IP tags are
    ''' what NodeMouseClick tests, and ContextMenuStrip1 appears on the IP node.
    ''' </summary>
    Private Sub SNMP_CREATE_VIEW_ENTRY(m As SolveTro.AKSNMP.sModel, keyIP As String, orgIP As String)
        Dim tn_model As TreeNode
        Dim MyHint As String

        Try

            tn_model = New TreeNode()
            ' Tooltip language depends on AKInfo.IsGermany.
            If (AKInfo.IsGermany()) Then
                MyHint = "Weitere Optionen anzeigen: rechte Maustaste" + ControlChars.CrLf + "IP-Adresse in Programmen verwenden: linke Maustaste"
            Else
                MyHint = "More options,click right button." + ControlChars.CrLf + "To use this IP-Address in programs, click left button"

            End If

            tn_model.Nodes.Add(m.Model, m.Model, m.ModelIcon)
            tn_model.Nodes(0).Tag = "MODEL"
            tn_model.Nodes(m.Model).Nodes.Add(m.Host, m.Host, m.ModelIcon)
            tn_model.Nodes(m.Model).Nodes(0).Tag = "HOST"
            tn_model.Nodes(m.Model).Nodes(m.Host).Nodes.Add(keyIP, orgIP, m.DeviceIcon)
            tn_model.Nodes(m.Model).Nodes(m.Host).Nodes(0).Tag = "IP"
            tn_model.Nodes(m.Model).Nodes(m.Host).Nodes(0).ContextMenuStrip = ContextMenuStrip1
            tn_model.Nodes(m.Model).Nodes(m.Host).Nodes(0).ToolTipText = MyHint

            If Me.TreeView1.InvokeRequired Then
                Dim d As New TreeViewDelegate(AddressOf AddTreeView)
                Me.TreeView1.Invoke(d, New Object() {TreeView1, tn_model})
            Else
                AddTreeView(TreeView1, tn_model)
            End If


        Catch xx As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Makes one node per entry in m.NPorts, named "Port1" to "PortN", with the port value as text.
    ''' Example: NPorts {"a", "b"} gives Port1 with text "a" and Port2 with text "b". The nodes are
    ''' copied into an array and attached under the IP node named keyIP.
    ''' </summary>
    Private Sub SNMP_CREATE_NODE_ENTRY(m As SolveTro.AKSNMP.sModel, keyIP As String)
        Dim tn_model As TreeNode
        Dim Count As Integer
        Dim tn_nodes() As TreeNode
        Dim MyHint As String


        Try

            tn_model = New TreeNode()

            If (AKInfo.IsGermany()) Then
                MyHint = "Diesen Port in XTConnect und VirtualCom verwenden: linke Maustaste"
            Else
                MyHint = "To use this port in XTConnect und VirtualCom, click left button"

            End If


            ' With no ports, the bound is -1, which gives an empty array, and AddTreeNode then
            ' adds nothing.
            ReDim tn_nodes(m.NPorts.Length - 1)

            If m.NPorts.Length > 0 Then
                For Count = 1 To m.NPorts.Length
                    tn_model.Nodes.Add("Port" + CStr(Count), m.NPorts(Count - 1), "COM")
                    tn_model.Nodes(Count - 1).Tag = "PORT"
                    tn_model.Nodes(Count - 1).ToolTipText = MyHint
                    tn_model.Nodes(Count - 1).ContextMenuStrip = ContextMenuStrip2

                Next

                tn_model.Nodes.CopyTo(tn_nodes, 0)
            End If



            If Me.TreeView1.InvokeRequired Then
                Dim d As New TreeNodeDelegate(AddressOf AddTreeNode)
                Me.TreeView1.Invoke(d, New Object() {TreeView1, keyIP, tn_nodes})
            Else
                AddTreeNode(TreeView1, keyIP, tn_nodes)
            End If

        Catch xx As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Callback given to the SCAN and UPDATE windows for devices they find. It strips the zone as
    ''' the SNMP handlers do, for example "fe80::1%12" becomes "fe80::1", and marks the model
    ''' reachable. Known IPs are ignored. There is no Try here, so an exception reaches the calling
    ''' window.
    ''' </summary>
    Private Sub SNMP_Query_DataArrival(m As SolveTro.AKSNMP.sModel, IP As String)
        Dim OrgIP As String

        OrgIP = IP
        If (IP.Contains("%")) Then
            Dim words As String() = IP.Split(New Char() {"%"c})
            IP = Trim(words(0))
            m.IP = IP
        End If

        If (Not ProductTable.Contains(IP)) Then
            m.Reachable = True

            ProductTable.Add(IP, m)

            SNMP_CREATE_VIEW_ENTRY(m, IP, OrgIP)
            SNMP_CREATE_NODE_ENTRY(m, IP)

        End If
    End Sub

    ''' <summary>
    ''' Reply to the poll-address ping. A new device gets only its model, host and IP nodes and is
    ''' not marked reachable. It is then pinged directly, and that reply adds its ports.
    ''' </summary>
    Private Sub SNMP_POLL_DataArrival(m As SolveTro.AKSNMP.sModel, IP As String) Handles SNMP_POLL.onDataArrival
        Dim OrgIP As String

        Try
            OrgIP = IP
            If (IP.Contains("%")) Then
                Dim words As String() = IP.Split(New Char() {"%"c})
                IP = Trim(words(0))
                m.IP = IP
            End If

            If (Not ProductTable.Contains(IP)) Then
                ProductTable.Add(IP, m)

                SNMP_CREATE_VIEW_ENTRY(m, IP, OrgIP)


                ' A colon in the address selects an IPv6 ping; otherwise IPv4 is used, each only
                ' if supported and its toolbar button is checked.
                If (IP.Contains(":")) Then
                    If SNMP_DIRECT.SupportIPv6() And BUTTON_IPV6.Checked Then SNMP_DIRECT.PingV6(IP)
                Else
                    If SNMP_DIRECT.SupportIPv4() And BUTTON_IPV4.Checked Then SNMP_DIRECT.PingV4(IP)
                End If

            End If

        Catch xx As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reply to a direct ping. A new IP gets the full entry. A known IP, usually one first seen by
    ''' the poll, has its model replaced by this reply marked reachable, and only its port nodes are
    ''' added; its IP node is not rebuilt.
    ''' </summary>
    Private Sub SNMP_DIRECT_DataArrival(m As SolveTro.AKSNMP.sModel, IP As String) Handles SNMP_DIRECT.onDataArrival
        Dim OrgIP As String


        Try
            OrgIP = IP
            If (IP.Contains("%")) Then
                Dim words As String() = IP.Split(New Char() {"%"c})
                IP = Trim(words(0))
                m.IP = IP
            End If

            If (Not ProductTable.Contains(IP)) Then

                m.Reachable = True
                ProductTable.Add(IP, m)

                SNMP_CREATE_VIEW_ENTRY(m, IP, OrgIP)
                SNMP_CREATE_NODE_ENTRY(m, IP)



            Else

                ' Hashtable.Add throws on an existing key, so the old entry is removed first.
                ProductTable.Remove(IP)
                m.Reachable = True
                ProductTable.Add(IP, m)


                SNMP_CREATE_NODE_ENTRY(m, IP)

            End If

        Catch xx As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Repeats the poll only while BUTTON_POLL is checked. Replies from known IPs add nothing, so
    ''' only new devices appear.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        If BUTTON_POLL.Checked Then
            If SNMP_POLL.SupportIPv4() And BUTTON_IPV4.Checked Then SNMP_POLL.PingV4(My.Settings.PollAddressIPv4)
            If SNMP_POLL.SupportIPv6() And BUTTON_IPV6.Checked Then SNMP_POLL.PingV6(My.Settings.PollAddressIPv6)
        End If
    End Sub

    ''' <summary>
    ''' Opens or reuses the child window named by Prg and passes it the device stored for IP. With
    ''' Reload True, every child is closed and a new window is made. With False, the loop below
    ''' decides whether an open one is reused.
    ''' </summary>
    Private Sub FunctionClick(Reload As Boolean, IP As String, Prg As String)
        Dim Form As Form
        Dim Model As SolveTro.AKSNMP.sModel

        Try

            If Reload Then
                For Each Form In MdiChildren
                    Form.Close()
                Next
            Else
                ' Reload becomes False at the first child whose Tag equals Prg and stays False.
                ' Only children listed before that one may be closed, and CONNECT, SERIAL and VCOM
                ' children are never closed here. If no child matches, a new window is created.
                Reload = True
                For Each Form In MdiChildren

                    If UCase(Prg) = Form.Tag Then Reload = False
                    If Reload Then
                        If Form.Tag <> "CONNECT" And Form.Tag <> "SERIAL" And Form.Tag <> "VCOM" Then Form.Close()
                    End If
                Next
            End If

            ' GetEntry leaves Model as this new value when the IP is not in ProductTable. The
            ' Model.IP checks below then decide whether the window receives a device.
            Model = New AKSNMP.sModel
            GetEntry(IP, Model)


            ' When no new window is created, the call goes to the instance stored in the field by
            ' an earlier call.
            If Prg = "BROWSER" Then

                If Reload Then
                    ' Opening the browser also maximizes the main window.
                    Me.WindowState = FormWindowState.Maximized

                    XTBrowser = New XTBrowser()
                    XTBrowser.Icon = Me.Icon
                    XTBrowser.Tag = "BROWSER"
                    XTBrowser.StartPosition = FormStartPosition.Manual
                    XTBrowser.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    XTBrowser.MaximizeBox = False
                    XTBrowser.MinimizeBox = False
                    XTBrowser.MdiParent = Me
                    XTBrowser.Width = 800
                    XTBrowser.Height = 600
                    XTBrowser.Show()
                    XTBrowser.Refresh()

                    LayoutMdi(MdiLayout.TileHorizontal)

                End If

                If Model.IP IsNot Nothing Then
                    XTBrowser.ChangeValue(Model)
                End If

            ElseIf Prg = "TELNET" Then

                If Reload Then

                    XTTelnet = New XTTelnet()
                    XTTelnet.Icon = Me.Icon
                    XTTelnet.Tag = "TELNET"
                    XTTelnet.StartPosition = FormStartPosition.Manual
                    XTTelnet.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    XTTelnet.MaximizeBox = False
                    XTTelnet.MinimizeBox = False
                    XTTelnet.MdiParent = Me
                    XTTelnet.Width = 800
                    XTTelnet.Height = 600
                    XTTelnet.Show()
                    XTTelnet.Refresh()
                End If

                If Model.IP IsNot Nothing Then
                    XTTelnet.ChangeValue(Model)
                End If
            ElseIf Prg = "SETIP" Then

                If Reload Then

                    XTSetIPv4 = New XTSetIPV4()
                    XTSetIPv4.Icon = Me.Icon
                    XTSetIPv4.MyIPV4Address = MyIPV4Address
                    XTSetIPv4.Tag = "SETIP"
                    XTSetIPv4.StartPosition = FormStartPosition.Manual
                    XTSetIPv4.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    XTSetIPv4.MaximizeBox = False
                    XTSetIPv4.MinimizeBox = False
                    XTSetIPv4.MdiParent = Me
                    XTSetIPv4.Show()
                    XTSetIPv4.Refresh()
                End If

                If Model.IP IsNot Nothing Then
                    XTSetIPv4.ChangeValue(Model)
                End If

            ElseIf Prg = "SCAN" Then

                If Reload Then

                    XTScanIPv4 = New XTScanIPv4()
                    XTScanIPv4.Icon = Me.Icon
                    XTScanIPv4.MyIPV4Address = MyIPV4Address
                    XTScanIPv4.Tag = "SCAN"
                    XTScanIPv4.StartPosition = FormStartPosition.Manual
                    XTScanIPv4.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    XTScanIPv4.MaximizeBox = False
                    XTScanIPv4.MinimizeBox = False
                    XTScanIPv4.MdiParent = Me
                    ' SCAN and UPDATE report devices back through SNMP_Query_DataArrival, feeding
                    ' the same table and tree.
                    XTScanIPv4.onDataArrival = New ObbeVan.XTScanIPv4.MyCallback(
                            AddressOf SNMP_Query_DataArrival)
                    XTScanIPv4.Show()
                    XTScanIPv4.Refresh()
                End If

            ElseIf Prg = "UPDATE" Then

                If Reload Then

                    XTUpdate = New XTUpdate()
                    XTUpdate.Icon = Me.Icon
                    XTUpdate.Tag = "UPDATE"
                    XTUpdate.StartPosition = FormStartPosition.Manual
                    XTUpdate.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    XTUpdate.MaximizeBox = False
                    XTUpdate.MinimizeBox = False
                    XTUpdate.onDataArrival = New ObbeVan.XTUpdate.MyCallback(
                            AddressOf SNMP_Query_DataArrival)
                    XTUpdate.MdiParent = Me
                    XTUpdate.Width = 800
                    XTUpdate.Height = 600
                    XTUpdate.Show()
                    XTUpdate.Refresh()


                End If

                If Model.IP IsNot Nothing Then
                    ' The update window receives only devices marked reachable, which are entries
                    ' set by the direct reply or by the query callback.
                    If Model.Reachable Then
                        XTUpdate.ChangeValue(Model)

                    End If
                End If
           

            ElseIf Prg = "CONNECT" Then

                If Reload Then

                    XTConnect = New XTConnect()
                    XTConnect.Icon = Me.Icon
                    XTConnect.Tag = "CONNECT"
                    XTConnect.StartPosition = FormStartPosition.WindowsDefaultLocation
                    XTConnect.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    XTConnect.MaximizeBox = False
                    XTConnect.MinimizeBox = False
                    XTConnect.MdiParent = Me
                    XTConnect.Width = 800
                    XTConnect.Height = 600
                    XTConnect.Show()
                    XTConnect.Refresh()


                End If

                ' ClickedPort is cleared by a click on an IP node, so the connect window gets an
                ' address only after a port node is clicked.
                If ClickedPort <> "" Then
                    If (Model.IP IsNot Nothing) Then
                        XTConnect.ChangeValue(ClickedIP, ClickedPort)
                    End If
                End If

            ElseIf Prg = "SERIAL" Then

                If Reload Then

                    XTSerial = New XTSerial()
                    XTSerial.Icon = Me.Icon
                    XTSerial.Tag = "SERIAL"
                    XTSerial.StartPosition = FormStartPosition.WindowsDefaultLocation
                    XTSerial.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    XTSerial.MaximizeBox = False
                    XTSerial.MinimizeBox = False
                    XTSerial.MdiParent = Me
                    XTSerial.Width = 800
                    XTSerial.Height = 600
                    XTSerial.Show()
                    XTSerial.Refresh()

                End If

            ElseIf Prg = "ABOUT" Then

                If Reload Then

                    ' XTAbout is used through its default form instance rather than a new object.
                    XTAbout.Tag = "ABOUT"
                    XTAbout.StartPosition = FormStartPosition.Manual
                    XTAbout.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
                    XTAbout.MaximizeBox = False
                    XTAbout.MinimizeBox = False
                    XTAbout.MdiParent = Me
                    XTAbout.Show()
                    XTAbout.Refresh()

                End If

            ElseIf Prg = "VCOM" Then

                If Reload Then

                    XTVCom = New XTVCom()
                    XTVCom.Icon = Me.Icon
                    XTVCom.Tag = "VCOM"
                    XTVCom.StartPosition = FormStartPosition.Manual
                    XTVCom.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    XTVCom.MaximizeBox = False
                    XTVCom.MinimizeBox = False
                    XTVCom.MdiParent = Me
                    XTVCom.Show()
                    XTVCom.Refresh()

                End If

                ' The virtual COM window needs a clicked port and a model with AKProduct set.
                If ClickedPort <> "" And Model.AKProduct Then
                    If (Model.IP IsNot Nothing) Then
                        XTVCom.ChangeValue(ClickedPort, Model)
                    End If
                End If
            End If

            ' The PLACE button image shows whether more than one child is open. A lone VCOM window
            ' is not retiled.
            If (MdiChildren.Count > 1) Then
                BUTTON_PLACE.Image = ImageList24.Images("PLACE2")
                LayoutMdi(MdiLayout.TileHorizontal)
                Me.Refresh()

            Else
                BUTTON_PLACE.Image = ImageList24.Images("PLACE1")
                If Prg <> "VCOM" Then
                    LayoutMdi(MdiLayout.TileHorizontal)
                    Me.Refresh()
                End If

            End If

        Catch xx As Exception
            ' Unlike the other handlers, failures here are shown to the user.
            MsgBox(xx.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Raised by the UPDATE and SETIP windows. It removes the IP's nodes and its table entry, so
    ''' the next poll reply for that IP is treated as new. Removing a missing key does nothing.
    ''' </summary>
    Public Sub DeleteEntry(Key As String) Handles XTUpdate.onDeleteEntry, XTSetIPv4.onDeleteEntry
        Try
            DelTreeNode(TreeView1, Key)
            ProductTable.Remove(Key)

        Catch xx As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Linear search of ProductTable comparing each key to Key. If none matches, m is left
    ''' unchanged. It also answers the UPDATE window's onGetEntry through the ByRef argument.
    ''' </summary>
    Public Sub GetEntry(Key As String, ByRef m As AKSNMP.sModel) Handles XTUpdate.onGetEntry

        Dim Entry As DictionaryEntry

        For Each Entry In ProductTable

            If Entry.Key = Key Then
                m = Entry.Value
                Exit For
            End If
        Next
    End Sub
    Public Sub MDI_Closed() Handles XTBrowser.onFormClosed, XTUpdate.onFormClosed, _
        XTVCom.onFormClosed, XTTelnet.onFormClosed, XTScanIPv4.onFormClosed, _
        XTSetIPv4.onFormClosed, XTConnect.onFormClosed, XTSerial.onFormClosed


        ' Resets the PLACE image once the child count, read when the event arrives, is two or
        ' less.
        If MdiChildren.Count <= 2 Then
            BUTTON_PLACE.Image = ImageList24.Images("PLACE1")
        End If

    End Sub
    ''' <summary>
    ''' Shows the logo window without waiting, gives the MDI client area the form's back color, and
    ''' loads the toolbar images. The VCOM button is shown only when reading the ServiceName of
    ''' "VirtualComService" succeeds with a non-empty name. Any exception in that block leaves the
    ''' button unchanged.
    ''' </summary>
    Private Sub CustomConfiguration()

        Try
            Dim frm As New AKHelp.Logo

            frm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frm.Show()

        Catch xx As Exception

        End Try

        For Each ctrl As Control In Controls
            If TypeOf ctrl Is MdiClient Then
                ctrl.BackColor = BackColor
            End If
        Next

        Try
            BUTTON_EXIT.Image = ImageList24.Images("EXIT")
            BUTTON_HELP.Image = ImageList24.Images("HELP")

            BUTTON_BROWSER.Image = ImageList24.Images("BROWSER")
            BUTTON_TELNET.Image = ImageList24.Images("TELNET")
            BUTTON_UPDATE.Image = ImageList24.Images("UPDATE")
            BUTTON_SETIP.Image = ImageList24.Images("SETIP")
            BUTTON_ABOUT.Image = ImageList24.Images("ABOUT")
            BUTTON_CONNECT.Image = ImageList24.Images("CONNECT")
            BUTTON_SERIAL.Image = ImageList24.Images("SERIAL")
            BUTTON_PLACE.Image = ImageList24.Images("PLACE1")

            BUTTON_IPV4.Image = ImageList24.Images("IPV")
            BUTTON_IPV6.Image = ImageList24.Images("IPV")
            BUTTON_POLL.Image = ImageList24.Images("POLL")
            BUTTON_REFRESH.Image = ImageList24.Images("REFRESH")
            BUTTON_SCAN.Image = ImageList24.Images("SCAN")

        Catch xx As Exception

        End Try

        Try
            Dim MyVCOMService As ServiceController
            MyVCOMService = New ServiceController("VirtualComService")
            If (MyVCOMService.ServiceName <> "") Then
                BUTTON_VCOM.Image = ImageList24.Images("VCOM")
                BUTTON_VCOM.Visible = True
            End If
            MyVCOMService.Dispose()
        Catch xx As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the help file at its table of contents; any failure is ignored.
    ''' </summary>
    Private Sub ShowMyHelp()
        Try
            Help.ShowHelp(Me, HelpFile, HelpNavigator.TableOfContents)

        Catch xx As Exception

        End Try
    End Sub
   


End Class
