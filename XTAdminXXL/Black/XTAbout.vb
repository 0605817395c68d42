''' <summary>
''' Product name, version and copyright of the program. Both main programs open it through its
''' default instance.
''' </summary>
Public Class XTAbout

    Private Sub XTAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "About " & My.Application.Info.ProductName
        LabelProduct.Text = My.Application.Info.ProductName
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString()
        LabelCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Close()
    End Sub

End Class
