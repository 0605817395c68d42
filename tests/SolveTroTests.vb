Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.NetworkInformation
Imports SolveTro

''' <summary>
''' Sharing the "Devices" collection with VirtualComServerTests makes xUnit run these tests one
''' after another rather than in parallel with that class.
''' </summary>
<Collection("Devices")>
Public Class SolveTroTests
    Implements IDisposable

    ''' <summary>
    ''' Holds the latest model per answering address; it is concurrent because tests poll it through
    ''' DeviceFixture.WaitFor while event handlers write to it.
    ''' </summary>
    Private ReadOnly Replies As New ConcurrentDictionary(Of String, AKSNMP.sModel)
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so each test gets its own AKSNMP, Replies
    ''' map and disconnect count.
    ''' </summary>
    Private WithEvents SNMP As New AKSNMP()
    Private Disconnects As Integer

    Private Sub SNMP_onDataArrival(ByVal Model As AKSNMP.sModel, ByVal IP As String) Handles SNMP.onDataArrival
        ' A later reply from the same address overwrites the earlier one.
        Replies(IP) = Model
    End Sub

    Private Sub SNMP_onDisconnect() Handles SNMP.onDisconnect
        ' CloseEndsTheOpenSocketsOnly relies on this count to see how many Close calls actually
        ' ended something.
        Disconnects += 1
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SNMP.Close()
    End Sub

    ''' <summary>
    ''' Pings one address, waits until a reply keyed by that address is stored, and fails with the
    ''' address in the message on timeout. A reply already in Replies satisfies the wait at once, so
    ''' a fresh answer for the same address needs Replies cleared first.
    ''' </summary>
    Private Function Query(ByVal IP As String) As AKSNMP.sModel
        SNMP.Ping(IP)
        Assert.True(DeviceFixture.WaitFor(Function() Replies.ContainsKey(IP)), "no reply from " & IP)
        Return Replies(IP)
    End Function

    ''' <summary>
    ''' Each row is one device family: Ports is the expected length of NPorts and Product the
    ''' expected AKProduct flag.
    ''' </summary>
    <Theory>
    <InlineData("127.0.0.2", "XT-PICO-XXL", "XT-PICO", 2, True)>
    <InlineData("127.0.0.3", "NORNERIO-CUSTOMER-XXR", "ANDERE", 2, True)>
    <InlineData("127.0.0.4", "NORNERIO-COMPOINT-II-AS", "COMPOINT-AS", 2, True)>
    <InlineData("127.0.0.5", "PRINTER", "PRINTER", 1, False)>
    <InlineData("127.0.0.6", "UNKNOWN", "UNKNOWN", 1, False)>
    Public Sub PingV4DecodesEachFamily(ByVal IP As String, ByVal Model As String, ByVal Icon As String, ByVal Ports As Integer, ByVal Product As Boolean)
        Dim m As AKSNMP.sModel = Query(IP)
        Assert.Equal(Model, m.Model)
        Assert.Equal(Icon, m.ModelIcon)
        Assert.Equal(Ports, m.NPorts.Length)
        Assert.Equal(Product, m.AKProduct)
        Assert.Equal(IP, m.IP)
        Assert.Equal(6, m.MAC.Length)
        Assert.Equal(CInt(Split(IP, ".")(3)), AscW(m.MAC(5)))
        If Product Then
            Assert.Matches("^R[0-9.]+$", m.Release)
            Assert.Matches("^V[0-9.]+$", m.Version)
            Assert.NotEqual(m.Host, m.Description)
        Else
            Assert.Equal(m.Description, m.Host)
            Assert.Equal("", m.Release)
        End If
    End Sub

    <Fact>
    Public Sub XXLDeviceKeepsCaseOfNamesAndSetsUpdateFilter()
        Dim m As AKSNMP.sModel = Query("127.0.0.7")
        Assert.Equal("XT-NANO-XXL", m.Model)
        Assert.Equal("Bench", m.Host)
        Assert.Equal("nano-7", m.Device)
        Assert.Equal("*.REL", m.UpdateFile)
        Assert.Equal(New String() {"1002", "1003"}, m.NPorts)
    End Sub

    <Fact>
    Public Sub BroadcastReachesEveryDevice()
        SNMP.PingV4("127.255.255.255")
        Dim All As String() = {"127.0.0.2", "127.0.0.3", "127.0.0.4", "127.0.0.5", "127.0.0.6", "127.0.0.7", "127.0.0.8"}
        Assert.True(DeviceFixture.WaitFor(Function() All.All(Function(IP) Replies.ContainsKey(IP))), String.Join(" ", Replies.Keys))
    End Sub

    <Fact>
    Public Sub PingV6ReachesTheDeviceOnLoopback()
        Dim m As AKSNMP.sModel = Query("::1")
        Assert.Equal("COMPOINT-XXL", m.Model)
        Assert.Equal("compoint-8", m.Device)
    End Sub

    <Fact>
    Public Sub CloseEndsTheOpenSocketsOnly()
        Query("127.0.0.2")
        ' The second Close finds nothing open, so the count stays at 1.
        SNMP.Close()
        SNMP.Close()
        Assert.Equal(1, Disconnects)
        Replies.Clear()
        ' A new Query after Close shows the same AKSNMP can ping again, and its Close adds exactly
        ' one more disconnect.
        Query("127.0.0.3")
        SNMP.Close()
        Assert.Equal(2, Disconnects)
    End Sub

    <Fact>
    Public Sub AKNICReportsEveryHostAddressAnAdapterHolds()
        Dim Found As New List(Of String)
        Dim NIC As New AKNIC()
        ' Only IPv4 reports are kept, formatted in the same field order that Expected is built in
        ' below.
        AddHandler NIC.onIPAddressFound, Sub(n, Host) If n.IPV = "IPV4" Then Found.Add(n.IP & " " & n.SN & " " & n.Desc & " " & Host)
        NIC.Init()

        Dim Expected As New List(Of String)
        ' Each DNS address of this host is matched against every adapter's unicast addresses.
        ' Order follows the DNS list, then the adapter list, and Assert.Equal on the lists also
        ' compares order.
        For Each Address As IPAddress In Dns.GetHostEntry(Dns.GetHostName()).AddressList
            For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                For Each ua As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                    If ua.Address.Equals(Address) And Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                        Expected.Add(Address.ToString() & " " & ua.IPv4Mask.ToString() & " " & ni.Description & " " & Dns.GetHostName())
                    End If
                Next
            Next
        Next
        ' Guards against a pass with both lists empty on a host without a matching IPv4 address.
        Assert.NotEmpty(Expected)
        Assert.Equal(Expected, Found)
    End Sub
End Class
