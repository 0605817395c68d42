Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Terminal on a TCP connection: what arrives is shown, what the user types is sent. XTTelnet and
''' XTSerial are the same terminal on telnet and on a serial port.
''' </summary>
Public Class XTConnect

    Public Event onFormClosed()

    Protected CloseText As String = "Dis&connect"
    Private OpenText As String
    Private Link As Stream

    Public Sub ChangeValue(ByVal IP As String, ByVal Port As String)
        CloseLink()
        ComboAddress.Text = IP
        ComboPort.Text = Port
        OpenLink()
    End Sub

    Private Sub XTConnect_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CloseLink()
        RaiseEvent onFormClosed()
    End Sub

    Private Sub ButtonConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConnect.Click
        If Link Is Nothing Then
            OpenLink()
        Else
            CloseLink()
        End If
    End Sub

    Private Sub OpenLink()
        If Trim(ComboAddress.Text) = "" Or Trim(ComboPort.Text) = "" Then
            XTDialog.ShowMessage("Please enter " & LabelAddress.Text.TrimEnd(":"c) & " and " & LabelPort.Text.TrimEnd(":"c) & ".")
            Exit Sub
        End If
        Try
            Link = Open(Trim(ComboAddress.Text), Trim(ComboPort.Text))
        Catch ex As Exception
            XTDialog.ShowMessage(Trim(ComboAddress.Text) & " " & Trim(ComboPort.Text) & ": " & ex.Message)
            Exit Sub
        End Try
        OpenText = ButtonConnect.Text
        ButtonConnect.Text = CloseText
        Dim Reader As New Thread(AddressOf ReadLoop)
        Reader.IsBackground = True
        Reader.Start(Link)
    End Sub

    ''' <summary>Opens the connection that the terminal uses.</summary>
    Protected Overridable Function Open(ByVal Address As String, ByVal Port As String) As Stream
        Return New TcpClient(Address, CInt(Port)).GetStream()
    End Function

    Private Sub CloseLink()
        If Link Is Nothing Then Exit Sub
        Link.Close()
        Link = Nothing
        ButtonConnect.Text = OpenText
    End Sub

    Private Sub ReadLoop(ByVal State As Object)
        Dim Opened As Stream = State
        Try
            Do
                Dim Buffer(4095) As Byte
                Dim Count As Integer = Opened.Read(Buffer, 0, Buffer.Length)
                If Count <= 0 Then Exit Do
                ' Received may answer through Send, so it runs on the window's thread too.
                BeginInvoke(New Action(Sub() TextBoxTerminal.AppendText(Received(Buffer, Count))))
            Loop
            ' The other side has closed the connection.
            BeginInvoke(New Action(Of Stream)(AddressOf Ended), Opened)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Ended(ByVal Opened As Stream)
        If Opened Is Link Then CloseLink()
    End Sub

    ''' <summary>The text to show for bytes that arrived: each byte as the character of that code.</summary>
    Protected Overridable Function Received(ByVal Data() As Byte, ByVal Count As Integer) As String
        Return New String(Data.Take(Count).Select(Function(b) ChrW(b)).ToArray())
    End Function

    Protected Sub Send(ByVal Data() As Byte)
        If Link Is Nothing Then Exit Sub
        Try
            Link.Write(Data, 0, Data.Length)
            Link.Flush()
        Catch ex As Exception
            XTDialog.ShowMessage(ex.Message)
        End Try
    End Sub

    Private Sub TextBoxTerminal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxTerminal.KeyPress
        e.Handled = True
        If e.KeyChar = vbCr Then
            Send(New Byte() {13, 10})
        Else
            Send(New Byte() {AscW(e.KeyChar) And 255})
        End If
    End Sub

End Class
