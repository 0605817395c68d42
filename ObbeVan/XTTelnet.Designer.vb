<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTTelnet
    Inherits XTConnect

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ComboPort
        '
        Me.ComboPort.Text = "23"
        '
        'XTTelnet
        '
        Me.Name = "XTTelnet"
        Me.Text = "Telnet"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
