Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports SolveTro

''' <summary>
''' Scans an IPv4 range: AKSNMP's query goes to every address of it, and each decoded reply is
''' handed to onDataArrival on the window's thread.
''' </summary>
Public Class XTScanIPv4

    Public Delegate Sub MyCallback(ByVal m As AKSNMP.sModel, ByVal IP As String)
    ''' <summary>
    ''' The owner sets this to receive each decoded reply on the window's thread, after Answered has
    ''' been counted; when it is Nothing, replies are only counted.
    ''' </summary>
    Public onDataArrival As MyCallback
    Public MyIPV4Address As String = ""
    Public Event onFormClosed()

    Private WithEvents SNMP As New AKSNMP()
    Private Scanned As Long
    Private Answered As Integer

    Private Sub XTScanIPv4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Address As IPAddress = Nothing
        If IPAddress.TryParse(MyIPV4Address, Address) AndAlso Address.AddressFamily = AddressFamily.InterNetwork Then
            Dim b() As Byte = Address.GetAddressBytes()
            TextBoxStart.Text = b(0) & "." & b(1) & "." & b(2) & ".1"
            TextBoxEnd.Text = b(0) & "." & b(1) & "." & b(2) & ".254"
        End If
    End Sub

    Private Sub XTScanIPv4_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SNMP.Close()
        RaiseEvent onFormClosed()
    End Sub

    Private Sub ButtonScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonScan.Click
        Dim First, Last As Long

        If Not ParseIPv4(TextBoxStart.Text, First) Or Not ParseIPv4(TextBoxEnd.Text, Last) Then
            XTDialog.ShowMessage("Please enter the start and end address as four numbers 0-255, for example 192.168.0.1.")
            Exit Sub
        End If
        If Last < First Then
            XTDialog.ShowMessage("The end address lies before the start address.")
            Exit Sub
        End If

        ButtonScan.Enabled = False
        Answered = 0
        ' Replies are counted while the scan runs, because Application.DoEvents lets the queued
        ' BeginInvoke calls from SNMP_onDataArrival execute between sends.
        For Scanned = 0 To Last - First
            Dim a As Long = First + Scanned
            SNMP.PingV4((a >> 24) & "." & ((a >> 16) And 255) & "." & ((a >> 8) And 255) & "." & (a And 255))
            ' Percent done: for .1 to .254 (254 addresses), when Scanned = 126 this is 100 * 127 \
            ' 254 = 50.
            ProgressBar1.Value = CInt(100 * (Scanned + 1) \ (Last - First + 1))
            ShowResult()
            Application.DoEvents()
        Next
        ' Sets the final count for the label, 254 for .1 to .254.
        Scanned = Last - First + 1
        ShowResult()
        ButtonScan.Enabled = True
    End Sub

    Private Sub ShowResult()
        LabelResult.Text = Scanned & " addresses scanned, " & Answered & " answered"
    End Sub

    Private Sub SNMP_onDataArrival(ByVal Model As AKSNMP.sModel, ByVal IP As String) Handles SNMP.onDataArrival
        Try
            ' BeginInvoke moves the count and the callback onto the window's thread, whichever
            ' thread raised the event. It throws InvalidOperationException once the window's
            ' handle is gone.
            BeginInvoke(New MethodInvoker(Sub()
                                              Answered += 1
                                              ShowResult()
                                              If onDataArrival IsNot Nothing Then onDataArrival(Model, IP)
                                          End Sub))
        Catch ex As InvalidOperationException
            ' The window has closed.
        End Try
    End Sub

    ''' <summary>
    ''' Reads an IPv4 address written as four numbers 0-255 into Value; False when it is not one.
    ''' </summary>
    Friend Shared Function ParseIPv4(ByVal Text As String, ByRef Value As Long) As Boolean
        Dim Parts() As String = Trim(Text).Split("."c)
        Dim n As Integer

        If Parts.Length <> 4 Then Return False
        Value = 0
        For Each Part As String In Parts
            If Not Integer.TryParse(Part, Globalization.NumberStyles.None, Nothing, n) OrElse n > 255 Then Return False
            Value = Value * 256 + n
        Next
        Return True
    End Function

End Class
