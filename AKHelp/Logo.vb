''' <summary>
''' The splash window shown at start; it closes itself after three seconds. Its picture is a blank
''' placeholder.
''' </summary>
Public Class Logo

    Private Sub Logo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PictureBox1.Image = New Bitmap(ClientSize.Width, ClientSize.Height)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Close()
    End Sub

End Class
