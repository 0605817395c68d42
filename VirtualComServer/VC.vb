''' <summary>
''' One virtual COM port: its settings as GetConfig reads them, the state of its bridge, and the
''' bytes moved since GetReceive and GetTransmit last took them.
''' </summary>
Public Class VC
    Public DisplayComPort As String = ""
    Public DisplayLocalPort As String = ""
    Public DisplayRemoteName As String = ""
    Public DisplayRemoteHost As String = ""
    Public DisplayRemotePort As String = ""
    Public PortTimeout As Integer           ' ticks of 1/TIMEOUT1SEKUNDE s
    Public CloseTimeout As Integer          ' ticks of 1/TIMEOUT1SEKUNDE s
    Public BaudrateEmulation As Integer
    Public ReadyToGo As Boolean

    Public Connected As Boolean
    Public Receive As New List(Of Byte)     ' from the network to the COM port
    Public Transmit As New List(Of Byte)    ' from the COM port to the network
End Class
