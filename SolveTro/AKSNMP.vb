' Finds devices on the network over SNMP and sorts them into known models by the text they send
' back. Ping sends one fixed request. It uses the IPv6 socket if the address contains a colon and
' the IPv4 socket otherwise, and opens that socket first if it is not connected. When a socket
' connects, it starts receiving asynchronously. Each reply comes in through that socket's data
' event, is turned into a string and passed to ModelDecode. ModelDecode reads length-prefixed
' values that follow fixed markers and maps the description onto a model, icons, port lists and an
' update file pattern. Only replies that decode without an exception are raised again as
' onDataArrival. Socket errors and disconnects are passed on unchanged, and Close shuts whichever
' sockets are connected.
Option Explicit On
Imports System.Math
Imports System.Net.Sockets
Imports System.Management

Public Class AKSNMP
    ''' <summary>
    ''' There is one socket per address family, each kept open across pings; WithEvents is what lets
    ''' the Handles clauses further down bind to their events.
    ''' </summary>
    Private WithEvents SNMPSockV4 As New SolveTro.AKUDP
    Private WithEvents SNMPSockV6 As New SolveTro.AKUDP

    ''' <summary>
    ''' Holds the result of one decoded reply; any field the matching branch of ModelDecode does not
    ''' assign keeps its default (Nothing), because the handlers start from an empty structure, and
    ''' NPorts and SPorts hold port numbers as strings, with a single empty-string entry where a
    ''' model has none of that kind.
    ''' </summary>
    Public Structure sModel
        Dim Description As String
        Dim Model As String
        Dim ModelIcon As String
        Dim Device As String
        Dim DeviceIcon As String
        Dim Host As String
        Dim IP As String
        Dim MAC As String
        Dim NPorts() As String
        Dim SPorts() As String
        Dim Reachable As Boolean
        Dim UpdateFile As String
        Dim Release As String
        Dim Version As String
        Dim AKProduct As Boolean
    End Structure

    'Variabili private classe
    Private SNMP_Ping_Request As Byte()
    ''' <summary>
    ''' These are markers searched for in the reply text; in each case the character right after a
    ''' marker is read as the length of the value that follows it, and they are filled in once in
    ''' New.
    ''' </summary>
    Private SNMP_Reply_Binding1 As Byte()
    Private SNMP_Reply_Binding2 As Byte()
    Private SNMP_Reply_Binding3 As Byte()
    Private SNMP_Reply_Binding4 As Byte()

    'Certifica che il sistema supporta IPv4
    Public Function SupportIPv4() As Boolean
        Return SNMPSockV4.SupportIPv4()
    End Function

    'Certifica che il sistema supporta IPv6
    Public Function SupportIPv6() As Boolean
        Return SNMPSockV6.SupportIPv6()
    End Function

    'Invia una richiesta di connessione SNMP
    Public Sub PingV4(ByVal IP As String)
        Try
            ' If the system has no IPv4 support, the request is dropped without raising onError.
            If SNMPSockV4.SupportIPv4() Then
                ' The socket is opened on the first ping and reused afterwards; once connected,
                ' its onConnect handler starts the asynchronous receive that delivers replies to
                ' SNMPSock_DataArrivalV4.
                If SNMPSockV4.State = sckState.sckConnected Then
                    ' Port 161 is the standard SNMP agent port, and every target receives the same
                    ' request bytes.
                    SNMPSockV4.SendData(SNMP_Ping_Request, IP, 161)
                Else
                    SNMPSockV4.Connect("", 0, 0)
                    SNMPSockV4.SendData(SNMP_Ping_Request, IP, 161)
                End If
            End If
        Catch ex As Exception
            ' Failures are reported through onError instead of being thrown, so one bad address
            ' does not interrupt a caller that pings many in turn.
            RaiseEvent onError(ex.Message)
        End Try
    End Sub

    'Invia una richiesta di connessione SNMP
    Public Sub PingV6(ByVal IP As String)
        Try
            ' Works the same way as PingV4, using the IPv6 socket and ConnectIPv6; if IPv6 is
            ' unsupported, nothing is sent and no error is raised.
            If SNMPSockV6.SupportIPv6() Then
                If SNMPSockV6.State = sckState.sckConnected Then
                    SNMPSockV6.SendData(SNMP_Ping_Request, IP, 161)
                Else
                    SNMPSockV6.ConnectIPv6("", 0, 0)
                    SNMPSockV6.SendData(SNMP_Ping_Request, IP, 161)
                End If
            End If
        Catch ex As Exception
            RaiseEvent onError(ex.Message)
        End Try
    End Sub

    'Invia una richiesta di connessione SNMP
    Public Sub Ping(ByVal IP As String)
        ' Any colon sends the address to the IPv6 path, so IPv4 text must contain none; a
        ' malformed address only fails inside PingV4 or PingV6, where it becomes an onError event.
        If IP.Contains(":") Then
            PingV6(IP)
        Else
            PingV4(IP)
        End If
    End Sub

    'Legge i dati ricevuti tramite UDP e li decodifica per verificare il modello del dispositivo
    Private Function ModelDecode(ByVal Data As String, ByVal IP As String, ByRef s As sModel, ByVal socket As AKUDP) As Boolean
        ' ModelDecode fills s by reference and returns True unless an exception occurs; the four
        ' fields are read the same way, and then the description alone decides the model.
        Dim Marker As String = ""
        Dim pos As Integer = 0
        Dim N As Integer = 0
        Dim ret As Boolean = False

        Try
            'Decodifica ed estrae la stringa associata alla descrizione ed al dispositivo
            Marker = socket.BytesToString(SNMP_Reply_Binding1)
            ' InStr returns the 1-based position of the marker, or 0 if it is missing. For
            ' example, a 9-character marker found at position 10 puts the length character at 19
            ' and the value from 20 on; a length of 5 takes characters 20 to 24. Mid shortens the
            ' value if N runs past the end. If the marker is the last thing in the data, Mid
            ' returns an empty string and Asc throws, so the function returns False and no event
            ' is raised.
            pos = InStr(Data, Marker, CompareMethod.Binary)
            If pos > 0 Then
                N = Asc(Mid(Data, pos + Marker.Length, 1))
                ' Only the description is upper-cased; the upper-case Like patterns below depend
                ' on this, while Host, Device and MAC keep the case they came with.
                s.Description = UCase(Mid(Data, pos + Marker.Length + 1, N))
            Else
                s.Description = ""
            End If

            Marker = socket.BytesToString(SNMP_Reply_Binding2)
            pos = InStr(Data, Marker, CompareMethod.Binary)
            If pos > 0 Then
                N = Asc(Mid(Data, pos + Marker.Length, 1))
                s.Host = Mid(Data, pos + Marker.Length + 1, N)
            Else
                s.Host = ""
            End If

            Marker = socket.BytesToString(SNMP_Reply_Binding3)
            pos = InStr(Data, Marker, CompareMethod.Binary)
            If pos > 0 Then
                N = Asc(Mid(Data, pos + Marker.Length, 1))
                s.Device = Mid(Data, pos + Marker.Length + 1, N)
            Else
                s.Device = ""
            End If

            Marker = socket.BytesToString(SNMP_Reply_Binding4)
            pos = InStr(Data, Marker, CompareMethod.Binary)
            If pos > 0 Then
                N = Asc(Mid(Data, pos + Marker.Length, 1))
                ' The MAC is stored as the characters that follow the marker, with no formatting
                ' applied here.
                s.MAC = Mid(Data, pos + Marker.Length + 1, N)
            Else
                s.MAC = ""
            End If

            ' The address comes from the socket event, not from the reply contents.
            s.IP = IP

            'Decodifica il modello del costruttore
            Dim ConfMod As String = ""
            ' Like with * wildcards is a substring test here; the families are tested in order and
            ' the first match wins, and any description matching none of them ends up in the
            ' printer or unknown branch.
            If s.Description Like "*NORNERIO-STACK-XXL*" Then
                ' Splitting on commas, indexes 3 and 4 (the fourth and fifth fields) become
                ' Release and Version, so "A,B,C, R1 , V2" gives "R1" and "V2"; with fewer than
                ' five fields both stay unset.
                Dim Fields() As String = s.Description.Split(",")
                If Fields.Count >= 5 Then
                    s.Release = Trim(Fields(3))
                    s.Version = Trim(Fields(4))
                End If
                s.AKProduct = True
                ' ConfMod becomes the suffix of the subfamily model names below; if no subfamily
                ' matches, the XXR or XXL values set here remain.
                If s.Description Like "*-XXR*" Then
                    ConfMod = "XXR"
                    s.Model = "NORNERIO-CUSTOMER-XXR"
                    s.ModelIcon = "ANDERE"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                Else
                    ConfMod = "XXL"
                    s.Model = "NORNERIO-CUSTOMER-XXL"
                    s.ModelIcon = "ANDERE"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                End If
                ' Order matters when a description matches more than one test: EVA is tested
                ' before NANO and COMPOINT, and only these three also need DEVICE SERVER, while
                ' PICO and the later tests do not.
                If s.Description Like "*EVA*" And s.Description Like "*DEVICE SERVER*" Then
                    s.Model = "EVA-KIT-" & ConfMod
                    s.ModelIcon = "EVA-KIT"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*NANO*" And s.Description Like "*DEVICE SERVER*" Then
                    s.Model = "XT-NANO-" & ConfMod
                    s.ModelIcon = "XT-NANO"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*COMPOINT*" And s.Description Like "*DEVICE SERVER*" Then
                    s.Model = "COMPOINT-" & ConfMod
                    s.ModelIcon = "COMPOINT-" & ConfMod
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*PICO*" Then
                    s.Model = "XT-PICO-" & ConfMod
                    s.ModelIcon = "XT-PICO"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*CONLINE*" Then
                    s.Model = "CONLINE-V24-" & ConfMod
                    s.ModelIcon = "CONLINE-V24"
                    s.DeviceIcon = "BOARD"
                    ' The CONLINE variant has a single entry in each port list, unlike its
                    ' neighbours.
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {"11011"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*DINRAIL*" Then
                    s.Model = "NORNERIO-DINRAIL-" & ConfMod
                    s.ModelIcon = "DINRAIL"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*RAILPORT*" Then
                    ' RAILPORT gets the same model name as DINRAIL; only the icon tells them
                    ' apart.
                    s.Model = "NORNERIO-DINRAIL-" & ConfMod
                    s.ModelIcon = "RAILPORT"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                ElseIf s.Description Like "*POWERSWITCH*" Then
                    ' POWERSWITCH ignores ConfMod, so its model name is the same for XXR and XXL.
                    s.Model = "NORNERIO-POWERSWITCH"
                    s.ModelIcon = "POWERSWITCH"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11011", "22022"}
                    s.UpdateFile = "*.REL"
                End If
            ElseIf s.Description Like "*XT-MACRO*" Then
                ' Release and Version come out of the same comma fields as in the branch above,
                ' with the same guard.
                Dim Fields() As String = s.Description.Split(",")
                If Fields.Count >= 5 Then
                    s.Release = Trim(Fields(3))
                    s.Version = Trim(Fields(4))
                End If
                s.AKProduct = True
                ' The two-digit suffix picks the model and port lists, testing 01 to 09 in order;
                ' a suffix not listed leaves Model, icons and ports unset.
                If s.Description Like "*XT-MACRO-01*" Then 'CPT-AS
                    s.Model = "NORNERIO-COMPOINT-II-AS"
                    s.ModelIcon = "COMPOINT-AS"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11111", "22222"}
                    s.UpdateFile = "*.MV2"
                ElseIf s.Description Like "*XT-MACRO-02*" Then 'Console Access
                    s.Model = "XT-MICRO-II-C"
                    s.ModelIcon = "XT-MINI-C"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {""}
                    s.UpdateFile = "*.MC1"
                ElseIf s.Description Like "*XT-MACRO-03*" Then 'CPT-S
                    s.Model = "NORNERIO-COMPOINT-II-S"
                    s.ModelIcon = "COMPOINT-AS"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002", "1003"}
                    s.SPorts = New String() {"11111", "22222"}
                    s.UpdateFile = "*.MV1"
                ElseIf s.Description Like "*XT-MACRO-04*" Then 'XT-OEM
                    s.Model = "XT-MICRO-II-OEM"
                    s.ModelIcon = "XT-OEM"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {"11111"}
                    s.UpdateFile = "*.MV1"
                ElseIf s.Description Like "*XT-MACRO-05*" Then 'XT-SOC
                    s.Model = "XT-MICRO-II-SOC"
                    s.ModelIcon = "XT-SOC"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {""}
                    s.UpdateFile = "*.MV1"
                ElseIf s.Description Like "*XT-MACRO-06*" Then 'CONLINE USB
                    s.Model = "NORNERIO-CONLINE-USB"
                    s.ModelIcon = "CONLINE-USB"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {""}
                    s.UpdateFile = "*.MU1"
                ElseIf s.Description Like "*XT-MACRO-07*" Then 'CONLINE V24
                    s.Model = "NORNERIO-CONLINE-V24"
                    s.ModelIcon = "CONLINE-V24"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {"11111"}
                    s.UpdateFile = "*.MV1"
                ElseIf s.Description Like "*XT-MACRO-08*" Then 'XT-MINI-V
                    s.Model = "XT-MICRO-II-V"
                    s.ModelIcon = "XT-MINI-V"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {"11111"}
                    s.UpdateFile = "*.MV1"
                ElseIf s.Description Like "*XT-MACRO-09*" Then 'XT-NANO
                    s.Model = "XT-NANO"
                    s.ModelIcon = "XT-NANO"
                    s.DeviceIcon = "BOARD"
                    s.NPorts = New String() {"1002"}
                    s.SPorts = New String() {"11111"}
                    s.UpdateFile = "*.MN1"
                End If
                s.UpdateFile = ""
            ElseIf s.Description Like "*JETDIRECT*" Or s.Description Like "*BROTHER*" Then
                s.AKProduct = False
                s.Host = s.Description
                s.Model = "PRINTER"
                s.ModelIcon = "PRINTER"
                s.DeviceIcon = "CARD"
                s.NPorts = New String() {"9100"}
                s.SPorts = New String() {""}
                s.UpdateFile = ""
                s.Release = ""
                s.Version = ""
            Else
                s.AKProduct = False
                s.Host = s.Description
                s.Model = "UNKNOWN"
                s.ModelIcon = "UNKNOWN"
                s.DeviceIcon = "UNKNOWN"
                s.NPorts = New String() {""}
                s.SPorts = New String() {""}
                s.UpdateFile = ""
                s.Release = ""
                s.Version = ""
            End If

            ' Reached only when nothing above threw; because the Catch is empty, a decode failure
            ' returns False without raising onError.
            ret = True
        Catch ex As Exception

        End Try
        Return ret
    End Function

    'Eventi associati alla ricezione di una risposta SNMP su socket UDP
    Public Event onDataArrival(ByVal Model As sModel, ByVal IP As String)
    Public Event onError(ByVal Description As String)
    Public Event onDisconnect()

    'Inizializzazione del modulo
    Public Sub New()
        'Inizializzazione delle richieste SNMP
        SNMP_Ping_Request = New Byte() {48, 85, 2, 1, 0, 4, 6, 112, 117, 98, 108, 105, 99, 160, 72, 2, 4, 16, 16, 16, 16, 2, 1, 0, 2, 1, 0, 48, 58, 48, 12, 6, 8, 43, 6, 1, 2, 1, 1, 1, 0, 5, 0, 48, 12, 6, 8, 43, 6, 1, 2, 1, 1, 6, 0, 5, 0, 48, 12, 6, 8, 43, 6, 1, 2, 1, 1, 5, 0, 5, 0, 48, 14, 6, 10, 43, 6, 1, 2, 1, 2, 2, 1, 6, 1, 5, 0}
        ' ModelDecode searches for each of these markers verbatim in the reply.
        SNMP_Reply_Binding1 = New Byte() {&H2B, 6, 1, 2, 1, 1, 1, 0, 4}
        SNMP_Reply_Binding2 = New Byte() {&H2B, 6, 1, 2, 1, 1, 6, 0, 4}
        SNMP_Reply_Binding3 = New Byte() {&H2B, 6, 1, 2, 1, 1, 5, 0, 4}
        SNMP_Reply_Binding4 = New Byte() {&H2B, 6, 1, 2, 1, 2, 2, 1, 6, 1, 4}
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    'Gestione socket SNMP su IPv4 - UDP
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub SNMPSock_ConnectV4() Handles SNMPSockV4.onConnect
        ' Receiving starts only after the socket reports that it is connected; without this step
        ' no replies would arrive.
        SNMPSockV4.StartAsyncReceive()
    End Sub

    Private Sub SNMPSock_DisconnectV4() Handles SNMPSockV4.onDisconnect
        ' Both sockets raise the same onDisconnect with no argument, so a listener cannot tell
        ' which address family closed.
        RaiseEvent onDisconnect()
    End Sub

    Private Sub SNMPSock_ErrorV4(ByVal Description As String) Handles SNMPSockV4.onError
        RaiseEvent onError(Description)
    End Sub

    Private Sub SNMPSock_DataArrivalV4(ByVal Data() As Byte, ByVal Count As Integer, ByVal IP As String) Handles SNMPSockV4.onDataArrival
        ' Each reply starts from an empty structure, so no values carry over from a previous
        ' device.
        Dim M As AKSNMP.sModel = Nothing

        ' The data is converted with the same socket's BytesToString that ModelDecode uses for its
        ' markers, so the marker search compares text produced the same way.
        If ModelDecode(SNMPSockV4.BytesToString(Data), IP, M, SNMPSockV4) Then
            RaiseEvent onDataArrival(M, IP)
        End If
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    'Gestione socket SNMP su IPv6 - UDP
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub SNMPSock_ConnectV6() Handles SNMPSockV6.onConnect
        ' Same role as the IPv4 connect handler: replies on the IPv6 socket are received only from
        ' this point on.
        SNMPSockV6.StartAsyncReceive()
    End Sub

    Private Sub SNMPSock_DisconnectV6() Handles SNMPSockV6.onDisconnect
        RaiseEvent onDisconnect()
    End Sub

    Private Sub SNMPSock_ErrorV6(ByVal Description As String) Handles SNMPSockV6.onError
        RaiseEvent onError(Description)
    End Sub

    Private Sub SNMPSock_DataArrivalV6(ByVal Data() As Byte, ByVal Count As Integer, ByVal IP As String) Handles SNMPSockV6.onDataArrival
        ' Starts from an empty structure, as on the IPv4 path.
        Dim M As AKSNMP.sModel = Nothing

        If ModelDecode(SNMPSockV6.BytesToString(Data), IP, M, SNMPSockV6) Then
            RaiseEvent onDataArrival(M, IP)
        End If
    End Sub

    'Chiusura socket SNMP
    Public Sub Close()
        Try
            ' Only sockets in the connected state are closed, IPv6 first; the empty Catch means
            ' Close never throws, and an exception on the first close skips the second.
            If SNMPSockV6.State = sckState.sckConnected Then
                SNMPSockV6.Close()
            End If

            If SNMPSockV4.State = sckState.sckConnected Then
                SNMPSockV4.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
