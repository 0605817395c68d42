''' <summary>
''' Deriving from MarshalByRefObject gives remote callers a proxy, so each call runs in the server
''' process rather than the caller's.
''' </summary>
Public Class RemoteServerClass
    Inherits MarshalByRefObject

    Function GetDisplay(ByVal index As Integer) As Hashtable
    End Function
    ' Registry com functions
    Function SetRegistyCom(ByVal index As Integer, ByVal htCom As Hashtable, ByVal htRemote As Hashtable) As String
    End Function
    Function SetRegistyCom2(ByVal index As Integer, ByVal htCom As Hashtable, ByVal htRemote As Hashtable) As String
    End Function
    Function DelRegistyCom(ByVal index As Integer) As String
    End Function
    ''' <summary>
    ''' Under Remoting, ByRef Hashtable arguments are serialized back to the caller, so the port
    ''' settings come back through htCom and htRemote.
    ''' </summary>
    Function GetRegistyCom(ByVal index As Integer, ByRef htCom As Hashtable, ByRef htRemote As Hashtable) As String
    End Function
    Function GetRegistyCom2(ByVal index As Integer, ByRef htCom As Hashtable, ByRef htRemote As Hashtable) As String
    End Function
    ' Running com functions
    Sub ResetCom(ByVal index As Integer)
    End Sub
    Function GetCom() As Hashtable
    End Function
    Sub SwitchRemote(ByVal index As Integer, ByVal RemoteName As String, ByVal RemoteHost As String, ByVal RemotePort As String)
    End Sub
    Sub SwitchRemote2(ByVal index As Integer, ByVal RemoteName As String, ByVal RemoteHost As String, ByVal RemotePort As String, ByVal RemoteOption As String)
    End Sub
    Function GetReceive(ByVal index As Integer) As Byte()
    End Function
    Function GetTransmit(ByVal index As Integer) As Byte()
    End Function
    Function GetAllComs() As String
    End Function
End Class
