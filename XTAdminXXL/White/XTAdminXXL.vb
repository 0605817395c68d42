' Discovers network devices and shows them in one tree, and opens the tool windows that work on
' them as MDI children of this form. Local adapters arrive through AKNIC.onIPAddressFound, and
' remote devices arrive as AKSNMP.sModel answers. A poll answer creates a model/host/IP branch and
' triggers a unicast query through SNMP_DIRECT. That direct answer marks the device Reachable and
' adds its port nodes under the IP node. ProductTable, keyed by the IP without any "%" zone
' suffix, stops duplicates and serves GetEntry. Tree clicks store ClickedIP and ClickedPort, which
' FunctionClick and the context menus read to open or reuse a window and hand it the stored model.
Option Explicit On
#Region " Imports "

Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports VirtualComServer
Imports System.IO.Ports
Imports System.ServiceProcess
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Imports SolveTro
Imports ObbeVan

#End Region

Public Class XTAdminXXL

#Region " Declarations "

    ''' <summary>
    ''' Name of the last clicked IP node, or of the parent IP node when a port node was clicked. It
    ''' equals the ProductTable key, so FunctionClick can look the device up with it.
    ''' </summary>
    Private ClickedIP As String = ""
    ''' <summary>
    ''' Text of the last clicked port node. It is reset to "" when an IP node is clicked, and
    ''' CONNECT and VCOM only receive it when it is not empty.
    ''' </summary>
    Private ClickedPort As String = ""
    ''' <summary>
    ''' Maps an IP string (zone suffix removed) to its AKSNMP.sModel. Hashtable.Add throws on a
    ''' duplicate key, so every Add below is guarded by Contains or preceded by Remove.
    ''' </summary>
    Private ProductTable As New Hashtable
    ''' <summary>
    ''' First IPv4 address reported by AKNIC since the last clear; later adapters do not overwrite
    ''' it. It is given to the SETIP and SCAN windows when they are created.
    ''' </summary>
    Private MyIPV4Address As String = ""
    ''' <summary>
    ''' Subnet that goes with the first reported IPv4 address, filled once by the same rule.
    ''' </summary>
    Private MyIPV4Subnet As String = ""
    Private MyIPV6Address As String = ""

#End Region

#Region " Delegate "

    ''' <summary>
    ''' Signature matches AddTreeNode so port nodes can be marshalled with TreeView1.Invoke.
    ''' </summary>
    Private Delegate Sub TreeNodeDelegate(ByVal MyControl As Control, ByVal key As String, ByVal tn() As TreeNode)
    ''' <summary>
    ''' Signature matches AddTreeView so whole branches can be marshalled with TreeView1.Invoke.
    ''' </summary>
    Private Delegate Sub TreeViewDelegate(ByVal MyControl As Control, ByVal tn As TreeNode)

#End Region

#Region " Property "

    ''' <summary>
    ''' Sends to the configured poll addresses; its answers only create view entries.
    ''' </summary>
    Private WithEvents SNMP_POLL As New AKSNMP
    ''' <summary>
    ''' Queries each address that answered the poll, one at a time; its answers complete the entry
    ''' and add port nodes.
    ''' </summary>
    Private WithEvents SNMP_DIRECT As New AKSNMP
    Private WithEvents AKNIC As New AKNIC
    Private WithEvents AKInfo As New AKHelp.Info

    ''' <summary>
    ''' Child windows are held WithEvents so their onFormClosed, onDeleteEntry and onGetEntry events
    ''' reach the handlers below; FunctionClick replaces each with a new instance whenever it
    ''' reloads.
    ''' </summary>
    Private WithEvents XTDialog As XTDialog
    Private WithEvents XTBrowser As XTBrowser
    Private WithEvents XTConnect As XTConnect
    Private WithEvents XTSerial As XTSerial
    Private WithEvents XTTelnet As XTTelnet
    Private WithEvents XTUpdate As XTUpdate
    Private WithEvents XTScanIPv4 As XTScanIPv4
    Private WithEvents XTSetIPv4 As XTSetIPV4
    Private WithEvents XTVCom As XTVCom

#End Region

#Region " Form "

    ''' <summary>
    ''' The tree must be cleared before AKNIC.Init so the adapter branches it reports land in an
    ''' empty tree. Unlike Refresh and the timer, startup polls without checking BUTTON_POLL.
    ''' </summary>
    Private Sub XTAdmin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Width = 850
        Me.Height = 650
        Me.StartPosition = FormStartPosition.CenterScreen
        CustomConfiguration()
        InitTreeView()
        AKNIC.Init()

        ' Three rounds of pings per enabled family; repeated answers from one device add nothing,
        ' because ProductTable already holds its IP.
        For i As Integer = 0 To 2

            If SNMP_POLL.SupportIPv4 And BUTTON_IPV4.Checked = True Then
                ' The IPv4 poll address: the limited broadcast on a real network.
                SNMP_POLL.PingV4(My.Settings.PollAddressIPv4)
            End If

            If SNMP_POLL.SupportIPv6 And BUTTON_IPV6.Checked = True Then
                ' The IPv6 poll address: the all-nodes multicast on a real network.
                SNMP_POLL.PingV6(My.Settings.PollAddressIPv6)
            End If

        Next

        '-> Operating system
        LabelOS.Text = AKInfo.GetOSName() & " " & AKInfo.GetOSArchitecture()

    End Sub

    Private Sub XTAdminXXL_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowMyHelp()
    End Sub

    ''' <summary>
    ''' Keeps the children tiled whenever the main window or the splitter changes the MDI area.
    ''' </summary>
    Private Sub XTAdmin_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Me.LayoutMdi(MdiLayout.TileHorizontal)
        Me.Refresh()
    End Sub

    Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        Me.LayoutMdi(MdiLayout.TileHorizontal)
        Me.Refresh()
    End Sub

