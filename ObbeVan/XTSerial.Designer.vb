<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTSerial
    Inherits XTConnect

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'LabelAddress
        '
        Me.LabelAddress.Text = "Port:"
        '
        'LabelPort
        '
        Me.LabelPort.Text = "Baud rate:"
        '
        'ComboPort
        '
        Me.ComboPort.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.ComboPort.Text = "9600"
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Text = "&Open"
        '
        'XTSerial
        '
        Me.Name = "XTSerial"
        Me.Text = "Serial terminal"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
