' Shows a device's own web pages: ChangeValue turns the device's address into an http URL and
' navigates the browser there, and closing the window raises onFormClosed.
Imports SolveTro

''' <summary>
''' Web browser on a device's own pages.
''' </summary>
Public Class XTBrowser

    Public Event onFormClosed()

    Private Sub XTBrowser_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent onFormClosed()
    End Sub

    Public Sub ChangeValue(ByVal m As AKSNMP.sModel)
        Dim Url As String = "http://" & If(m.IP.Contains(":"), "[" & m.IP & "]", m.IP) & "/"
        Text = "Browser - " & Url
        WebBrowser1.Navigate(Url)
    End Sub

End Class
