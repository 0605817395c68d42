<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class VirtualComServer
    Inherits System.Windows.Forms.Form

    'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows-Formular-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows-Formular-Designer erforderlich.
    'Kann mit dem Windows-Formular-Designer modifiziert werden.  
    'Die Verwendung des Code-Editors zum Bearbeiten ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VirtualComServer))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.AxVSPortAx1 = New AxVSPortLib.AxVSPortAx()
        CType(Me.AxVSPortAx1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxVSPortAx1
        '
        CType(Me.AxVSPortAx1, System.Windows.Forms.AxHost).Enabled = True
        Me.AxVSPortAx1.Location = New System.Drawing.Point(16, 4)
        Me.AxVSPortAx1.Name = "AxVSPortAx1"
        CType(Me.AxVSPortAx1, System.Windows.Forms.AxHost).OcxState = CType(resources.GetObject("AxVSPortAx1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxVSPortAx1.Size = New System.Drawing.Size(32, 32)
        Me.AxVSPortAx1.TabIndex = 1
        '
        'VirtualComServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(64, 41)
        Me.Controls.Add(Me.AxVSPortAx1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "VirtualComServer"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.Text = "VirtualComServer"
        CType(Me.AxVSPortAx1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents AxVSPortAx1 As AxVSPortLib.AxVSPortAx

End Class
