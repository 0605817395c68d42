Imports SolveTro

''' <summary>
''' The terminal of XTConnect on a device's telnet port. Every option the device offers or asks for
''' is refused (WONT / DONT), and the negotiation is not shown.
''' </summary>
Public Class XTTelnet

    Private Const SE As Byte = 240
    Private Const SB As Byte = 250
    Private Const WILL As Byte = 251
    Private Const WONT As Byte = 252
    Private Const DO_ As Byte = 253
    Private Const DONT As Byte = 254
    Private Const IAC As Byte = 255

    ' 0: text, 1: after IAC, 2: the option of a command, 3: in a subnegotiation, 4: IAC in it
    Private State As Integer
    Private Command As Byte

    Public Overloads Sub ChangeValue(ByVal m As AKSNMP.sModel)
        ChangeValue(m.IP, "23")
    End Sub

    Protected Overrides Function Received(ByVal Data() As Byte, ByVal Count As Integer) As String
        Dim Text As New System.Text.StringBuilder()
        For i As Integer = 0 To Count - 1
            Dim b As Byte = Data(i)
            Select Case State
                Case 0
                    If b = IAC Then State = 1 Else Text.Append(ChrW(b))
                Case 1
                    Select Case b
                        Case IAC
                            Text.Append(ChrW(b))
                            State = 0
                        Case WILL, WONT, DO_, DONT
                            Command = b
                            State = 2
                        Case SB
                            State = 3
                        Case Else
                            State = 0
                    End Select
                Case 2
                    If Command = WILL Then Send(New Byte() {IAC, DONT, b})
                    If Command = DO_ Then Send(New Byte() {IAC, WONT, b})
                    State = 0
                Case 3
                    If b = IAC Then State = 4
                Case 4
                    State = If(b = SE, 0, 3)
            End Select
        Next
        Return Text.ToString()
    End Function

End Class
