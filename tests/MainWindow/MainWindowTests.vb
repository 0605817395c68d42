Imports System.Net
Imports System.Reflection
Imports ObbeVan
Imports MainWindow = XTAdminXXL.XTAdminXXL

''' <summary>
''' The main window of the program this assembly is built for (XTAdminXXL/Black or XTAdminXXL/White; Black shows the logo).
''' </summary>
<Collection("Devices")>
Public Class MainWindowTests

    Private Shared ReadOnly Devices As String() = {"127.0.0.2", "127.0.0.3", "127.0.0.4", "127.0.0.5", "127.0.0.6", "127.0.0.7", "127.0.0.8"}

    ''' <summary>
    ''' Searches the whole tree, children included, for a node keyed Key. It returns Nothing when
    ''' there is none, and the first match when the key occurs more than once.
    ''' </summary>
    Private Shared Function Node(ByVal Main As MainWindow, ByVal Key As String) As TreeNode
        Return Main.TreeView1.Nodes.Find(Key, True).FirstOrDefault()
    End Function

    ''' <summary>
    ''' A device counts as listed only once its node also has children, its ports, so half-built
    ''' entries do not pass. It gives up and returns False after 10 seconds.
    ''' </summary>
    Private Shared Function AllDevicesListed(ByVal Main As MainWindow) As Boolean
        Return DeviceFixture.WaitFor(Function() Devices.All(Function(IP) Node(Main, IP) IsNot Nothing AndAlso Node(Main, IP).Nodes.Count > 0), 10)
    End Function

    ''' <summary>
    ''' Calls a non-public instance method of the main window by name through reflection, so tests
    ''' can fire its event handlers without real input.
    ''' </summary>
    Private Shared Sub Run(ByVal Main As MainWindow, ByVal Name As String, ByVal ParamArray Arguments() As Object)
        GetType(MainWindow).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, Arguments)
    End Sub

    ''' <summary>
    ''' Builds a single click at (0, 0) on Clicked and hands it to the tree's click handler with the
    ''' tree as sender.
    ''' </summary>
    Private Shared Sub ClickNode(ByVal Main As MainWindow, ByVal Clicked As TreeNode, ByVal Button As MouseButtons)
        Run(Main, "TreeView1_NodeMouseClick", Main.TreeView1, New TreeNodeMouseClickEventArgs(Clicked, Button, 1, 0, 0))
    End Sub

    ''' <summary>
    ''' Picks the first item whose Tag equals Tag; First throws if none does. It then raises
    ''' ItemClicked through the protected OnItemClicked, which is the event the menu's handlers
    ''' listen to.
    ''' </summary>
    Private Shared Sub ClickMenu(ByVal Menu As ContextMenuStrip, ByVal Tag As String)
        Dim Item As ToolStripItem = Menu.Items.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = Tag)
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Menu, New Object() {New ToolStripItemClickedEventArgs(Item)})
    End Sub

    ''' <summary>
    ''' Single throws unless exactly one MDI child of type T is open, so each call also checks that
    ''' a window was reused rather than opened twice.
    ''' </summary>
    Private Shared Function Child(Of T As Form)(ByVal Main As MainWindow) As T
        Return Main.MdiChildren.OfType(Of T).Single()
    End Function

    <Fact>
    Public Sub MainWindowListsAdaptersAndDevices()
        ' Waits for any logo left by an earlier test to close, so the single-logo check below
        ' counts only this window's logo.
        Assert.True(DeviceFixture.WaitFor(Function() Not Application.OpenForms.OfType(Of AKHelp.Logo).Any()))
        Using Main As New MainWindow()
            Main.Show()
#If LOGO Then
            Assert.Single(Application.OpenForms.OfType(Of AKHelp.Logo))
