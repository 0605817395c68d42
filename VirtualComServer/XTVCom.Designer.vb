<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XTVCom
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
        Me.ColumnCom = New System.Windows.Forms.ColumnHeader
        Me.ColumnName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHost = New System.Windows.Forms.ColumnHeader
        Me.ColumnPort = New System.Windows.Forms.ColumnHeader
        Me.ColumnState = New System.Windows.Forms.ColumnHeader
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.LabelCom = New System.Windows.Forms.Label
        Me.TextBoxCom = New System.Windows.Forms.TextBox
        Me.LabelName = New System.Windows.Forms.Label
        Me.TextBoxName = New System.Windows.Forms.TextBox
        Me.LabelHost = New System.Windows.Forms.Label
        Me.TextBoxHost = New System.Windows.Forms.TextBox
        Me.LabelPort = New System.Windows.Forms.Label
        Me.TextBoxPort = New System.Windows.Forms.TextBox
        Me.ButtonSave = New System.Windows.Forms.Button
        Me.ButtonDelete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ColumnCom
        '
        Me.ColumnCom.Name = "ColumnCom"
        Me.ColumnCom.Text = "Port"
        Me.ColumnCom.Width = 70
        '
        'ColumnName
        '
        Me.ColumnName.Name = "ColumnName"
        Me.ColumnName.Text = "Name"
        Me.ColumnName.Width = 140
        '
        'ColumnHost
        '
        Me.ColumnHost.Name = "ColumnHost"
        Me.ColumnHost.Text = "Host"
        Me.ColumnHost.Width = 120
        '
        'ColumnPort
        '
        Me.ColumnPort.Name = "ColumnPort"
        Me.ColumnPort.Text = "Remote port"
        Me.ColumnPort.Width = 80
        '
        'ColumnState
        '
        Me.ColumnState.Name = "ColumnState"
        Me.ColumnState.Text = "State"
        Me.ColumnState.Width = 90
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(12, 12)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(520, 180)
        Me.ListView1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnCom, Me.ColumnName, Me.ColumnHost, Me.ColumnPort, Me.ColumnState})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.MultiSelect = False
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'LabelCom
        '
        Me.LabelCom.Location = New System.Drawing.Point(12, 200)
        Me.LabelCom.Name = "LabelCom"
        Me.LabelCom.Size = New System.Drawing.Size(70, 16)
        Me.LabelCom.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.LabelCom.Text = "COM port:"
        '
        'TextBoxCom
        '
        Me.TextBoxCom.Location = New System.Drawing.Point(12, 218)
        Me.TextBoxCom.Name = "TextBoxCom"
        Me.TextBoxCom.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxCom.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TextBoxCom.TabIndex = 1
        '
        'LabelName
        '
        Me.LabelName.Location = New System.Drawing.Point(82, 200)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(140, 16)
        Me.LabelName.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.LabelName.Text = "Name:"
        '
        'TextBoxName
        '
        Me.TextBoxName.Location = New System.Drawing.Point(82, 218)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(134, 20)
        Me.TextBoxName.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TextBoxName.TabIndex = 2
        '
        'LabelHost
        '
        Me.LabelHost.Location = New System.Drawing.Point(222, 200)
        Me.LabelHost.Name = "LabelHost"
        Me.LabelHost.Size = New System.Drawing.Size(120, 16)
        Me.LabelHost.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.LabelHost.Text = "Host:"
        '
        'TextBoxHost
        '
        Me.TextBoxHost.Location = New System.Drawing.Point(222, 218)
        Me.TextBoxHost.Name = "TextBoxHost"
        Me.TextBoxHost.Size = New System.Drawing.Size(114, 20)
        Me.TextBoxHost.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TextBoxHost.TabIndex = 3
        '
        'LabelPort
        '
        Me.LabelPort.Location = New System.Drawing.Point(342, 200)
        Me.LabelPort.Name = "LabelPort"
        Me.LabelPort.Size = New System.Drawing.Size(70, 16)
        Me.LabelPort.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.LabelPort.Text = "Remote port:"
        '
        'TextBoxPort
        '
        Me.TextBoxPort.Location = New System.Drawing.Point(342, 218)
        Me.TextBoxPort.Name = "TextBoxPort"
        Me.TextBoxPort.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxPort.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.TextBoxPort.TabIndex = 4
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(416, 216)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(60, 23)
        Me.ButtonSave.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.ButtonSave.TabIndex = 5
        Me.ButtonSave.Text = "&Save"
        '
        'ButtonDelete
        '
        Me.ButtonDelete.Location = New System.Drawing.Point(480, 216)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(60, 23)
        Me.ButtonDelete.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.ButtonDelete.TabIndex = 6
        Me.ButtonDelete.Text = "&Delete"
        '
        'XTVCom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 250)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.LabelCom)
        Me.Controls.Add(Me.TextBoxCom)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TextBoxName)
        Me.Controls.Add(Me.LabelHost)
        Me.Controls.Add(Me.TextBoxHost)
        Me.Controls.Add(Me.LabelPort)
        Me.Controls.Add(Me.TextBoxPort)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonDelete)
        Me.Name = "XTVCom"
        Me.Text = "VirtualCom"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ColumnCom As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHost As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnPort As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnState As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents LabelCom As System.Windows.Forms.Label
    Friend WithEvents TextBoxCom As System.Windows.Forms.TextBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents LabelHost As System.Windows.Forms.Label
    Friend WithEvents TextBoxHost As System.Windows.Forms.TextBox
    Friend WithEvents LabelPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxPort As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button

End Class
