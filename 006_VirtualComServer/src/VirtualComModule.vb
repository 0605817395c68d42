Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels

Module VirtualComModule

    Public ServiceState As Integer

    Public Const StateOnStop = 0
    Public Const StateOnStart = 1
    Public Const StateOnExit = 2
    Public Const StateOnPause = 3
    Public Const StateOnContinue = 4

    Public Const TIMEOUT1SEKUNDE As Integer = 10
    Public Const COM_START As Integer = 1
    Public Const COM_MAX As Integer = 999

    Public COM(999) As VC
    Public ThreadComState(999) As Integer
    Public ResetVirtualCom As Boolean = False

    Public Const MyApplication As String = "NORNERIO-VirtualCom"
    Public Const MyRegKey As String = "Software\NORNERIO-VirtualCom"

    Public Function InitializeRemoteServer(ByVal ServerPort As Integer) As Boolean
        Dim Channel As Tcp.TcpChannel
        Try
            Channel = New System.Runtime.Remoting.Channels.Tcp.TcpChannel(ServerPort)
            ChannelServices.RegisterChannel(Channel, False)
            RemotingConfiguration.ApplicationName = "VirtualComServer"
            RemotingConfiguration.RegisterWellKnownServiceType(GetType(RemoteServerClass), "VirtualComServer", System.Runtime.Remoting.WellKnownObjectMode.SingleCall)
            Return True
        Catch
            Return False
        End Try
    End Function

End Module
