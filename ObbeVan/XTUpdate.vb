Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports SolveTro

''' <summary>
''' Firmware update: the chosen file goes to the selected device by TFTP (RFC 1350: write request,
''' octet mode, 512-byte blocks, each acknowledged). The device then restarts; it leaves the tree
''' until it answers the SNMP query again.
''' </summary>
Public Class XTUpdate

    Public Delegate Sub MyCallback(ByVal m As AKSNMP.sModel, ByVal IP As String)
    ''' <summary>
    ''' Called once after a successful update with the reply the device gave after its restart.
    ''' </summary>
    Public onDataArrival As MyCallback
    Public Event onDeleteEntry(ByVal Key As String)
    ''' <summary>
    ''' Passed ByRef so a handler can replace m with the entry it holds for Key. ChangeValue then
    ''' shows whatever comes back.
    ''' </summary>
    Public Event onGetEntry(ByVal Key As String, ByRef m As AKSNMP.sModel)
    Public Event onFormClosed()

    Private Const TFTP_PORT As Integer = 69
    Private Const TFTP_BLOCK As Integer = 512
    Private Const TFTP_TIMEOUT As Integer = 2000
    Private Const TFTP_RETRIES As Integer = 3
    Private Const RESTART_SECONDS As Integer = 30

    Private WithEvents SNMP As New AKSNMP()
    ''' <summary>
    ''' These three fields are set by SNMP_onDataArrival and polled by the wait loop in
    ''' ButtonUpdate_Click. Only a reply from the address in Awaited counts.
    ''' </summary>
    Private Awaited As String
    Private Answer As AKSNMP.sModel
    Private Answered As Boolean

    Private Sub XTUpdate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SNMP.Close()
        RaiseEvent onFormClosed()
    End Sub

    Public Sub ChangeValue(ByVal m As AKSNMP.sModel)
        ' Rows are keyed by IP, and Items(key) is Nothing when no row has it, so each device
        ' appears once and is refreshed in place.
        Dim Item As ListViewItem = ListView1.Items(m.IP)
        If Item Is Nothing Then Item = ListView1.Items.Add(m.IP, m.IP, "")
        Item.SubItems.Clear()
        ' Text is set again after the clear, so the row reads address, model, release, version.
        Item.Text = m.IP
        Item.SubItems.Add(m.Model)
        Item.SubItems.Add(m.Release)
        Item.SubItems.Add(m.Version)
        Item.Tag = m
        Item.Selected = True
    End Sub

    Private Function SelectedDevice(ByRef m As AKSNMP.sModel) As Boolean
        If ListView1.SelectedItems.Count = 0 Then
            XTDialog.ShowMessage("Please choose a device in the tree first.")
            Return False
        End If
        ' Tag holds the sModel that ChangeValue stored for this row.
        m = ListView1.SelectedItems(0).Tag
        Return True
    End Function

    Private Sub ButtonFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFile.Click
        Dim m As AKSNMP.sModel = Nothing
        If Not SelectedDevice(m) Then Exit Sub
        ' When the device names its update file, only that name is offered: UpdateFile "fw.bin"
        ' gives the filter "fw.bin|fw.bin".
        If m.UpdateFile = "" Then
            OpenFileDialog1.Filter = "*.*|*.*"
        Else
            OpenFileDialog1.Filter = m.UpdateFile & "|" & m.UpdateFile
        End If
        If OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then TextBoxFile.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub ButtonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUpdate.Click
        Dim m As AKSNMP.sModel = Nothing
        If Not SelectedDevice(m) Then Exit Sub
        If Not File.Exists(TextBoxFile.Text) Then
            XTDialog.ShowMessage("Please choose the firmware file.")
            Exit Sub
        End If

        ButtonUpdate.Enabled = False
        Try
            LabelStatus.Text = "Sending " & Path.GetFileName(TextBoxFile.Text) & " to " & m.IP
            SendFile(m.IP, TextBoxFile.Text)
        Catch ex As Exception
            LabelStatus.Text = ""
            ButtonUpdate.Enabled = True
            XTDialog.ShowMessage("Update of " & m.IP & " failed: " & ex.Message)
            Exit Sub
        End Try
        ' The device leaves the tree before it restarts. It comes back through onDataArrival only
        ' if it answers.
        RaiseEvent onDeleteEntry(m.IP)

        ' The device restarts with the new firmware; it is asked until it answers.
        LabelStatus.Text = "Waiting for " & m.IP & " to restart"
        Awaited = m.IP
        Answered = False
        Dim Deadline As DateTime = DateTime.Now.AddSeconds(RESTART_SECONDS)
        ' Asks once a second for up to RESTART_SECONDS, checking every 20 ms. DoEvents keeps the
        ' window responsive between checks.
        Do Until Answered Or DateTime.Now > Deadline
            SNMP.Ping(m.IP)
            Dim NextPing As DateTime = DateTime.Now.AddSeconds(1)
            Do Until Answered Or DateTime.Now > NextPing
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        Loop
        ButtonUpdate.Enabled = True
        If Not Answered Then
            LabelStatus.Text = ""
            XTDialog.ShowMessage("The device " & m.IP & " did not answer after the update.")
            Exit Sub
        End If

        If onDataArrival IsNot Nothing Then onDataArrival(Answer, m.IP)
        Dim Entry As AKSNMP.sModel = Answer
        ' onGetEntry may swap Entry for the stored entry of this IP before the row and status show
        ' it.
        RaiseEvent onGetEntry(m.IP, Entry)
        ChangeValue(Entry)
        LabelStatus.Text = m.IP & ": release " & Entry.Release & ", version " & Entry.Version
    End Sub

    Private Sub SNMP_onDataArrival(ByVal Model As AKSNMP.sModel, ByVal IP As String) Handles SNMP.onDataArrival
        If IP = Awaited Then
            Answer = Model
            Answered = True
        End If
    End Sub

    Private Sub SendFile(ByVal IP As String, ByVal FileName As String)
        Dim Data() As Byte = File.ReadAllBytes(FileName)
        Dim Server As New IPEndPoint(IPAddress.Parse(IP), TFTP_PORT)
        ' The +1 always adds a final block shorter than 512 bytes. For 1000 bytes there are 2
        ' blocks (512, 488). For 1024 bytes there are 3, and the last is empty, which ends the
        ' file.
        Dim Blocks As Integer = Data.Length \ TFTP_BLOCK + 1

        Using UDP As New UdpClient(Server.AddressFamily)
            UDP.Client.ReceiveTimeout = TFTP_TIMEOUT
            ' Write request: opcode 2, file name, 0, mode, 0; the device acknowledges it as block 0.
            Dim Packet As New MemoryStream(System.Text.Encoding.ASCII.GetBytes(ChrW(0) & ChrW(2) & Path.GetFileName(FileName) & ChrW(0) & "octet" & ChrW(0)))
            ' Block 0 is the write request, so the loop runs to Blocks inclusive.
            For Block As Integer = 0 To Blocks
                If Block > 0 Then
                    ' Data: opcode 3, block number, up to 512 bytes; a shorter block ends the file.
                    Dim Offset As Integer = (Block - 1) * TFTP_BLOCK
                    Dim Size As Integer = Math.Min(TFTP_BLOCK, Data.Length - Offset)
                    Packet = New MemoryStream()
                    ' The block number goes in two bytes, high first: block 300 gives 1, 44.
                    Packet.Write(New Byte() {0, 3, (Block >> 8) And 255, Block And 255}, 0, 4)
                    Packet.Write(Data, Offset, Size)
                End If
                ' Block And 65535 matches the 16-bit number the device acknowledges.
                Exchange(UDP, Packet.ToArray(), Server, Block And 65535)
                ' Progress example: block 1 of 2 shows 50.
                ProgressBar1.Value = 100 * Block \ Blocks
                Application.DoEvents()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Sends Packet until the acknowledgement of Block arrives. The device answers the write
    ''' request from a new port, which then takes the rest of the transfer.
    ''' </summary>
    Private Sub Exchange(ByVal UDP As UdpClient, ByVal Packet() As Byte, ByRef Server As IPEndPoint, ByVal Block As Integer)
        For Attempt As Integer = 1 To TFTP_RETRIES
            UDP.Send(Packet, Packet.Length, Server)
            ' A receive time-out ends only this attempt and the packet is sent again. Other errors
            ' leave Exchange and fail the update.
            Try
                Do
                    Dim From As New IPEndPoint(IPAddress.Any, 0)
                    Dim Reply() As Byte = UDP.Receive(From)
                    ' Short replies are skipped. The reply to the write request (opcode 2) may
                    ' come from any port. After that, only the endpoint that answered is accepted.
                    If Reply.Length < 4 Or (Packet(1) <> 2 And Not From.Equals(Server)) Then Continue Do
                    If Reply(1) = 5 Then
                        ' Opcode 5 is a TFTP error. Reply(3) is the low byte of its code, and the
                        ' message follows without its closing zero.
                        Throw New IOException("TFTP error " & Reply(3) & ": " & System.Text.Encoding.ASCII.GetString(Reply, 4, Reply.Length - 4).TrimEnd(ChrW(0)))
                    End If
                    ' Opcode 4 is an acknowledgement. Its two-byte number must equal Block. Server
                    ' takes the sender's endpoint, so SendFile sends later blocks to the device's
                    ' new port.
                    If Reply(1) = 4 And Reply(2) * 256 + Reply(3) = Block Then
                        Server = From
                        Exit Sub
                    End If
                Loop
            Catch ex As SocketException When ex.SocketErrorCode = SocketError.TimedOut Or ex.SocketErrorCode = SocketError.WouldBlock
            End Try
        Next
        ' Reached after TFTP_RETRIES sends with no matching acknowledgement, about 6 seconds in
        ' all.
        Throw New TimeoutException("TFTP time-out, no answer from " & Server.Address.ToString())
    End Sub

End Class