#End Region

#Region " Menu and button "

    Private Sub BUTTON_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_EXIT.Click
        Me.Close()
    End Sub

    Private Sub BUTTON_PLACE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_PLACE.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    ''' <summary>
    ''' Toolbar buttons pass Reload = True, which closes every open child first, and an empty IP.
    ''' With "", GetEntry leaves m as freshly created unless some table key is empty.
    ''' </summary>
    Private Sub BUTTON_BROWSER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_BROWSER.Click
        FunctionClick(True, "", "BROWSER")
    End Sub

    Private Sub BUTTON_TELNET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_TELNET.Click
        FunctionClick(True, "", "TELNET")
    End Sub

    Private Sub BUTTON_UPDATE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_UPDATE.Click
        FunctionClick(True, "", "UPDATE")
    End Sub

    Private Sub BUTTON_SETIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_SETIP.Click
        FunctionClick(True, "", "SETIP")
    End Sub

    Private Sub BUTTON_ABOUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_ABOUT.Click
        FunctionClick(True, "", "ABOUT")
    End Sub

    ''' <summary>
    ''' CONNECT, SERIAL and VCOM pass Reload = False, so an open window of the same kind is reused,
    ''' and any other open CONNECT, SERIAL or VCOM windows stay open.
    ''' </summary>
    Private Sub BUTTON_CONNECT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_CONNECT.Click
        FunctionClick(False, "", "CONNECT")
    End Sub

    Private Sub BUTTON_SERIAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_SERIAL.Click
        FunctionClick(False, "", "SERIAL")
    End Sub

    Private Sub BUTTON_VCOM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_VCOM.Click
        FunctionClick(False, "", "VCOM")
    End Sub


    Private Sub BUTTON_POLL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_POLL.Click
    End Sub

    ''' <summary>
    ''' Clears the tree, the table and the stored IPv4 values before AKNIC.Init. AKNET_IPAddress
    ''' only fills the address and subnet while they are empty, so skipping the clear would keep the
    ''' old adapter's values.
    ''' </summary>
    Private Sub BUTTON_REFRESH_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_REFRESH.Click

        InitTreeView()
        ProductTable.Clear()
        MyIPV4Address = ""
        MyIPV4Subnet = ""

        AKNIC.Init()

        ' One poll round per enabled family, and only when polling is switched on, the same as the
        ' timer.
        If BUTTON_POLL.Checked Then
            If SNMP_POLL.SupportIPv4 And BUTTON_IPV4.Checked = True Then
                SNMP_POLL.PingV4(My.Settings.PollAddressIPv4)
            End If
            If SNMP_POLL.SupportIPv6 And BUTTON_IPV6.Checked = True Then
                SNMP_POLL.PingV6(My.Settings.PollAddressIPv6)
            End If
        End If

    End Sub

    Private Sub BUTTON_SCAN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_SCAN.Click
        FunctionClick(True, "", "SCAN")
    End Sub

    ''' <summary>
    ''' The menu item's Tag, uppercased, selects the program, and ClickedIP from the last node click
    ''' selects the device; every child window is closed first. Errors are swallowed.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked

        Try

            FunctionClick(True, ClickedIP, UCase(e.ClickedItem.Tag))

        Catch ex As Exception
        End Try

    End Sub

    Private Sub BUTTON_HELP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUTTON_HELP.Click
        ShowMyHelp()
    End Sub

    ''' <summary>
    ''' Menu on port nodes; ClickedIP is the port's parent IP, and ClickedPort was already set by
    ''' the node click.
    ''' </summary>
    Private Sub ContextMenuStrip2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked

        Try

            FunctionClick(True, ClickedIP, UCase(e.ClickedItem.Tag))

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Treeview "

    Private Sub InitTreeView()
        TreeView1.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' tn is only a holder. Its first child chain has three levels (host/adapter/address label, or
    ''' model/host/IP). Only the highest level missing from the tree is added, together with
    ''' everything below it. If all three levels already exist, nothing is added, so later data for
    ''' the same address label is dropped. Find searches the children of the node found one level
    ''' up by node Name using the holder nodes' Text, so it relies on Name and Text being equal.
    ''' </summary>
    Private Sub AddTreeView(ByVal MyControl As Control, ByVal tn As TreeNode)

        ' Each level is searched only below the node found one level up. If findTN1 is empty, the
        ' If operator returns it unchanged and never indexes element 0. For example, with host
        ' "PC1" present but adapter "NIC-A" missing, findTN2 is empty and the whole NIC-A subtree
        ' is added under PC1.
        Dim findTN1 As TreeNode() = Me.TreeView1.Nodes.Find(tn.Nodes(0).Text, False)
        Dim findTN2 As TreeNode() = If(findTN1.Length = 0, findTN1, findTN1(0).Nodes.Find(tn.Nodes(0).Nodes(0).Text, False))
        Dim findTN3 As TreeNode() = If(findTN2.Length = 0, findTN2, findTN2(0).Nodes.Find(tn.Nodes(0).Nodes(0).Nodes(0).Text, False))

        Try

            ' Exit Try jumps past the other branches straight to EndUpdate.
            If findTN1.Length = 0 Then
                Me.TreeView1.BeginUpdate()
                Me.TreeView1.Nodes.Add(tn.Nodes(0))
                Exit Try
            End If

            If findTN2.Length = 0 Then
                Me.TreeView1.BeginUpdate()
                ' Indexing Nodes with a string looks the node up by its Name, so this only reaches
                ' the node Find matched because Name equals Text in the holder.
                Me.TreeView1.Nodes(tn.Nodes(0).Text).Nodes.Add(tn.Nodes(0).Nodes(0))
            Else

                If findTN3.Length = 0 Then
                    Me.TreeView1.BeginUpdate()
                    Me.TreeView1.Nodes(tn.Nodes(0).Text).Nodes(tn.Nodes(0).Nodes(0).Text).Nodes.Add(tn.Nodes(0).Nodes(0).Nodes(0))
                End If

            End If

        Catch ex As Exception
        End Try

        Me.TreeView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Walks every third-level node, which is the IP node in a model/host/IP branch, and attaches
    ''' the port nodes to each one whose Name equals key. It does so only if that node has no
    ''' descendants yet, so repeated direct answers never duplicate ports. An empty tn adds nothing.
    ''' </summary>
    Private Sub AddTreeNode(ByVal MyControl As Control, ByVal key As String, ByVal tn() As TreeNode)

        Dim Lvl1 As Integer
        Dim Lvl2 As Integer
        Dim Lvl3 As Integer

        Try

            For Lvl1 = 0 To Me.TreeView1.GetNodeCount(False) - 1
                For Lvl2 = 0 To Me.TreeView1.Nodes(Lvl1).GetNodeCount(False) - 1
                    For Lvl3 = 0 To Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).GetNodeCount(False) - 1

                        If Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Name = key Then

                            If Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).GetNodeCount(True) = 0 Then

                                If tn.Count > 0 Then
                                    Me.TreeView1.BeginUpdate()
                                    Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Nodes.AddRange(tn)
                                End If

                            End If

                        End If

                    Next
                Next
            Next

        Catch ex As Exception
        End Try

        Me.TreeView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Removes every third-level node named key. The model and host nodes above it are kept, even
    ''' when they become empty.
    ''' </summary>
    Private Sub DelTreeNode(ByVal MyControl As Control, ByVal key As String)

        Dim Lvl1 As Integer
        Dim Lvl2 As Integer
        Dim Lvl3 As Integer

        Try

            For Lvl1 = 0 To Me.TreeView1.GetNodeCount(False) - 1
                For Lvl2 = 0 To Me.TreeView1.Nodes(Lvl1).GetNodeCount(False) - 1
                    For Lvl3 = 0 To Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).GetNodeCount(False) - 1

                        If Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Name = key Then

                            Me.TreeView1.BeginUpdate()
                            Me.TreeView1.Nodes(Lvl1).Nodes(Lvl2).Nodes(Lvl3).Remove()

                        End If

                    Next
                Next
            Next

        Catch ex As Exception
        End Try

        Me.TreeView1.EndUpdate()

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Try
            ' Keeps a node's own icon when it is selected instead of the TreeView's default
            ' selected image.
            e.Node.SelectedImageKey = e.Node.ImageKey
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Right and left clicks both record ClickedIP and ClickedPort, which the context menus then
    ''' use. A left click also feeds the device into the active MDI child, keyed by its Tag. With no
    ''' children open, ListProgram stays "" and matches no window. Adapter nodes have no Tag, so
    ''' StartsWith throws and the click is ignored.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        Dim ListProgram As String = ""

        Try

            If Me.MdiChildren.Count <> 0 Then
                ListProgram = Me.ActiveMdiChild.Tag
            End If

            ' The "IP" and "PORT" tags are set only by SNMP_CREATE_VIEW_ENTRY and
            ' SNMP_CREATE_NODE_ENTRY. In AKNET_IPAddress "IP" is only the image key, so local
            ' address nodes carry no Tag.
            If e.Node.Tag.StartsWith("IP") = True Then

                ' The node Name is the zone-free key IP, while its Text may still show the "%"
                ' suffix.
                ClickedIP = e.Node.Name
                ClickedPort = ""

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    ' ListProgram is the active child's Tag, so a left click sends the device to
                    ' that window type and reuses the window when one of that type is open.
                    FunctionClick(False, ClickedIP, ListProgram)
                End If

            ElseIf e.Node.Tag.StartsWith("PORT") = True Then

                ' A port node's parent is the IP node created by SNMP_CREATE_VIEW_ENTRY.
                ClickedIP = e.Node.Parent.Name
                ClickedPort = e.Node.Text

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    FunctionClick(False, ClickedIP, ListProgram)
                End If

            End If

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Local netzwork "

    ''' <summary>
    ''' Builds a holder chain host → adapter description → "(index) family" → address and subnet
    ''' leaves. For example, n.Index 3 and n.IPV "IPV4" give the label "(3) IPV4". AddTreeView drops
    ''' a chain whose three levels all exist, so a second address with the same label on that
    ''' adapter adds nothing.
    ''' </summary>
    Private Sub AKNET_IPAddress(ByVal n As AKNIC.sNic, ByVal Host As String) Handles AKNIC.onIPAddressFound

        Try

            Dim IPV As String = "(" & n.Index & ") " & n.IPV
            Dim td As New TreeNode

            td.Nodes.Add(Host, Host, "SYSTEM")
            td.Nodes.Item(Host).Nodes.Add(n.Desc, n.Desc, "NIC")
            td.Nodes.Item(Host).Nodes.Item(n.Desc).Nodes.Add(IPV, IPV, "IP")
            td.Nodes.Item(Host).Nodes.Item(n.Desc).Nodes.Item(IPV).Nodes.Add(n.IP, n.IP, "IP")
            td.Nodes.Item(Host).Nodes.Item(n.Desc).Nodes.Item(IPV).Nodes.Add(n.SN, n.SN, "IP")

            ' Only the first IPv4 address and subnet reported after a clear are kept.
            If n.IPV = "IPV4" Then
                If MyIPV4Address = "" Then
                    MyIPV4Address = n.IP
                End If
                If MyIPV4Subnet = "" Then
                    MyIPV4Subnet = n.SN
                End If
            End If

            ' Extra leaves mark the IPv6 address kinds AKNIC reports for this address.
            If n.IPV = "IPV6" And n.IsIPv6LinkLocal Then
                td.Nodes.Item(Host).Nodes.Item(n.Desc).Nodes.Item(IPV).Nodes.Add("LinkLocal", "LinkLocal", "IP")
            End If
            If n.IPV = "IPV6" And n.IsIPv6SiteLocal Then
                td.Nodes.Item(Host).Nodes.Item(n.Desc).Nodes.Item(IPV).Nodes.Add("SiteLocal", "SiteLocal", "IP")
            End If
            If n.IPV = "IPV6" And n.IsIPv6Multicast Then
                td.Nodes.Item(Host).Nodes.Item(n.Desc).Nodes.Item(IPV).Nodes.Add("Multicast", "Multicast", "IP")
            End If

            ' AKNIC may raise this off the UI thread, so tree changes go through Invoke when
            ' required.
            If TreeView1.InvokeRequired Then
                TreeView1.Invoke(New TreeViewDelegate(AddressOf AddTreeView), TreeView1, td)
            Else
                AddTreeView(TreeView1, td)
            End If

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Remote netzwork "

    ''' <summary>
    ''' Builds a model → host → IP holder chain. The IP node's Name is keyIP, so lookups, deletes
    ''' and port attachment all use the zone-free address. Its Text is orgIP, so a link-local entry
    ''' still shows its zone; for example, "fe80::1%12" is keyed "fe80::1".
    ''' </summary>
    Private Sub SNMP_CREATE_VIEW_ENTRY(ByVal m As AKSNMP.sModel, ByVal keyIP As String, ByVal orgIP As String)

        Dim td As TreeNode
        Dim MyHint As String

        Try

            td = New TreeNode

            ' Hint language follows AKInfo.IsGermany.
            If AKInfo.IsGermany Then
                MyHint = "Weitere Optionen anzeigen: rechte Maustaste" & vbNewLine & "IP-Adresse in Programmen verwenden: linke Maustaste"
            Else
                MyHint = "More options,click right button." & vbNewLine & "To use this IP-Address in programs, click left button"
            End If

            td.Nodes.Add(m.Model, m.Model, m.ModelIcon)
            ' The MODEL, HOST and IP tags drive TreeView1_NodeMouseClick. Only the IP node gets
            ' ContextMenuStrip1 and the hint.
            td.Nodes.Item(0).Tag = "MODEL"
            td.Nodes.Item(m.Model).Nodes.Add(m.Host, m.Host, m.ModelIcon)
            td.Nodes.Item(m.Model).Nodes.Item(0).Tag = "HOST"
            td.Nodes.Item(m.Model).Nodes.Item(m.Host).Nodes.Add(keyIP, orgIP, m.DeviceIcon)
            td.Nodes.Item(m.Model).Nodes.Item(m.Host).Nodes.Item(0).Tag = "IP"
            td.Nodes.Item(m.Model).Nodes.Item(m.Host).Nodes.Item(0).ContextMenuStrip = Me.ContextMenuStrip1
            td.Nodes.Item(m.Model).Nodes.Item(m.Host).Nodes.Item(0).ToolTipText = MyHint

            If TreeView1.InvokeRequired Then
                TreeView1.Invoke(New TreeViewDelegate(AddressOf AddTreeView), TreeView1, td)
            Else
                AddTreeView(TreeView1, td)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Creates one node per entry of m.NPorts, named Port1, Port2 and so on, with the port text
    ''' from the model. They are built under a temporary parent, copied into an array, and attached
    ''' by AddTreeNode below the node named keyIP.
    ''' </summary>
    Private Sub SNMP_CREATE_NODE_ENTRY(ByVal m As AKSNMP.sModel, ByVal keyIP As String)

        Dim n As Integer
        Dim prt As TreeNode
        Dim td() As TreeNode
        Dim MyHint As String

        Try

            prt = New TreeNode

            If AKInfo.IsGermany Then
                MyHint = "Diesen Port in XTConnect und VirtualCom verwenden: linke Maustaste"
            Else
                MyHint = "To use this port in XTConnect und VirtualCom, click left button"
            End If
            ' With no ports, ReDim td(-1) gives an empty array, so AddTreeNode adds nothing.
            ReDim td(m.NPorts.Length - 1)

            If m.NPorts.Length > 0 Then
                For n = 1 To m.NPorts.Length
                    prt.Nodes.Add("Port" & n, m.NPorts(n - 1), "COM")
                    prt.Nodes(n - 1).Tag = "PORT"
                    prt.Nodes(n - 1).ToolTipText = MyHint
                    prt.Nodes(n - 1).ContextMenuStrip = Me.ContextMenuStrip2
                Next
                prt.Nodes.CopyTo(td, 0)
            End If

            If TreeView1.InvokeRequired Then
                TreeView1.Invoke(New TreeNodeDelegate(AddressOf AddTreeNode), TreeView1, keyIP, td)
            Else
                AddTreeNode(TreeView1, keyIP, td)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Callback set on the SCAN and UPDATE windows. Such an answer already comes from a directed
    ''' query, so it is marked Reachable and gets its view entry and ports at once, with no
    ''' SNMP_DIRECT round. A known IP is ignored.
    ''' </summary>
    Private Sub SNMP_Query_DataArrival(ByVal m As AKSNMP.sModel, ByVal IP As String)

        Dim OrgIP As String = IP

        ' Removes a zone suffix, so "fe80::1%12" becomes "fe80::1". m.IP is updated before m is
        ' stored, so the stored model carries the same key.
        If IP.Contains("%") Then
            Dim words As String() = IP.Split("%"c)
            IP = Trim(words(0))
            m.IP = IP
        End If

        If ProductTable.Contains(IP) Then
            Return
        End If

        m.Reachable = True
        ProductTable.Add(IP, m)
        SNMP_CREATE_VIEW_ENTRY(m, IP, OrgIP)
        SNMP_CREATE_NODE_ENTRY(m, IP)

    End Sub


    ''' <summary>
    ''' A poll answer only registers the device and its branch, without ports and without Reachable.
    ''' The follow-up unicast ping makes SNMP_DIRECT_DataArrival complete the entry. Already known
    ''' IPs return early, so each device is queried directly once per table lifetime.
    ''' </summary>
    Private Sub SNMP_POLL_DataArrival(ByVal m As AKSNMP.sModel, ByVal IP As String) Handles SNMP_POLL.onDataArrival

        Dim OrgIP As String
        Dim words() As String

        Try

            OrgIP = IP

            If IP.Contains("%") Then

                words = IP.Split("%"c)
                IP = Trim(words(0))
                m.IP = IP

            End If

            If ProductTable.Contains(IP) Then
                Return
            End If

            ProductTable.Add(IP, m)
            SNMP_CREATE_VIEW_ENTRY(m, IP, OrgIP)

            ' A colon in the zone-free address marks IPv6, so the direct query uses the same
            ' family the device answered on.
            If IP.Contains(":") Then
                If SNMP_DIRECT.SupportIPv6 And BUTTON_IPV6.Checked = True Then
                    SNMP_DIRECT.PingV6(IP)
                End If
            Else
                If SNMP_DIRECT.SupportIPv4 And BUTTON_IPV4.Checked = True Then
                    SNMP_DIRECT.PingV4(IP)
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handles the unicast answers, each marked Reachable, which XTUpdate requires. For an unknown IP
    ''' it creates the view entry and ports. For a known IP it replaces the table entry.
    ''' Ports are added only if the IP node has none yet.
    ''' </summary>
    Private Sub SNMP_DIRECT_DataArrival(ByVal m As AKSNMP.sModel, ByVal IP As String) Handles SNMP_DIRECT.onDataArrival

        Dim OrgIP As String
        Dim words() As String

        Try

            OrgIP = IP

            If IP.Contains("%") Then
                words = IP.Split("%"c)
                IP = Trim(words(0))
                m.IP = IP
            End If

            If Not ProductTable.Contains(IP) Then

                m.Reachable = True
                ProductTable.Add(IP, m)
                SNMP_CREATE_VIEW_ENTRY(m, IP, OrgIP)
                SNMP_CREATE_NODE_ENTRY(m, IP)

            Else

                'aktuallisieren
                ProductTable.Remove(IP)
                m.Reachable = True
                ProductTable.Add(IP, m)
                ' No new view entry is made because the branch already exists. AddTreeNode skips
                ' the IP node if it already has ports.
                SNMP_CREATE_NODE_ENTRY(m, IP)

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Repeats one poll round per enabled family while BUTTON_POLL is checked.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If BUTTON_POLL.Checked Then
            If SNMP_POLL.SupportIPv4 And BUTTON_IPV4.Checked = True Then
                SNMP_POLL.PingV4(My.Settings.PollAddressIPv4)
            End If
            If SNMP_POLL.SupportIPv6 And BUTTON_IPV6.Checked = True Then
                SNMP_POLL.PingV6(My.Settings.PollAddressIPv6)
            End If
        End If
    End Sub

