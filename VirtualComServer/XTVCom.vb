Imports Microsoft.Win32
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports ObbeVan
Imports SolveTro

''' <summary>
''' The virtual COM ports of VirtualComServer, reached by Remoting on this computer: lists them,
''' maps a device's port to a new one and deletes one.
''' </summary>
Public Class XTVCom

    Public Event onFormClosed()

    Private Const NO_SERVER As String = "VirtualComServer does not answer: "
    Private Server As RemoteServerClass

    Private Sub XTVCom_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 28282 is used unless the Settings key holds a positive RemotingPort.
        Dim RemotingPort As Integer = 28282
        Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey(MyRegKey & "\Settings")
        If Key IsNot Nothing Then
            If Val(Key.GetValue("RemotingPort", "")) > 0 Then RemotingPort = Val(Key.GetValue("RemotingPort", ""))
            Key.Close()
        End If
        ' The client channel is registered only when no channel named "tcp" exists, so reopening
        ' this window does not register a second one.
        If ChannelServices.GetChannel("tcp") Is Nothing Then ChannelServices.RegisterChannel(New TcpClientChannel(), False)
        ' GetObject only builds a proxy. A server that is not running shows up on the first call
        ' in ShowPorts.
        Server = Activator.GetObject(GetType(RemoteServerClass), "tcp://localhost:" & RemotingPort & "/VirtualComServer")
        ShowPorts()
    End Sub

    Private Sub XTVCom_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent onFormClosed()
    End Sub

    Private Sub ShowPorts()
        ListView1.Items.Clear()
        Try
            ' GetCom's keys are the port numbers. They are listed in ascending order, and each
            ' row's Name holds the number for ButtonDelete_Click.
            For Each Index As Integer In Server.GetCom().Keys.Cast(Of Integer).OrderBy(Function(i) i)
                Dim Display As Hashtable = Server.GetDisplay(Index)
                Dim Item As ListViewItem = ListView1.Items.Add(CStr(Index), "COM" & Index, "")
                Item.SubItems.Add(CStr(Display("DisplayRemoteName")))
                Item.SubItems.Add(CStr(Display("DisplayRemoteHost")))
                Item.SubItems.Add(CStr(Display("DisplayRemotePort")))
                ' Connected takes precedence. Otherwise the port shows Running when its State
                ' equals StateOnStart, and Stopped for any other state.
                Item.SubItems.Add(If(Display("Connected"), "Connected", If(Display("State") = StateOnStart, "Running", "Stopped")))
            Next
        Catch ex As Exception
            XTDialog.ShowMessage(NO_SERVER & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Proposes the first free COM number for the device's port, named after the device.
    ''' </summary>
    Public Sub ChangeValue(ByVal Port As String, ByVal m As AKSNMP.sModel)
        Dim Used() As String
        Try
            Used = Server.GetAllComs().Split(","c)
        Catch ex As Exception
            XTDialog.ShowMessage(NO_SERVER & ex.Message)
            Exit Sub
        End Try
        Dim Index As Integer = COM_START
        ' Picks the lowest number from COM_START that is neither in the server's list nor a serial
        ' port of this system: with COM1 and COM2 taken, COM3 is proposed.
        Do While Used.Contains("COM" & Index) Or IO.Ports.SerialPort.GetPortNames().Contains("COM" & Index)
            Index += 1
        Loop
        TextBoxCom.Text = "COM" & Index
        ' The device name is used when present; otherwise the host name.
        TextBoxName.Text = If(m.Device = "", m.Host, m.Device)
        TextBoxHost.Text = m.IP
        TextBoxPort.Text = Port
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        ' Mid from the fourth character gives the number: "COM12" gives 12. The Like test below
        ' accepts any case and needs a digit after COM.
        Dim Index As Integer = Val(Mid(TextBoxCom.Text, 4))
        If Not UCase(TextBoxCom.Text) Like "COM#*" Or Index < COM_START Or Index > COM_MAX Or Trim(TextBoxHost.Text) = "" Or Val(TextBoxPort.Text) <= 0 Then
            XTDialog.ShowMessage("Please enter a COM port (COM1 to COM999), the host and its port.")
            Exit Sub
        End If
        Dim htCom As New Hashtable
        ' The new port has no local port, zero timeouts and baud rate emulation 1. Its remote is
        ' stored as entry 1 and as the selection, so ReadCom finds it.
        htCom("LocalPort") = ""
        htCom("SelectedName") = Trim(TextBoxName.Text)
        htCom("SelectedHost") = Trim(TextBoxHost.Text)
        htCom("SelectedPort") = Trim(TextBoxPort.Text)
        htCom("PortTimeout") = "0"
        htCom("CloseTimeout") = "0"
        htCom("BaudrateEmulation") = "1"
        Dim htRemote As New Hashtable
        htRemote("RemoteName1") = Trim(TextBoxName.Text)
        htRemote("RemoteHost1") = Trim(TextBoxHost.Text)
        htRemote("RemotePort1") = Trim(TextBoxPort.Text)
        Try
            Dim Result As String = Server.SetRegistyCom(Index, htCom, htRemote)
            If Result <> "" Then XTDialog.ShowMessage(Result)
            ' ResetCom follows the registry write so the server takes the changed settings for
            ' this port.
            Server.ResetCom(Index)
        Catch ex As Exception
            XTDialog.ShowMessage(NO_SERVER & ex.Message)
            Exit Sub
        End Try
        ShowPorts()
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' The row's Name is the port number that ShowPorts stored, converted here to Integer.
        Dim Index As Integer = ListView1.SelectedItems(0).Name
        Try
            Dim Result As String = Server.DelRegistyCom(Index)
            If Result <> "" Then XTDialog.ShowMessage(Result)
            Server.ResetCom(Index)
        Catch ex As Exception
            XTDialog.ShowMessage(NO_SERVER & ex.Message)
            Exit Sub
        End Try
        ShowPorts()
    End Sub

End Class