#End If
            Dim Info As New AKHelp.Info()
            Assert.Equal(Info.GetOSName() & " " & Info.GetOSArchitecture(), Main.LabelOS.Text)
            Dim Adapters As Integer = 0
            ' Lists the adapters independently of the window. For each address found, the tree
            ' must hold the path host, description, "(index) " plus IP version, IP; for example,
            ' index 3 gives a child text starting "(3) ".
            Dim NIC As New SolveTro.AKNIC()
            AddHandler NIC.onIPAddressFound, Sub(n, Host)
                                                 Assert.NotNull(Main.TreeView1.Nodes(Host).Nodes(n.Desc).Nodes("(" & n.Index & ") " & n.IPV).Nodes(n.IP))
                                                 Adapters += 1
                                             End Sub
            NIC.Init()
            Assert.NotEqual(0, Adapters)

            Assert.True(AllDevicesListed(Main))
            ' Devices sit under their model name and then a group name, keyed by IP, with their
            ' ports as children.
            Dim Pico As TreeNode = Main.TreeView1.Nodes("XT-PICO-XXL").Nodes("Lab").Nodes("127.0.0.2")
            Assert.Equal({"1002", "1003"}, Pico.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal("IP", Pico.Tag)
            Assert.StartsWith("More options", Pico.ToolTipText)
            Assert.Same(Main.ContextMenuStrip1, Pico.ContextMenuStrip)
            Assert.Same(Main.ContextMenuStrip2, Pico.Nodes(0).ContextMenuStrip)
            Assert.Null(Node(Main, "::1"))
            Assert.Same(Node(Main, "127.0.0.8"), Main.TreeView1.Nodes("XT-PICO-XXL").Nodes("Office").Nodes("127.0.0.8"))

            ' Refresh empties the tree at once, before the devices answer again.
            Main.BUTTON_REFRESH.PerformClick()
            Assert.Null(Node(Main, "127.0.0.2"))
            Assert.True(AllDevicesListed(Main))

            ' The IPv6 loopback appears only after IPv6 is switched on and the tree is refreshed.
            ' It sits two levels below a COMPOINT-XXL node.
            Main.BUTTON_IPV6.PerformClick()
            Main.BUTTON_REFRESH.PerformClick()
            Assert.True(DeviceFixture.WaitFor(Function() Node(Main, "::1") IsNot Nothing) And AllDevicesListed(Main))
            Assert.Equal("COMPOINT-XXL", Node(Main, "::1").Parent.Parent.Text)
            ' The condition is always False, so this only pumps messages for one second and lets
            ' late answers be handled.
            DeviceFixture.WaitFor(Function() False, 1)

            Main.BUTTON_POLL.PerformClick()
            Main.BUTTON_REFRESH.PerformClick()
            ' Timer1's tick is fired by hand after Poll and Refresh. After 1.5 seconds the tree
            ' must hold a single top-level node.
            Run(Main, "Timer1_Tick", Main.Timer1, EventArgs.Empty)
            DeviceFixture.WaitFor(Function() False, 1.5)
            Assert.Equal(1, Main.TreeView1.Nodes.Count)
#If LOGO Then
            Assert.True(DeviceFixture.WaitFor(Function() Not Application.OpenForms.OfType(Of AKHelp.Logo).Any()))
#End If
            Main.BUTTON_EXIT.PerformClick()
            Assert.True(Main.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub GermanUserInterfaceGetsGermanHints()
        ' The culture is restored in Finally so later tests, which run one at a time on this
        ' thread, keep their own UI culture.
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("de-DE")
        Try
            Using Main As New MainWindow()
                Main.Show()
                Assert.True(AllDevicesListed(Main))
                Assert.StartsWith("Weitere Optionen anzeigen", Node(Main, "127.0.0.2").ToolTipText)
                Assert.StartsWith("Diesen Port", Node(Main, "127.0.0.2").Nodes(0).ToolTipText)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub ButtonsAndMenusOpenTheirWindowsWithTheClickedDevice()
        ' Maps toolbar button names to the MDI window type each one must open.
        Dim Windows As New Dictionary(Of String, Type) From {
            {"BUTTON_SCAN", GetType(XTScanIPv4)}, {"BUTTON_SETIP", GetType(XTSetIPV4)}, {"BUTTON_TELNET", GetType(XTTelnet)},
            {"BUTTON_BROWSER", GetType(XTBrowser)}, {"BUTTON_CONNECT", GetType(XTConnect)}, {"BUTTON_SERIAL", GetType(XTSerial)},
            {"BUTTON_UPDATE", GetType(XTUpdate)}, {"BUTTON_VCOM", GetType(VirtualComServer.XTVCom)}, {"BUTTON_ABOUT", GetType(XTAdminXXL.XTAbout)}}
        Using Main As New MainWindow()
            Main.Show()
            Assert.True(AllDevicesListed(Main))
            For Each Button As ToolStripItem In Main.ToolStrip1.Items.Cast(Of ToolStripItem).Concat(Main.ToolStrip2.Items.Cast(Of ToolStripItem))
                ' Hidden buttons and buttons without an entry in the map are skipped.
                If Not Button.Available Or Not Windows.ContainsKey(Button.Name) Then Continue For
                DeviceFixture.CloseDialogs(Sub() Button.PerformClick())
                ' The window's Tag is the button name without its first seven characters; for
                ' example, "BUTTON_SCAN" gives "SCAN".
                Assert.Contains(Main.MdiChildren, Function(f) f.GetType() Is Windows(Button.Name) And f.Tag = Button.Name.Substring(7))
            Next
            Dim Scan As XTScanIPv4 = Child(Of XTScanIPv4)(Main)
            Assert.Equal(Scan.MyIPV4Address.Substring(0, Scan.MyIPV4Address.LastIndexOf(".")) & ".254", Scan.TextBoxEnd.Text)
            ' A second click on About must bring up the same window, since Child requires exactly
            ' one.
            Main.BUTTON_ABOUT.PerformClick()
            Assert.Equal("About XTAdminXXL", Child(Of XTAdminXXL.XTAbout)(Main).Text)

            ' A right click selects the device for the SETIP menu item. The later left click on
            ' another device must retarget the same window instead of opening a new one.
            ClickNode(Main, Node(Main, "127.0.0.2"), MouseButtons.Right)
            ClickMenu(Main.ContextMenuStrip1, "SETIP")
            Dim SetIP As XTSetIPV4 = Child(Of XTSetIPV4)(Main)
            Assert.Equal("127.0.0.2", SetIP.LabelIPValue.Text)
            ClickNode(Main, Node(Main, "127.0.0.4"), MouseButtons.Left)
            Assert.Same(SetIP, Child(Of XTSetIPV4)(Main))
            Assert.Equal("127.0.0.4", SetIP.LabelIPValue.Text)

            ClickMenu(Main.ContextMenuStrip1, "BROWSER")
            Assert.Equal("Browser - http://127.0.0.4/", Child(Of XTBrowser)(Main).Text)
            ClickMenu(Main.ContextMenuStrip1, "TELNET")
            Assert.Equal("127.0.0.4", Child(Of XTTelnet)(Main).ComboAddress.Text)

            ' Port nodes are keyed "Port" plus their position, and the port menu passes both the
            ' address and the port number.
            ClickNode(Main, Node(Main, "127.0.0.3").Nodes("Port2"), MouseButtons.Right)
            ClickMenu(Main.ContextMenuStrip2, "CONNECT")
            ' The toolbar loop already opened an XTConnect, so Child would fail here; First is
            ' used instead.
            Dim Connect As XTConnect = Main.MdiChildren.First(Function(f) f.GetType() Is GetType(XTConnect))
            Assert.Equal("127.0.0.3 1003", Connect.ComboAddress.Text & " " & Connect.ComboPort.Text)

            Main.DeleteEntry("127.0.0.5")
            Assert.Null(Node(Main, "127.0.0.5"))
            ' DeleteEntry must also drop the key from the private ProductTable, read by
            ' reflection, while leaving the other devices in it.
            Dim Table As Hashtable = GetType(MainWindow).GetField("ProductTable", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main)
            Assert.False(Table.ContainsKey("127.0.0.5"))
            Assert.True(Table.ContainsKey("127.0.0.4"))
        End Using
    End Sub
End Class
