Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Enum sckState
    sckClosed = 0
    sckConnected = 1
End Enum

''' <summary>
''' UDP socket with events, as AKSNMP uses it: Connect opens and binds it, StartAsyncReceive raises
''' onDataArrival for every datagram on a worker thread, SendData sends to any address.
''' </summary>
Public Class AKUDP
    Private Sock As Socket
    Private MyState As sckState = sckState.sckClosed

    Public Event onConnect()
    Public Event onDisconnect()
    Public Event onError(ByVal Description As String)
    Public Event onDataArrival(ByVal Data() As Byte, ByVal Count As Integer, ByVal IP As String)

    Public ReadOnly Property State() As sckState
        Get
            Return MyState
        End Get
    End Property

    Public Function SupportIPv4() As Boolean
        Return Socket.OSSupportsIPv4
    End Function

    Public Function SupportIPv6() As Boolean
        Return Socket.OSSupportsIPv6
    End Function

    'Opens an IPv4 socket bound to LocalPort (0: any port). Host and Port are not used: every
    'SendData names its own destination.
    Public Sub Connect(ByVal Host As String, ByVal Port As Integer, ByVal LocalPort As Integer)
        Open(AddressFamily.InterNetwork, IPAddress.Any, LocalPort)
    End Sub

    Public Sub ConnectIPv6(ByVal Host As String, ByVal Port As Integer, ByVal LocalPort As Integer)
        Open(AddressFamily.InterNetworkV6, IPAddress.IPv6Any, LocalPort)
    End Sub

    Private Sub Open(ByVal Family As AddressFamily, ByVal Any As IPAddress, ByVal LocalPort As Integer)
        Try
            Sock = New Socket(Family, SocketType.Dgram, ProtocolType.Udp)
            If Family = AddressFamily.InterNetwork Then Sock.EnableBroadcast = True
            Sock.Bind(New IPEndPoint(Any, LocalPort))
            MyState = sckState.sckConnected
        Catch ex As SocketException
            RaiseEvent onError(ex.Message)
            Exit Sub
        End Try
        RaiseEvent onConnect()
    End Sub

    Public Sub StartAsyncReceive()
        Dim Receiver As New Thread(AddressOf ReceiveLoop)
        Receiver.IsBackground = True
        Receiver.Start(Sock)
    End Sub

    Private Sub ReceiveLoop(ByVal s As Object)
        Dim MySock As Socket = s
        Dim Buffer(65535) As Byte
        Dim Remote As EndPoint

        Do
            Try
                If MySock.AddressFamily = AddressFamily.InterNetworkV6 Then
                    Remote = New IPEndPoint(IPAddress.IPv6Any, 0)
                Else
                    Remote = New IPEndPoint(IPAddress.Any, 0)
                End If
                Dim Count As Integer = MySock.ReceiveFrom(Buffer, Remote)
                Dim Data(Count - 1) As Byte
                Array.Copy(Buffer, Data, Count)
                RaiseEvent onDataArrival(Data, Count, CType(Remote, IPEndPoint).Address.ToString())
            Catch ex As SocketException
                ' A reply refused by the other side ends only that datagram.
                If ex.SocketErrorCode = SocketError.ConnectionReset Then Continue Do
                If MySock Is Sock And MyState = sckState.sckConnected Then RaiseEvent onError(ex.Message)
                Exit Do
            Catch ex As ObjectDisposedException
                Exit Do
            End Try
        Loop
    End Sub

    Public Sub SendData(ByVal Data() As Byte, ByVal IP As String, ByVal Port As Integer)
        Try
            Sock.SendTo(Data, New IPEndPoint(IPAddress.Parse(IP), Port))
        Catch ex As SocketException
            RaiseEvent onError(ex.Message)
        End Try
    End Sub

    'Maps every byte to the character with the same code, so binary markers stay searchable.
    Public Function BytesToString(ByVal Data() As Byte) As String
        Dim Chars(Data.Length - 1) As Char
        For i As Integer = 0 To Data.Length - 1
            Chars(i) = ChrW(Data(i))
        Next
        Return New String(Chars)
    End Function

    Public Sub Close()
        MyState = sckState.sckClosed
        If Sock IsNot Nothing Then Sock.Close()
        RaiseEvent onDisconnect()
    End Sub
End Class
