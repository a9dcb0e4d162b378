<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tsmSetUp = New System.Windows.Forms.ToolStripMenuItem
        Me.gbChannel = New System.Windows.Forms.GroupBox
        Me.barVin = New System.Windows.Forms.ProgressBar
        Me.lblVoltMode = New System.Windows.Forms.Label
        Me.lblVin = New System.Windows.Forms.Label
        Me.lblFrequency = New System.Windows.Forms.Label
        Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tssOnLine = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.btnChangeVolt = New System.Windows.Forms.Button
        Me.btnPrescaler = New System.Windows.Forms.Button
        Me.gbChannel.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsmSetUp
        '
        Me.tsmSetUp.Name = "tsmSetUp"
        Me.tsmSetUp.Size = New System.Drawing.Size(48, 20)
        Me.tsmSetUp.Text = "SetUp"
        '
        'gbChannel
        '
        Me.gbChannel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.gbChannel.BackColor = System.Drawing.SystemColors.Control
        Me.gbChannel.Controls.Add(Me.barVin)
        Me.gbChannel.Controls.Add(Me.lblVoltMode)
        Me.gbChannel.Controls.Add(Me.lblVin)
        Me.gbChannel.Controls.Add(Me.lblFrequency)
        Me.gbChannel.Cursor = System.Windows.Forms.Cursors.No
        Me.gbChannel.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbChannel.Location = New System.Drawing.Point(127, 27)
        Me.gbChannel.Name = "gbChannel"
        Me.gbChannel.Size = New System.Drawing.Size(448, 197)
        Me.gbChannel.TabIndex = 0
        Me.gbChannel.TabStop = False
        Me.gbChannel.Text = "Gate"
        '
        'barVin
        '
        Me.barVin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.barVin.Location = New System.Drawing.Point(20, 145)
        Me.barVin.Maximum = 1024
        Me.barVin.Name = "barVin"
        Me.barVin.Size = New System.Drawing.Size(401, 32)
        Me.barVin.Step = 1
        Me.barVin.TabIndex = 7
        Me.barVin.Visible = False
        '
        'lblVoltMode
        '
        Me.lblVoltMode.BackColor = System.Drawing.SystemColors.Control
        Me.lblVoltMode.Cursor = System.Windows.Forms.Cursors.No
        Me.lblVoltMode.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoltMode.Location = New System.Drawing.Point(229, 145)
        Me.lblVoltMode.Name = "lblVoltMode"
        Me.lblVoltMode.Size = New System.Drawing.Size(106, 26)
        Me.lblVoltMode.TabIndex = 6
        Me.lblVoltMode.Text = "Vpeak"
        Me.lblVoltMode.Visible = False
        '
        'lblVin
        '
        Me.lblVin.AutoSize = True
        Me.lblVin.BackColor = System.Drawing.SystemColors.Control
        Me.lblVin.Cursor = System.Windows.Forms.Cursors.No
        Me.lblVin.Font = New System.Drawing.Font("Terminator Two", 35.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVin.Location = New System.Drawing.Point(12, 133)
        Me.lblVin.Name = "lblVin"
        Me.lblVin.Size = New System.Drawing.Size(153, 47)
        Me.lblVin.TabIndex = 5
        Me.lblVin.Text = "0,000"
        Me.lblVin.Visible = False
        '
        'lblFrequency
        '
        Me.lblFrequency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFrequency.BackColor = System.Drawing.SystemColors.Control
        Me.lblFrequency.Cursor = System.Windows.Forms.Cursors.No
        Me.lblFrequency.Font = New System.Drawing.Font("Terminator Two", 50.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrequency.Location = New System.Drawing.Point(12, 33)
        Me.lblFrequency.Name = "lblFrequency"
        Me.lblFrequency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFrequency.Size = New System.Drawing.Size(430, 67)
        Me.lblFrequency.TabIndex = 0
        Me.lblFrequency.Text = "0"
        '
        'tsmHelp
        '
        Me.tsmHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAbout})
        Me.tsmHelp.Name = "tsmHelp"
        Me.tsmHelp.Size = New System.Drawing.Size(40, 20)
        Me.tsmHelp.Text = "Help"
        '
        'tsmAbout
        '
        Me.tsmAbout.Name = "tsmAbout"
        Me.tsmAbout.Size = New System.Drawing.Size(103, 22)
        Me.tsmAbout.Text = "About"
        '
        'tsmFile
        '
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmExit})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(35, 20)
        Me.tsmFile.Text = "File"
        '
        'tsmExit
        '
        Me.tsmExit.Name = "tsmExit"
        Me.tsmExit.Size = New System.Drawing.Size(92, 22)
        Me.tsmExit.Text = "Exit"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssOnLine})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 240)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(584, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssOnLine
        '
        Me.tssOnLine.Name = "tssOnLine"
        Me.tssOnLine.Size = New System.Drawing.Size(59, 17)
        Me.tssOnLine.Text = "tssOnLine"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmSetUp, Me.tsmHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(584, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'btnChangeVolt
        '
        Me.btnChangeVolt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnChangeVolt.Location = New System.Drawing.Point(12, 186)
        Me.btnChangeVolt.Name = "btnChangeVolt"
        Me.btnChangeVolt.Size = New System.Drawing.Size(99, 34)
        Me.btnChangeVolt.TabIndex = 7
        Me.btnChangeVolt.Text = "Signal"
        Me.btnChangeVolt.UseVisualStyleBackColor = True
        '
        'btnPrescaler
        '
        Me.btnPrescaler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrescaler.Location = New System.Drawing.Point(12, 137)
        Me.btnPrescaler.Name = "btnPrescaler"
        Me.btnPrescaler.Size = New System.Drawing.Size(99, 34)
        Me.btnPrescaler.TabIndex = 8
        Me.btnPrescaler.Text = "Gate "
        Me.btnPrescaler.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 262)
        Me.Controls.Add(Me.btnPrescaler)
        Me.Controls.Add(Me.gbChannel)
        Me.Controls.Add(Me.btnChangeVolt)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(300, 200)
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Frequency Counter - FCx Unit"
        Me.gbChannel.ResumeLayout(False)
        Me.gbChannel.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsmSetUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gbChannel As System.Windows.Forms.GroupBox
    Friend WithEvents lblFrequency As System.Windows.Forms.Label
    Friend WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssOnLine As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblVin As System.Windows.Forms.Label
    Friend WithEvents tsmAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnChangeVolt As System.Windows.Forms.Button
    Friend WithEvents lblVoltMode As System.Windows.Forms.Label
    Friend WithEvents barVin As System.Windows.Forms.ProgressBar
    Friend WithEvents btnPrescaler As System.Windows.Forms.Button

End Class
