' Lists this machine's addresses and raises an event for each one that a WMI network adapter
' configuration also lists, adding that adapter's MAC, subnet mask and description. Init first
' fills the Adapter array through GetAdapterInfo. It then walks the host's DNS address list and
' matches each address, as text, against each adapter's IP list. One shared Nic structure is
' refilled for each address and passed to each handler by value. Exceptions are caught and
' dropped, so a failure part-way stops further events without notice.
Imports System.Net
Imports System.Net.Sockets
Imports System.Management

Public Class AKNIC
 Private Structure sAdapterInfo
  Dim MAC As String
  Dim IP() As String
  Dim SN() As String
  Dim Desc As String
 End Structure
 Private Adapter() As sAdapterInfo
 Private Sub GetAdapter2()
  Dim mc As ManagementClass
  Dim moc As ManagementObjectCollection
  Dim mo As ManagementObject
  Try
   mc = New ManagementClass("Win32_NetworkAdapter")
   moc = mc.GetInstances
   For Each mo In moc
   Next
  Catch e As Exception
  End Try
 End Sub
 Public MyHost As String
 Private Sub GetAdapterInfo()
  Dim mc As ManagementClass
  Dim moc As ManagementObjectCollection
  Dim mo As ManagementObject
  Dim AdapterName As String
  Dim MAC As String
  Dim Status As Boolean
  Dim IPAddress() As String
  Dim SN() As String
  Try
   ' An empty array makes UBound return -1, so the first kept adapter goes to index 0.
   ReDim Adapter(-1)
   MyHost = Dns.GetHostName
   mc = New ManagementClass("Win32_NetworkAdapterConfiguration")
   moc = mc.GetInstances
   For Each mo In moc
    SN = mo.Item("IPSubnet")
    IPAddress = mo.Item("IPAddress")
    MAC = mo.Item("MACAddress")
    AdapterName = mo.Item("Description")
    Status = mo.Item("IPEnabled")
    ' Configurations with no MAC or no address list are skipped, so only adapters with an address
    ' can be matched later.
    If MAC IsNot Nothing And IPAddress IsNot Nothing Then
     Dim Index As Integer = UBound(Adapter) + 1
     ReDim Preserve Adapter(Index)
     Adapter(Index).MAC = MAC
     Adapter(Index).SN = SN
     Adapter(Index).IP = IPAddress
     Adapter(Index).Desc = AdapterName
    End If
   Next
  Catch ex As Exception
  End Try
 End Sub
 Structure sNic
  Dim Index As Integer
  Dim MAC As String
  Dim IP As String
  Dim SN As String
  Dim Desc As String
  Dim IPV As String
  Dim IsIPv6LinkLocal As Boolean
  Dim IsIPv6SiteLocal As Boolean
  Dim IsIPv6Multicast As Boolean
 End Structure
 Private Nic As New sNic
 Public Event onIPAddressFound(ByVal Nic As sNic, ByVal Host As String)
 Public Sub Init()
  Try
   Dim HostName As String = Dns.GetHostName
   Dim IP() As Net.IPAddress = Dns.GetHostEntry(HostName).AddressList
   Dim i As Integer
   GetAdapterInfo()
   For i = 0 To IP.Length - 1
    Nic.Index = i
    Dim IPText As String = IP(i).ToString
    ' Drops the IPv6 scope suffix, for example "fe80::1%12" becomes "fe80::1", so the text can
    ' equal the adapter's listed strings.
    If IPText.Contains("%") Then
     IPText = IPText.Remove(IPText.IndexOf("%"))
    End If
    Nic.IP = IPText
    If IP(i).AddressFamily = AddressFamily.InterNetworkV6 Then
     Nic.IPV = "IPV6"
    Else
     Nic.IPV = "IPV4"
    End If
    Nic.IsIPv6LinkLocal = IP(i).IsIPv6LinkLocal
    Nic.IsIPv6SiteLocal = IP(i).IsIPv6SiteLocal
    Nic.IsIPv6Multicast = IP(i).IsIPv6Multicast
    For a As Integer = 0 To Adapter.Length - 1
     If Adapter(a).MAC IsNot Nothing And Adapter(a).IP IsNot Nothing Then
      For t As Integer = 0 To Adapter(a).IP.Length - 1
       ' An exact text match is needed. An address listed by two adapters raises the event twice,
       ' and an address with no match raises nothing.
       If Adapter(a).IP(t) = IPText Then
        Nic.MAC = Adapter(a).MAC
        ' Takes the subnet mask at the same index as the matching address; none when the list is
        ' missing or shorter.
        Nic.SN = If(Adapter(a).SN IsNot Nothing AndAlso t < Adapter(a).SN.Length, Adapter(a).SN(t), "")
        Nic.Desc = Adapter(a).Desc
        RaiseEvent onIPAddressFound(Nic, HostName)
       End If
      Next
     End If
    Next
   Next
  Catch ex As Exception
  End Try
 End Sub

End Class