#End Region

#Region " Window "

    ''' <summary>
    ''' Opens, reuses or replaces the child window named by Prg, then gives it the model stored for
    ''' IP. With Reload = False, Reload turns True again unless an open child's Tag equals Prg. Only
    ''' while it stays True are non-matching windows closed, except CONNECT, SERIAL and VCOM. For
    ''' example, children [BROWSER, CONNECT] with Prg "CONNECT" close BROWSER and then reuse
    ''' CONNECT, while [CONNECT, BROWSER] keeps both.
    ''' </summary>
    Private Sub FunctionClick(ByVal Reload As Boolean, ByVal IP As String, ByVal Prg As String)

        Try

            '-> unload windows    -> Before new Instance!!
            If Reload Then
                For Each iForm As Form In Me.MdiChildren
                    iForm.Close()
                Next
            Else

                Reload = True
                For Each iForm As Form In Me.MdiChildren
                    If UCase(Prg) = iForm.Tag Then
                        Reload = False
                    ElseIf Reload Then

                        If iForm.Tag <> "CONNECT" And iForm.Tag <> "SERIAL" And iForm.Tag <> "VCOM" Then
                            iForm.Close()
                        End If

                    End If
                Next

            End If

            Dim m As New AKSNMP.sModel

            ' GetEntry fills m ByRef from ProductTable; if no key matches, m stays as newly
            ' created.
            GetEntry(IP, m)

            '-> load new windows
            If Prg = "BROWSER" Then

                If Reload Then

                    ' Opening the browser also maximizes the main window.
                    Me.WindowState = FormWindowState.Maximized
                    Me.XTBrowser = New XTBrowser
                    Me.XTBrowser.Icon = Me.Icon
                    Me.XTBrowser.Tag = "BROWSER"
                    Me.XTBrowser.StartPosition = FormStartPosition.Manual
                    Me.XTBrowser.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.XTBrowser.MaximizeBox = False
                    Me.XTBrowser.MinimizeBox = False
                    Me.XTBrowser.MdiParent = Me
                    Me.XTBrowser.Width = 800
                    Me.XTBrowser.Height = 600
                    Me.XTBrowser.Show()
                    Me.XTBrowser.Refresh()
                    Me.LayoutMdi(MdiLayout.TileHorizontal)
                End If

                If m.IP IsNot Nothing Then
                    Me.XTBrowser.ChangeValue(m)
                End If

            ElseIf Prg = "TELNET" Then

                If Reload Then

                    Me.XTTelnet = New XTTelnet
                    Me.XTTelnet.Icon = Me.Icon
                    Me.XTTelnet.Tag = "TELNET"
                    Me.XTTelnet.StartPosition = FormStartPosition.Manual
                    Me.XTTelnet.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.XTTelnet.MaximizeBox = False
                    Me.XTTelnet.MinimizeBox = False
                    Me.XTTelnet.MdiParent = Me
                    Me.XTTelnet.Width = 800
                    Me.XTTelnet.Height = 600
                    Me.XTTelnet.Show()
                    Me.XTTelnet.Refresh()

                End If

                If m.IP IsNot Nothing Then
                    Me.XTTelnet.ChangeValue(m)
                End If

            ElseIf Prg = "SETIP" Then

                If Reload Then

                    Me.XTSetIPv4 = New XTSetIPV4
                    Me.XTSetIPv4.Icon = Me.Icon
                    ' The address is copied only when the window is created; later refreshes do
                    ' not reach an open window.
                    Me.XTSetIPv4.MyIPV4Address = Me.MyIPV4Address
                    Me.XTSetIPv4.Tag = "SETIP"
                    Me.XTSetIPv4.StartPosition = FormStartPosition.Manual
                    Me.XTSetIPv4.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    Me.XTSetIPv4.MaximizeBox = False
                    Me.XTSetIPv4.MinimizeBox = False
                    Me.XTSetIPv4.MdiParent = Me
                    Me.XTSetIPv4.Show()
                    Me.XTSetIPv4.Refresh()

                End If

                If m.IP IsNot Nothing Then
                    Me.XTSetIPv4.ChangeValue(m)
                End If

            ElseIf Prg = "SCAN" Then

                If Reload Then

                    Me.XTScanIPv4 = New XTScanIPv4
                    Me.XTScanIPv4.Icon = Me.Icon
                    Me.XTScanIPv4.MyIPV4Address = Me.MyIPV4Address
                    Me.XTScanIPv4.Tag = "SCAN"
                    Me.XTScanIPv4.StartPosition = FormStartPosition.Manual
                    Me.XTScanIPv4.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    Me.XTScanIPv4.MaximizeBox = False
                    Me.XTScanIPv4.MinimizeBox = False
                    Me.XTScanIPv4.MdiParent = Me
                    '-> event
                    Me.XTScanIPv4.onDataArrival = New XTScanIPv4.MyCallback(AddressOf SNMP_Query_DataArrival)

                    Me.XTScanIPv4.Show()
                    Me.XTScanIPv4.Refresh()
                End If

            ElseIf Prg = "UPDATE" Then

                If Reload Then

                    Me.XTUpdate = New XTUpdate
                    Me.XTUpdate.Icon = Me.Icon
                    Me.XTUpdate.Tag = "UPDATE"
                    Me.XTUpdate.StartPosition = FormStartPosition.Manual
                    Me.XTUpdate.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.XTUpdate.MaximizeBox = False
                    Me.XTUpdate.MinimizeBox = False
                    '-> event
                    Me.XTUpdate.onDataArrival = New XTUpdate.MyCallback(AddressOf SNMP_Query_DataArrival)
                    Me.XTUpdate.MdiParent = Me
                    Me.XTUpdate.Width = 800
                    Me.XTUpdate.Height = 600
                    Me.XTUpdate.Show()
                    Me.XTUpdate.Refresh()

                End If

                If m.IP IsNot Nothing Then
                    ' Only models marked Reachable by a direct or queried answer are sent;
                    ' poll-only entries are skipped.
                    If m.Reachable Then
                        Me.XTUpdate.ChangeValue(m)
                    End If
                End If

            ElseIf Prg = "CONNECT" Then

                If Reload Then

                    Me.XTConnect = New XTConnect
                    Me.XTConnect.Icon = Me.Icon
                    Me.XTConnect.Tag = "CONNECT"
                    Me.XTConnect.StartPosition = FormStartPosition.WindowsDefaultLocation
                    Me.XTConnect.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.XTConnect.MaximizeBox = False
                    Me.XTConnect.MinimizeBox = False
                    Me.XTConnect.MdiParent = Me
                    Me.XTConnect.Width = 800
                    Me.XTConnect.Height = 600
                    Me.XTConnect.Show()
                    Me.XTConnect.Refresh()

                End If

                ' CONNECT takes the clicked IP and port strings rather than the model. It gets
                ' them only after a port node click and only when that IP is in the table.
                If ClickedPort <> "" Then

                    If m.IP IsNot Nothing Then
                        Me.XTConnect.ChangeValue(ClickedIP, ClickedPort)
                    End If

                End If

            ElseIf Prg = "SERIAL" Then

                If Reload Then

                    Me.XTSerial = New XTSerial
                    Me.XTSerial.Icon = Me.Icon
                    Me.XTSerial.Tag = "SERIAL"
                    Me.XTSerial.StartPosition = FormStartPosition.WindowsDefaultLocation
                    Me.XTSerial.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.XTSerial.MaximizeBox = False
                    Me.XTSerial.MinimizeBox = False
                    Me.XTSerial.MdiParent = Me
                    Me.XTSerial.Width = 800
                    Me.XTSerial.Height = 600
                    Me.XTSerial.Show()
                    Me.XTSerial.Refresh()

                End If

            ElseIf Prg = "ABOUT" Then

                If Reload Then

                    ' XTAbout is used through its default form instance rather than a new object
                    ' like the other windows.
                    XTAbout.Tag = "ABOUT"
                    XTAbout.StartPosition = FormStartPosition.Manual
                    XTAbout.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    XTAbout.MaximizeBox = False
                    XTAbout.MinimizeBox = False
                    XTAbout.MdiParent = Me
                    XTAbout.Show()
                    XTAbout.Refresh()

                End If

            ElseIf Prg = "VCOM" Then

                If Reload Then

                    Me.XTVCom = New XTVCom

                    Me.XTVCom.Icon = Me.Icon
                    Me.XTVCom.Tag = "VCOM"
                    Me.XTVCom.StartPosition = FormStartPosition.Manual
                    Me.XTVCom.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.XTVCom.MaximizeBox = False
                    Me.XTVCom.MinimizeBox = False
                    Me.XTVCom.MdiParent = Me
                    Me.XTVCom.Show()
                    Me.XTVCom.Refresh()

                End If

                ' VCOM needs a clicked port, a model flagged AKProduct and a known IP.
                If Not ClickedPort = "" And m.AKProduct And m.IP IsNot Nothing Then
                    Me.XTVCom.ChangeValue(ClickedPort, m)
                End If

            End If

            ' With two or more children, the place button shows PLACE2 and the windows are tiled.
            If Me.MdiChildren.Count > 1 Then

                Me.BUTTON_PLACE.Image = Me.ImageList24.Images("PLACE2")
                Me.LayoutMdi(MdiLayout.TileHorizontal)
                Me.Refresh()

            Else
                Me.BUTTON_PLACE.Image = Me.ImageList24.Images("PLACE1")
            End If

        Catch ex As Exception
            ' Unlike the other handlers, failures here are shown to the user.
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region " Callback "

    ''' <summary>
    ''' Raised by the UPDATE and SETIP windows. It drops the IP node and its ports from the tree,
    ''' then the table entry, so the next poll answer from that IP is treated as new.
    ''' </summary>
    Public Sub DeleteEntry(ByVal Key As String) Handles XTUpdate.onDeleteEntry, XTSetIPv4.onDeleteEntry

        Try
            DelTreeNode(TreeView1, Key)
            ProductTable.Remove(Key)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Scans ProductTable and copies the value whose key equals Key into m; the first match ends
    ''' the scan. Also serves the UPDATE window's onGetEntry requests.
    ''' </summary>
    Public Sub GetEntry(ByVal Key As String, ByRef m As AKSNMP.sModel) Handles XTUpdate.onGetEntry
        Dim dt As DictionaryEntry
        Dim dtEnum As IDictionaryEnumerator = ProductTable.GetEnumerator()
        While dtEnum.MoveNext()
            dt = dtEnum.Current
            If dt.Key = Key Then
                m = dt.Value
                Exit While
            End If
        End While
    End Sub

    Public Sub MDI_Closed() Handles XTUpdate.onFormClosed, XTSetIPv4.onFormClosed, XTBrowser.onFormClosed, XTTelnet.onFormClosed, XTConnect.onFormClosed, XTSerial.onFormClosed, XTVCom.onFormClosed, XTScanIPv4.onFormClosed
        ' Falls back to the single-window image when the child count is at most two at the moment
        ' a child reports closing.
        If Me.MdiChildren.Count <= 2 Then
            Me.BUTTON_PLACE.Image = Me.ImageList24.Images("PLACE1")
        End If
    End Sub

    Private Sub CustomConfiguration()

        ' The MDI client area takes the form's background color.
        For Each ctrl As Control In Me.Controls
            If TypeOf (ctrl) Is MdiClient Then
                ctrl.BackColor = Me.BackColor
            End If
        Next

        Try
            Me.BUTTON_EXIT.Image = ImageList24.Images("EXIT")
            Me.BUTTON_HELP.Image = ImageList24.Images("HELP")
            Me.BUTTON_BROWSER.Image = ImageList24.Images("BROWSER")
            Me.BUTTON_TELNET.Image = ImageList24.Images("TELNET")
            Me.BUTTON_UPDATE.Image = ImageList24.Images("UPDATE")
            Me.BUTTON_SETIP.Image = ImageList24.Images("SETIP")
            Me.BUTTON_ABOUT.Image = ImageList24.Images("ABOUT")
            Me.BUTTON_CONNECT.Image = ImageList24.Images("CONNECT")
            Me.BUTTON_SERIAL.Image = ImageList24.Images("SERIAL")
            Me.BUTTON_PLACE.Image = ImageList24.Images("PLACE1")
            Me.BUTTON_IPV4.Image = Me.ImageList24.Images("IPV")
            Me.BUTTON_IPV6.Image = Me.ImageList24.Images("IPV")
            Me.BUTTON_POLL.Image = Me.ImageList24.Images("POLL")
            Me.BUTTON_REFRESH.Image = Me.ImageList24.Images("REFRESH")
            Me.BUTTON_SCAN.Image = Me.ImageList24.Images("SCAN")
        Catch ex As Exception
        End Try


        ' The VCOM button is shown only when a ServiceController for "VirtualComService" reports a
        ' non-empty service name. Any exception during the check leaves the button as it was.
        Try
            Dim TestService As New ServiceProcess.ServiceController("VirtualComService")
            If TestService.ServiceName <> "" Then
                Me.BUTTON_VCOM.Image = Me.ImageList24.Images("VCOM")
                Me.BUTTON_VCOM.Visible = True
            End If
            TestService.Dispose()
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Help "
    ''' <summary>
    ''' Relative file name, passed unchanged to Help.ShowHelp.
    ''' </summary>
    Dim HelpFile As String = "xtadmin.chm"

    ''' <summary>
    ''' Opens the help table of contents from F1 or the help button; errors are ignored.
    ''' </summary>
    Private Sub ShowMyHelp()
        Try
            System.Windows.Forms.Help.ShowHelp(Me, HelpFile, HelpNavigator.TableOfContents)
        Catch ex As Exception
        End Try
    End Sub
#End Region


End Class
