Public Class XTDialog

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
