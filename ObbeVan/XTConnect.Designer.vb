<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTConnect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelAddress = New System.Windows.Forms.Label
        Me.ComboAddress = New System.Windows.Forms.ComboBox
        Me.LabelPort = New System.Windows.Forms.Label
        Me.ComboPort = New System.Windows.Forms.ComboBox
        Me.ButtonConnect = New System.Windows.Forms.Button
        Me.TextBoxTerminal = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'LabelAddress
        '
        Me.LabelAddress.Location = New System.Drawing.Point(12, 15)
        Me.LabelAddress.Name = "LabelAddress"
        Me.LabelAddress.Size = New System.Drawing.Size(60, 20)
        Me.LabelAddress.Text = "Address:"
        '
        'ComboAddress
        '
        Me.ComboAddress.Location = New System.Drawing.Point(75, 12)
        Me.ComboAddress.Name = "ComboAddress"
        Me.ComboAddress.Size = New System.Drawing.Size(150, 21)
        Me.ComboAddress.TabIndex = 0
        '
        'LabelPort
        '
        Me.LabelPort.Location = New System.Drawing.Point(240, 15)
        Me.LabelPort.Name = "LabelPort"
        Me.LabelPort.Size = New System.Drawing.Size(60, 20)
        Me.LabelPort.Text = "Port:"
        '
        'ComboPort
        '
        Me.ComboPort.Location = New System.Drawing.Point(303, 12)
        Me.ComboPort.Name = "ComboPort"
        Me.ComboPort.Size = New System.Drawing.Size(80, 21)
        Me.ComboPort.TabIndex = 1
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Location = New System.Drawing.Point(398, 10)
        Me.ButtonConnect.Name = "ButtonConnect"
        Me.ButtonConnect.Size = New System.Drawing.Size(90, 23)
        Me.ButtonConnect.TabIndex = 2
        Me.ButtonConnect.Text = "&Connect"
        '
        'TextBoxTerminal
        '
        Me.TextBoxTerminal.Location = New System.Drawing.Point(12, 42)
        Me.TextBoxTerminal.Name = "TextBoxTerminal"
        Me.TextBoxTerminal.Size = New System.Drawing.Size(760, 510)
        Me.TextBoxTerminal.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBoxTerminal.BackColor = System.Drawing.Color.Black
        Me.TextBoxTerminal.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.TextBoxTerminal.ForeColor = System.Drawing.Color.White
        Me.TextBoxTerminal.Multiline = True
        Me.TextBoxTerminal.AcceptsReturn = True
        Me.TextBoxTerminal.ReadOnly = True
        Me.TextBoxTerminal.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxTerminal.TabIndex = 3
        '
        'XTConnect
        '
        Me.AcceptButton = Me.ButtonConnect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 564)
        Me.Controls.Add(Me.LabelAddress)
        Me.Controls.Add(Me.ComboAddress)
        Me.Controls.Add(Me.LabelPort)
        Me.Controls.Add(Me.ComboPort)
        Me.Controls.Add(Me.ButtonConnect)
        Me.Controls.Add(Me.TextBoxTerminal)
        Me.Name = "XTConnect"
        Me.Text = "XT-Connect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelAddress As System.Windows.Forms.Label
    Friend WithEvents ComboAddress As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPort As System.Windows.Forms.Label
    Friend WithEvents ComboPort As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonConnect As System.Windows.Forms.Button
    Friend WithEvents TextBoxTerminal As System.Windows.Forms.TextBox

End Class
