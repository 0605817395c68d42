<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTScanIPv4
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
        Me.LabelStart = New System.Windows.Forms.Label
        Me.TextBoxStart = New System.Windows.Forms.TextBox
        Me.LabelEnd = New System.Windows.Forms.Label
        Me.TextBoxEnd = New System.Windows.Forms.TextBox
        Me.ButtonScan = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.LabelResult = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LabelStart
        '
        Me.LabelStart.Location = New System.Drawing.Point(12, 15)
        Me.LabelStart.Name = "LabelStart"
        Me.LabelStart.Size = New System.Drawing.Size(90, 20)
        Me.LabelStart.Text = "Start address:"
        '
        'TextBoxStart
        '
        Me.TextBoxStart.Location = New System.Drawing.Point(105, 12)
        Me.TextBoxStart.Name = "TextBoxStart"
        Me.TextBoxStart.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxStart.TabIndex = 0
        '
        'LabelEnd
        '
        Me.LabelEnd.Location = New System.Drawing.Point(12, 41)
        Me.LabelEnd.Name = "LabelEnd"
        Me.LabelEnd.Size = New System.Drawing.Size(90, 20)
        Me.LabelEnd.Text = "End address:"
        '
        'TextBoxEnd
        '
        Me.TextBoxEnd.Location = New System.Drawing.Point(105, 38)
        Me.TextBoxEnd.Name = "TextBoxEnd"
        Me.TextBoxEnd.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxEnd.TabIndex = 1
        '
        'ButtonScan
        '
        Me.ButtonScan.Location = New System.Drawing.Point(240, 36)
        Me.ButtonScan.Name = "ButtonScan"
        Me.ButtonScan.Size = New System.Drawing.Size(75, 23)
        Me.ButtonScan.TabIndex = 2
        Me.ButtonScan.Text = "&Scan"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 70)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 16)
        '
        'LabelResult
        '
        Me.LabelResult.Location = New System.Drawing.Point(12, 92)
        Me.LabelResult.Name = "LabelResult"
        Me.LabelResult.Size = New System.Drawing.Size(303, 20)
        '
        'XTScanIPv4
        '
        Me.AcceptButton = Me.ButtonScan
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 120)
        Me.Controls.Add(Me.LabelStart)
        Me.Controls.Add(Me.TextBoxStart)
        Me.Controls.Add(Me.LabelEnd)
        Me.Controls.Add(Me.TextBoxEnd)
        Me.Controls.Add(Me.ButtonScan)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LabelResult)
        Me.Name = "XTScanIPv4"
        Me.Text = "Scan IPv4"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelStart As System.Windows.Forms.Label
    Friend WithEvents TextBoxStart As System.Windows.Forms.TextBox
    Friend WithEvents LabelEnd As System.Windows.Forms.Label
    Friend WithEvents TextBoxEnd As System.Windows.Forms.TextBox
    Friend WithEvents ButtonScan As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelResult As System.Windows.Forms.Label

End Class
