Imports System.IO
Imports System.IO.Ports

''' <summary>
''' The terminal of XTConnect on a local serial port: the system's port names are offered, and a
''' device path may be typed.
''' </summary>
Public Class XTSerial

    Private Sub XTSerial_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CloseText = "&Close"
        ComboAddress.Items.AddRange(SerialPort.GetPortNames())
        If ComboAddress.Items.Count > 0 Then ComboAddress.SelectedIndex = 0
    End Sub

    Protected Overrides Function Open(ByVal Address As String, ByVal Port As String) As Stream
        Dim Serial As New SerialPort(Address, CInt(Port))
        Try
            Serial.Open()
        Catch ex As IOException When File.Exists(Address)
            ' Mono's SerialPort fails on the modem lines of a pseudo-terminal, which is what a
            ' virtual COM port is there; such a port is opened as a file, without line settings.
            Return New FileStream(Address, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        End Try
        Return Serial.BaseStream
    End Function

End Class
