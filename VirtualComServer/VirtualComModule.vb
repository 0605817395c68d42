Imports Microsoft.Win32
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels

''' <summary>
''' COM and ThreadComState are indexed by COM number: COM(5) holds the settings of COM5.
''' </summary>
Module VirtualComModule

    ''' <summary>
    ''' Holds one of the StateOn constants below.
    ''' </summary>
    Public ServiceState As Integer

    Public Const StateOnStop = 0
    Public Const StateOnStart = 1
    Public Const StateOnExit = 2
    Public Const StateOnPause = 3
    Public Const StateOnContinue = 4

    ''' <summary>
    ''' Timeouts are kept in ticks of a tenth of a second. A registry value in seconds is multiplied
    ''' by this.
    ''' </summary>
    Public Const TIMEOUT1SEKUNDE As Integer = 10
    Public Const COM_START As Integer = 1
    Public Const COM_MAX As Integer = 999

    ''' <summary>
    ''' With bounds of COM_MAX, the indices run from 0 to 999. Index 0 stays unused, since COM_START
    ''' is 1.
    ''' </summary>
    Public COM(COM_MAX) As VC
    Public ThreadComState(COM_MAX) As Integer
    Public ResetVirtualCom As Boolean = False

    Public Const MyApplication As String = "NORNERIO-VirtualCom"
    Public Const MyRegKey As String = "Software\NORNERIO-VirtualCom"

    ' Reads the settings of port COM<i> from the registry into COM(i); GetConfig and ResetCom use it.
    Public Sub ReadCom(ByVal i As Integer)
        Dim RegistryKey As RegistryKey
        Dim SelectedName, SelectedHost, SelectedPort As String
        Dim j As Integer

        SelectedName = ""
        SelectedHost = ""
        SelectedPort = ""
        ' A new VC on each call means a port without a registry key ends with empty settings and
        ' ReadyToGo False.
        COM(i) = New VC
        RegistryKey = Nothing
        RegistryKey = Registry.LocalMachine.OpenSubKey(MyRegKey & "\COM" & i)
        If RegistryKey IsNot Nothing Then
            COM(i).DisplayComPort = "COM" & i
            COM(i).DisplayLocalPort = Trim(RegistryKey.GetValue("LocalPort", ""))
            COM(i).DisplayRemoteName = Trim(RegistryKey.GetValue("RemoteName1", ""))
            COM(i).DisplayRemoteHost = Trim(RegistryKey.GetValue("RemoteHost1", ""))
            COM(i).DisplayRemotePort = Trim(RegistryKey.GetValue("RemotePort1", ""))

            SelectedName = RegistryKey.GetValue("SelectedName", "")
            SelectedHost = RegistryKey.GetValue("SelectedHost", "")
            SelectedPort = RegistryKey.GetValue("SelectedPort", "")
            ' The selected remote is looked up among RemoteName1 to RemoteName99. Name, host and
            ' port must all match. If none matches, entry 1 stays in use.
            If Not (SelectedName = "") Then
                For j = 1 To 99
                    If (Trim(RegistryKey.GetValue("RemoteName" & j, "")) = SelectedName) AndAlso (Trim(RegistryKey.GetValue("RemoteHost" & j, "")) = SelectedHost) AndAlso (Trim(RegistryKey.GetValue("RemotePort" & j, "")) = SelectedPort) Then
                        COM(i).DisplayRemoteName = Trim(RegistryKey.GetValue("RemoteName" & j, ""))
                        COM(i).DisplayRemoteHost = Trim(RegistryKey.GetValue("RemoteHost" & j, ""))
                        COM(i).DisplayRemotePort = Trim(RegistryKey.GetValue("RemotePort" & j, ""))
                        Exit For
                    End If
                Next
            End If

            ' Val reads the leading number, so "2.5" gives 25 ticks and text that is not a number
            ' gives 0.
            COM(i).PortTimeout = Val(Trim(RegistryKey.GetValue("PortTimeout", "0"))) * TIMEOUT1SEKUNDE
            COM(i).CloseTimeout = Val(Trim(RegistryKey.GetValue("CloseTimeout", "0"))) * TIMEOUT1SEKUNDE
            COM(i).BaudrateEmulation = CInt(Val(Trim(RegistryKey.GetValue("BaudrateEmulation", "1"))))

            ' A port is ready when any of local port, remote host or remote port is set.
            If Not ((COM(i).DisplayLocalPort = "") And (COM(i).DisplayRemoteHost = "") And (COM(i).DisplayRemotePort = "")) Then
                COM(i).ReadyToGo = True
            End If
            RegistryKey.Close()
        End If
    End Sub

    Public Function InitializeRemoteServer(ByVal ServerPort As Integer) As Boolean
        Dim Channel As Tcp.TcpChannel
        Try
            ' Only this computer's programs may call the server: it changes the port settings.
            Channel = New System.Runtime.Remoting.Channels.Tcp.TcpChannel(New Hashtable From {{"port", ServerPort}, {"rejectRemoteRequests", True}}, Nothing, Nothing)
            ChannelServices.RegisterChannel(Channel, False)
            RemotingConfiguration.ApplicationName = "VirtualComServer"
            ' SingleCall creates a new RemoteServerClass for each call, so no state is kept in
            ' that object between calls.
            RemotingConfiguration.RegisterWellKnownServiceType(GetType(RemoteServerClass), "VirtualComServer", System.Runtime.Remoting.WellKnownObjectMode.SingleCall)
            Return True
        Catch
            ' Any failure, such as a port already in use, only returns False.
            Return False
        End Try
    End Function

End Module
