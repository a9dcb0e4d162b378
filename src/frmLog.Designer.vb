<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLog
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.lblPortList = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstLog
        '
        Me.lstLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.IntegralHeight = False
        Me.lstLog.Name = "lstLog"
        Me.lstLog.TabIndex = 0
        '
        'lblPort
        '
        Me.lblPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(600, 18)
        Me.lblPort.TabIndex = 1
        Me.lblPort.Text = "Port in use:"
        '
        'lblPortList
        '
        Me.lblPortList.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPortList.Name = "lblPortList"
        Me.lblPortList.Size = New System.Drawing.Size(600, 18)
        Me.lblPortList.TabIndex = 2
        Me.lblPortList.Text = "Ports:"
        '
        'frmLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 300)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.lblPortList)
        Me.Controls.Add(Me.lblPort)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmLog"
        Me.Text = "FCx - Debug Log"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblPortList As System.Windows.Forms.Label
End Class
