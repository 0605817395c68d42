<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTSetIPV4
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
        Me.LabelModel = New System.Windows.Forms.Label
        Me.LabelModelValue = New System.Windows.Forms.Label
        Me.LabelMAC = New System.Windows.Forms.Label
        Me.LabelMACValue = New System.Windows.Forms.Label
        Me.LabelIP = New System.Windows.Forms.Label
        Me.LabelIPValue = New System.Windows.Forms.Label
        Me.LabelNewIP = New System.Windows.Forms.Label
        Me.TextBoxIP = New System.Windows.Forms.TextBox
        Me.LabelMask = New System.Windows.Forms.Label
        Me.TextBoxMask = New System.Windows.Forms.TextBox
        Me.LabelPC = New System.Windows.Forms.Label
        Me.LabelPCValue = New System.Windows.Forms.Label
        Me.ButtonSet = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelModel
        '
        Me.LabelModel.Location = New System.Drawing.Point(12, 15)
        Me.LabelModel.Name = "LabelModel"
        Me.LabelModel.Size = New System.Drawing.Size(90, 20)
        Me.LabelModel.Text = "Model:"
        '
        'LabelModelValue
        '
        Me.LabelModelValue.Location = New System.Drawing.Point(105, 15)
        Me.LabelModelValue.Name = "LabelModelValue"
        Me.LabelModelValue.Size = New System.Drawing.Size(200, 20)
        Me.LabelModelValue.Text = ""
        '
        'LabelMAC
        '
        Me.LabelMAC.Location = New System.Drawing.Point(12, 38)
        Me.LabelMAC.Name = "LabelMAC"
        Me.LabelMAC.Size = New System.Drawing.Size(90, 20)
        Me.LabelMAC.Text = "MAC address:"
        '
        'LabelMACValue
        '
        Me.LabelMACValue.Location = New System.Drawing.Point(105, 38)
        Me.LabelMACValue.Name = "LabelMACValue"
        Me.LabelMACValue.Size = New System.Drawing.Size(200, 20)
        Me.LabelMACValue.Text = ""
        '
        'LabelIP
        '
        Me.LabelIP.Location = New System.Drawing.Point(12, 61)
        Me.LabelIP.Name = "LabelIP"
        Me.LabelIP.Size = New System.Drawing.Size(90, 20)
        Me.LabelIP.Text = "IP address:"
        '
        'LabelIPValue
        '
        Me.LabelIPValue.Location = New System.Drawing.Point(105, 61)
        Me.LabelIPValue.Name = "LabelIPValue"
        Me.LabelIPValue.Size = New System.Drawing.Size(200, 20)
        Me.LabelIPValue.Text = ""
        '
        'LabelNewIP
        '
        Me.LabelNewIP.Location = New System.Drawing.Point(12, 87)
        Me.LabelNewIP.Name = "LabelNewIP"
        Me.LabelNewIP.Size = New System.Drawing.Size(90, 20)
        Me.LabelNewIP.Text = "New address:"
        '
        'TextBoxIP
        '
        Me.TextBoxIP.Location = New System.Drawing.Point(105, 84)
        Me.TextBoxIP.Name = "TextBoxIP"
        Me.TextBoxIP.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxIP.TabIndex = 0
        '
        'LabelMask
        '
        Me.LabelMask.Location = New System.Drawing.Point(12, 113)
        Me.LabelMask.Name = "LabelMask"
        Me.LabelMask.Size = New System.Drawing.Size(90, 20)
        Me.LabelMask.Text = "Subnet mask:"
        '
        'TextBoxMask
        '
        Me.TextBoxMask.Location = New System.Drawing.Point(105, 110)
        Me.TextBoxMask.Name = "TextBoxMask"
        Me.TextBoxMask.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxMask.TabIndex = 1
        '
        'LabelPC
        '
        Me.LabelPC.Location = New System.Drawing.Point(12, 139)
        Me.LabelPC.Name = "LabelPC"
        Me.LabelPC.Size = New System.Drawing.Size(90, 20)
        Me.LabelPC.Text = "This PC:"
        '
        'LabelPCValue
        '
        Me.LabelPCValue.Location = New System.Drawing.Point(105, 139)
        Me.LabelPCValue.Name = "LabelPCValue"
        Me.LabelPCValue.Size = New System.Drawing.Size(200, 20)
        Me.LabelPCValue.Text = ""
        '
        'ButtonSet
        '
        Me.ButtonSet.Location = New System.Drawing.Point(240, 108)
        Me.ButtonSet.Name = "ButtonSet"
        Me.ButtonSet.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSet.TabIndex = 2
        Me.ButtonSet.Text = "&Set IP"
        '
        'XTSetIPV4
        '
        Me.AcceptButton = Me.ButtonSet
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 170)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.LabelModelValue)
        Me.Controls.Add(Me.LabelMAC)
        Me.Controls.Add(Me.LabelMACValue)
        Me.Controls.Add(Me.LabelIP)
        Me.Controls.Add(Me.LabelIPValue)
        Me.Controls.Add(Me.LabelNewIP)
        Me.Controls.Add(Me.TextBoxIP)
        Me.Controls.Add(Me.LabelMask)
        Me.Controls.Add(Me.TextBoxMask)
        Me.Controls.Add(Me.LabelPC)
        Me.Controls.Add(Me.LabelPCValue)
        Me.Controls.Add(Me.ButtonSet)
        Me.Name = "XTSetIPV4"
        Me.Text = "Set IPv4 address"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelModel As System.Windows.Forms.Label
    Friend WithEvents LabelModelValue As System.Windows.Forms.Label
    Friend WithEvents LabelMAC As System.Windows.Forms.Label
    Friend WithEvents LabelMACValue As System.Windows.Forms.Label
    Friend WithEvents LabelIP As System.Windows.Forms.Label
    Friend WithEvents LabelIPValue As System.Windows.Forms.Label
    Friend WithEvents LabelNewIP As System.Windows.Forms.Label
    Friend WithEvents TextBoxIP As System.Windows.Forms.TextBox
    Friend WithEvents LabelMask As System.Windows.Forms.Label
    Friend WithEvents TextBoxMask As System.Windows.Forms.TextBox
    Friend WithEvents LabelPC As System.Windows.Forms.Label
    Friend WithEvents LabelPCValue As System.Windows.Forms.Label
    Friend WithEvents ButtonSet As System.Windows.Forms.Button

End Class
