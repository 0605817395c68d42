Imports SolveTro

''' <summary>
''' Sets a device's IPv4 address and subnet mask. One UDP datagram to the device's current address
''' names the device by its MAC: "SETIP", the 6 MAC bytes, the 4 address bytes and the 4 mask bytes.
''' </summary>
Public Class XTSetIPV4

    Public MyIPV4Address As String = ""
    Public Event onDeleteEntry(ByVal Key As String)
    Public Event onFormClosed()

    Private Const SETIP_PORT As Integer = 1001
    Private Device As AKSNMP.sModel

    Private Sub XTSetIPV4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabelPCValue.Text = MyIPV4Address
        TextBoxMask.Text = "255.255.255.0"
    End Sub

    Private Sub XTSetIPV4_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent onFormClosed()
    End Sub

    Public Sub ChangeValue(ByVal m As AKSNMP.sModel)
        Device = m
        LabelModelValue.Text = m.Model
        LabelMACValue.Text = ""
        For Each c As Char In m.MAC
            LabelMACValue.Text &= If(LabelMACValue.Text = "", "", ":") & Hex(AscW(c)).PadLeft(2, "0"c)
        Next
        LabelIPValue.Text = m.IP
        TextBoxIP.Text = m.IP
    End Sub

    Private Sub ButtonSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSet.Click
        Dim NewIP, Mask As Long

        If Device.IP Is Nothing OrElse Len(Device.MAC) <> 6 Then
            XTDialog.ShowMessage("Please choose a device in the tree first.")
            Exit Sub
        End If
        If Not XTScanIPv4.ParseIPv4(TextBoxIP.Text, NewIP) Then
            XTDialog.ShowMessage("Please enter the new address as four numbers 0-255, for example 192.168.0.10.")
            Exit Sub
        End If
        ' A mask is a run of ones followed by zeros only, so the host part plus one is a power of two.
        If Not XTScanIPv4.ParseIPv4(TextBoxMask.Text, Mask) OrElse Mask = 0 OrElse ((&HFFFFFFFFL Xor Mask) And ((&HFFFFFFFFL Xor Mask) + 1)) <> 0 Then
            XTDialog.ShowMessage("Please enter a valid subnet mask, for example 255.255.255.0.")
            Exit Sub
        End If

        Dim Request(18) As Byte
        System.Text.Encoding.ASCII.GetBytes("SETIP").CopyTo(Request, 0)
        For i As Integer = 0 To 5
            Request(5 + i) = AscW(Device.MAC(i))
        Next
        For i As Integer = 0 To 3
            Request(11 + i) = (NewIP >> (24 - 8 * i)) And 255
            Request(15 + i) = (Mask >> (24 - 8 * i)) And 255
        Next
        Dim UDP As New AKUDP()
        UDP.Connect("", 0, 0)
        UDP.SendData(Request, Device.IP, SETIP_PORT)
        UDP.Close()

        Dim OldIP As String = Device.IP
        Device.IP = Trim(TextBoxIP.Text)
        LabelIPValue.Text = Device.IP
        RaiseEvent onDeleteEntry(OldIP)
        XTDialog.ShowMessage("The device " & LabelMACValue.Text & " now uses " & Device.IP & " / " & Trim(TextBoxMask.Text) & ".")
    End Sub

End Class
