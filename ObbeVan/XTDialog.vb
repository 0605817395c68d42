Public Class XTDialog

    '
    ' ShowMessage
    '
    ' shows Text in a new dialog and waits until it is closed
    '
    Public Shared Sub ShowMessage(ByVal Text As String)
        Using Dialog As New XTDialog
            Dialog.Message.Text = Text
            Dialog.ShowDialog()
        End Using
    End Sub

    '
    ' OK_Button Click
    '
    ' sets dialog result to OK
    '
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Also runs on Enter, since the form's AcceptButton is OK_Button.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
