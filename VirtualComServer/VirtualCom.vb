Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The bridge of one virtual COM port, COM(ThreadIndex): it creates the port, connects by TCP to
''' the selected remote (or, with only LocalPort set, waits on that port for the remote to connect)
''' and copies bytes both ways, once every tick of 1/TIMEOUT1SEKUNDE s, while its state is
''' StateOnStart.
''' PortTimeout: after that many ticks without data either way the connection is closed; it opens
''' again when the COM side has data. CloseTimeout: the ticks to wait before connecting again after
''' a connection ended or failed (0: one second). BaudrateEmulation (not 0): bytes from the network
''' reach the port no faster than its baud rate carries them (10 bits a byte).
''' </summary>
Public Class VirtualCom
    Public ThreadIndex As Integer

    Public Sub ThreadMain()
        Dim Port As New VSPortLib.VSPortAx()
        Dim c As VC = COM(ThreadIndex)
        Dim Listener As TcpListener = Nothing
        Dim Client As TcpClient = Nothing
        Dim Wait, Idle As Integer
        Dim Dormant As Boolean
        Dim Retry As Integer = If(c.CloseTimeout > 0, c.CloseTimeout, TIMEOUT1SEKUNDE)

        Try
            If Not Port.CreatePort(c.DisplayComPort) Then Exit Try
            If c.DisplayRemoteHost = "" Or c.DisplayRemotePort = "" Then
                Listener = New TcpListener(IPAddress.Any, CInt(c.DisplayLocalPort))
                Listener.Start()
            End If
            Do While ThreadComState(ThreadIndex) = StateOnStart
                If Client Is Nothing And Wait <= 0 And (Not Dormant Or Port.InCount > 0) Then
                    Client = Open(c, Listener)
                    Wait = If(Listener Is Nothing, Retry, 0)
                    Idle = 0
                    Dormant = False
                End If
                If Client IsNot Nothing Then
                    Dim Moved As Integer = Pump(Port, Client, c)
                    Idle = If(Moved > 0, 0, Idle + 1)
                    If Moved < 0 Then
                        Client.Close()
                        Client = Nothing
                        Wait = If(Listener Is Nothing, Retry, 0)
                    ElseIf c.PortTimeout > 0 And Idle >= c.PortTimeout Then
                        Client.Close()
                        Client = Nothing
                        Dormant = Listener Is Nothing
                    End If
                End If
                c.Connected = Client IsNot Nothing
                Wait -= 1
                Thread.Sleep(1000 \ TIMEOUT1SEKUNDE)
            Loop
        Catch ex As Exception
        Finally
            If Client IsNot Nothing Then Client.Close()
            If Listener IsNot Nothing Then Listener.Stop()
            Port.Delete()
            c.Connected = False
            ThreadComState(ThreadIndex) = StateOnStop
        End Try
    End Sub

    ' The connection to the remote, or the one the remote has made; Nothing while there is none.
    Private Function Open(ByVal c As VC, ByVal Listener As TcpListener) As TcpClient
        Try
            If Listener Is Nothing Then Return New TcpClient(c.DisplayRemoteHost, CInt(c.DisplayRemotePort))
            If Listener.Pending() Then Return Listener.AcceptTcpClient()
        Catch ex As SocketException
        End Try
        Return Nothing
    End Function

    ' Copies what is waiting on either side; the number of bytes moved, or -1 when the remote has
    ' closed the connection.
    Private Function Pump(ByVal Port As VSPortLib.VSPortAx, ByVal Client As TcpClient, ByVal c As VC) As Integer
        Dim Moved As Integer = 0
        Try
            Dim Count As Integer = Port.InCount
            If Count > 0 Then
                Dim Data() As Byte = Port.ReadArray(Count)
                Client.GetStream().Write(Data, 0, Data.Length)
                SyncLock c.Transmit
                    c.Transmit.AddRange(Data)
                End SyncLock
                Moved += Data.Length
            End If

            Count = Client.Available
            If Count = 0 And Client.Client.Poll(0, SelectMode.SelectRead) Then Return -1
            If c.BaudrateEmulation <> 0 And Port.Baudrate > 0 Then
                Count = Math.Min(Count, Math.Max(1, Port.Baudrate \ 10 \ TIMEOUT1SEKUNDE))
            End If
            If Count > 0 Then
                Dim Data(Count - 1) As Byte
                Count = Client.GetStream().Read(Data, 0, Count)
                ReDim Preserve Data(Count - 1)
                Port.WriteArray(Data)
                SyncLock c.Receive
                    c.Receive.AddRange(Data)
                End SyncLock
                Moved += Count
            End If
        Catch ex As Exception When TypeOf ex Is SocketException Or TypeOf ex Is IO.IOException
            Return -1
        End Try
        Return Moved
    End Function
End Class
