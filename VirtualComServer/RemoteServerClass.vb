Imports Microsoft.Win32
Imports System.Threading

''' <summary>
''' Deriving from MarshalByRefObject gives remote callers a proxy, so each call runs in the server
''' process rather than the caller's.
''' </summary>
Public Class RemoteServerClass
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Returns an empty Hashtable for an out-of-range index or a port with no COM entry, so callers
    ''' find no keys instead of getting an error. The range test runs before OrElse, so COM(index)
    ''' is never read out of bounds.
    ''' </summary>
    Function GetDisplay(ByVal index As Integer) As Hashtable
        Dim Display As New Hashtable
        If index < COM_START Or index > COM_MAX OrElse COM(index) Is Nothing Then Return Display
        Display("DisplayComPort") = COM(index).DisplayComPort
        Display("DisplayLocalPort") = COM(index).DisplayLocalPort
        Display("DisplayRemoteName") = COM(index).DisplayRemoteName
        Display("DisplayRemoteHost") = COM(index).DisplayRemoteHost
        Display("DisplayRemotePort") = COM(index).DisplayRemotePort
        Display("State") = ThreadComState(index)
        Display("Connected") = COM(index).Connected
        Return Display
    End Function
    ' Registry com functions
    Function SetRegistyCom(ByVal index As Integer, ByVal htCom As Hashtable, ByVal htRemote As Hashtable) As String
        ' Passes Options False, so any RemoteOption<j> entries in htRemote are left out of the
        ' registry.
        Return SetComValues(index, htCom, htRemote, False)
    End Function
    ''' <summary>
    ''' Passes Options True, so RemoteOption&lt;j&gt; entries are stored along with the other remote
    ''' values.
    ''' </summary>
    Function SetRegistyCom2(ByVal index As Integer, ByVal htCom As Hashtable, ByVal htRemote As Hashtable) As String
        Return SetComValues(index, htCom, htRemote, True)
    End Function
    Function DelRegistyCom(ByVal index As Integer) As String
        Try
            ' Without the second argument, DeleteSubKeyTree throws ArgumentException when the key
            ' is absent, which is reported as an unconfigured port. An empty return means success.
            Registry.LocalMachine.DeleteSubKeyTree(MyRegKey & "\COM" & index)
        Catch ex As ArgumentException
            Return "COM" & index & " is not configured"
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Under Remoting, ByRef Hashtable arguments are serialized back to the caller, so the port
    ''' settings come back through htCom and htRemote.
    ''' </summary>
    Function GetRegistyCom(ByVal index As Integer, ByRef htCom As Hashtable, ByRef htRemote As Hashtable) As String
        ' If the port has no key, htCom and htRemote come back as the caller passed them and only
        ' the message signals the failure.
        Return GetComValues(index, htCom, htRemote, False)
    End Function
    Function GetRegistyCom2(ByVal index As Integer, ByRef htCom As Hashtable, ByRef htRemote As Hashtable) As String
        Return GetComValues(index, htCom, htRemote, True)
    End Function
    ' Running com functions
    Sub ResetCom(ByVal index As Integer)
        If index < COM_START Or index > COM_MAX Then Exit Sub
        ReadCom(index)
        ' Only a bridge in StateOnStart is told to exit; a port in any other state is left as it
        ' is.
        If ThreadComState(index) = StateOnStart Then ThreadComState(index) = StateOnExit
        ' Polls for about five seconds in all: 5 × TIMEOUT1SEKUNDE sleeps of 1000 \
        ' TIMEOUT1SEKUNDE ms each. For example, a value of 10 gives 50 sleeps of 100 ms. The loop
        ' ends early once the state leaves StateOnExit.
        For Wait As Integer = 1 To 5 * TIMEOUT1SEKUNDE
            If ThreadComState(index) <> StateOnExit Then Exit For
            Thread.Sleep(1000 \ TIMEOUT1SEKUNDE)
        Next
        ' The server's timer starts the bridge again when the port is ready to go.
    End Sub
    Function GetCom() As Hashtable
        Dim Ports As New Hashtable
        ' Opens read-only, and returns Nothing when the program's key doesn't exist yet.
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(MyRegKey)
        If Key Is Nothing Then Return Ports
        For Each Name As String In Key.GetSubKeyNames()
            ' Mid takes the text after the first three characters and Val reads its leading
            ' number. "COM12" gives 12, and a name with no digits gives 0.
            Dim Index As Integer = Val(Mid(Name, 4))
            ' Like "COM#*" demands a digit right after COM, and the range test drops indexes such
            ' as 0. The table maps each port number to its live thread state.
            If UCase(Name) Like "COM#*" And Index >= COM_START And Index <= COM_MAX Then Ports(Index) = ThreadComState(Index)
        Next
        Key.Close()
        Return Ports
    End Function
    Sub SwitchRemote(ByVal index As Integer, ByVal RemoteName As String, ByVal RemoteHost As String, ByVal RemotePort As String)
        ' Nothing as the option leaves any stored SelectedOption untouched.
        SwitchRemote2(index, RemoteName, RemoteHost, RemotePort, Nothing)
    End Sub
    Sub SwitchRemote2(ByVal index As Integer, ByVal RemoteName As String, ByVal RemoteHost As String, ByVal RemotePort As String, ByVal RemoteOption As String)
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(MyRegKey & "\COM" & index, True)
        If Key Is Nothing Then Exit Sub
        Key.SetValue("SelectedName", RemoteName)
        Key.SetValue("SelectedHost", RemoteHost)
        Key.SetValue("SelectedPort", RemotePort)
        If RemoteOption IsNot Nothing Then Key.SetValue("SelectedOption", RemoteOption)
        Key.Close()
        ' Resetting after the write makes a running bridge exit, so the new selection takes effect
        ' when it is started again.
        ResetCom(index)
    End Sub
    Function GetReceive(ByVal index As Integer) As Byte()
        If index < COM_START Or index > COM_MAX OrElse COM(index) Is Nothing Then Return New Byte() {}
        ' Take drains the buffer, so each call returns only the bytes gathered since the previous
        ' call.
        Return Take(COM(index).Receive)
    End Function
    Function GetTransmit(ByVal index As Integer) As Byte()
        If index < COM_START Or index > COM_MAX OrElse COM(index) Is Nothing Then Return New Byte() {}
        Return Take(COM(index).Transmit)
    End Function
    Function GetAllComs() As String
        ' Sorting the integer keys puts COM2 before COM10. Ports 10 and 2 give "COM2,COM10", and
        ' no ports give an empty string.
        Return String.Join(",", GetCom().Keys.Cast(Of Integer).OrderBy(Function(i) i).Select(Function(i) "COM" & i))
    End Function

    ' The port's own values in htCom, its remotes (RemoteName<j>, RemoteHost<j>, RemotePort<j> and,
    ' with Options, RemoteOption<j>) in htRemote, as the values of its registry key.
    Private Function SetComValues(ByVal index As Integer, ByVal htCom As Hashtable, ByVal htRemote As Hashtable, ByVal Options As Boolean) As String
        If index < COM_START Or index > COM_MAX Then Return "COM" & index & " is not a valid port"
        Try
            ' Passing False makes a missing key harmless. Deleting first replaces the whole key,
            ' so old values absent from the new tables do not survive.
            Registry.LocalMachine.DeleteSubKeyTree(MyRegKey & "\COM" & index, False)
            Dim Key As RegistryKey = Registry.LocalMachine.CreateSubKey(MyRegKey & "\COM" & index)
            For Each Entry As DictionaryEntry In htCom
                ' Every value is written as a string, whatever type it had in the Hashtable.
                Key.SetValue(Entry.Key, CStr(Entry.Value))
            Next
            For Each Entry As DictionaryEntry In htRemote
                If Options Or Not CStr(Entry.Key).StartsWith("RemoteOption") Then Key.SetValue(Entry.Key, CStr(Entry.Value))
            Next
            Key.Close()
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    Private Function GetComValues(ByVal index As Integer, ByRef htCom As Hashtable, ByRef htRemote As Hashtable, ByVal Options As Boolean) As String
        ' Unlike SetComValues, there is no range check here; an out-of-range index simply finds no
        ' key.
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(MyRegKey & "\COM" & index)
        If Key Is Nothing Then Return "COM" & index & " is not configured"
        htCom = New Hashtable
        htRemote = New Hashtable
        For Each Name As String In Key.GetValueNames()
            ' "Remote*#" matches names that start with Remote and end in a digit, such as
            ' RemoteHost3. Names like SelectedHost stay in htCom.
            If Not Name Like "Remote*#" Then
                htCom(Name) = Key.GetValue(Name)
            ElseIf Options Or Not Name.StartsWith("RemoteOption") Then
                htRemote(Name) = Key.GetValue(Name)
            End If
        Next
        Key.Close()
        Return ""
    End Function

    Private Function Take(ByVal Moved As List(Of Byte)) As Byte()
        ' Copying and clearing under one lock keeps bytes added in between from being lost, as
        ' long as writers lock the same list.
        SyncLock Moved
            Take = Moved.ToArray()
            Moved.Clear()
        End SyncLock
    End Function
End Class
