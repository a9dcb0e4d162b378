<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetUp
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetUp))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.tbpDebug = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chbAutoConnect = New System.Windows.Forms.CheckBox()
        Me.nudDataCollect = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbEnableLog = New System.Windows.Forms.CheckBox()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtLogPath = New System.Windows.Forms.TextBox()
        Me.btnLogPath = New System.Windows.Forms.Button()
        Me.ckbDebug = New System.Windows.Forms.CheckBox()
        Me.tbpVoltAdj = New System.Windows.Forms.TabPage()
        Me.btnPrescaler = New System.Windows.Forms.Button()
        Me.btnVoltCalc = New System.Windows.Forms.Button()
        Me.btnVoltClear = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnVoltDefault = New System.Windows.Forms.Button()
        Me.btnUpdateLCD_2 = New System.Windows.Forms.Button()
        Me.tbVoltAdjust = New System.Windows.Forms.TextBox()
        Me.tbpAutorange = New System.Windows.Forms.TabPage()
        Me.btnAutorangeDefault = New System.Windows.Forms.Button()
        Me.btnUpdateLCD_3 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.nudVHFMin = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.nudHFMax = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nudHFMin = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbpFrequencyCounter = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nudTmrAdj2 = New System.Windows.Forms.NumericUpDown()
        Me.nudTmrAdj1 = New System.Windows.Forms.NumericUpDown()
        Me.gbFreqOffsetB = New System.Windows.Forms.GroupBox()
        Me.btnFreqOffsetClearB = New System.Windows.Forms.Button()
        Me.nudFreqOffsetB = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbFreqOffsetA = New System.Windows.Forms.GroupBox()
        Me.btnFreqOffsetClearA = New System.Windows.Forms.Button()
        Me.nudFreqOffsetA = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnGateTimeClear = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnUpdateLCD_1 = New System.Windows.Forms.Button()
        Me.tbFreqAdjust = New System.Windows.Forms.TextBox()
        Me.tbFreqOffset = New System.Windows.Forms.TextBox()
        Me.tbpAppearance = New System.Windows.Forms.TabPage()
        Me.lblVoltMode = New System.Windows.Forms.Label()
        Me.btnFontVoltMode = New System.Windows.Forms.Button()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.btnChannel = New System.Windows.Forms.Button()
        Me.btnBackColor = New System.Windows.Forms.Button()
        Me.lblFontVolt = New System.Windows.Forms.Label()
        Me.btnFontVolt = New System.Windows.Forms.Button()
        Me.lblFontFreq = New System.Windows.Forms.Label()
        Me.btnFontFreq = New System.Windows.Forms.Button()
        Me.tcSetUp = New System.Windows.Forms.TabControl()
        Me.tbpDebug.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.nudDataCollect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpVoltAdj.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpAutorange.SuspendLayout()
        CType(Me.nudVHFMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHFMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHFMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpFrequencyCounter.SuspendLayout()
        CType(Me.nudTmrAdj2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTmrAdj1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFreqOffsetB.SuspendLayout()
        CType(Me.nudFreqOffsetB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFreqOffsetA.SuspendLayout()
        CType(Me.nudFreqOffsetA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpAppearance.SuspendLayout()
        Me.tcSetUp.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(371, 346)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(77, 27)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(288, 346)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 27)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'tbpDebug
        '
        Me.tbpDebug.Controls.Add(Me.GroupBox5)
        Me.tbpDebug.Controls.Add(Me.cbEnableLog)
        Me.tbpDebug.Controls.Add(Me.btnDefault)
        Me.tbpDebug.Controls.Add(Me.Label12)
        Me.tbpDebug.Controls.Add(Me.txtLogPath)
        Me.tbpDebug.Controls.Add(Me.btnLogPath)
        Me.tbpDebug.Controls.Add(Me.ckbDebug)
        Me.tbpDebug.Location = New System.Drawing.Point(4, 22)
        Me.tbpDebug.Name = "tbpDebug"
        Me.tbpDebug.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpDebug.Size = New System.Drawing.Size(442, 312)
        Me.tbpDebug.TabIndex = 5
        Me.tbpDebug.Text = "Debug"
        Me.tbpDebug.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chbAutoConnect)
        Me.GroupBox5.Controls.Add(Me.nudDataCollect)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Location = New System.Drawing.Point(25, 209)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(370, 81)
        Me.GroupBox5.TabIndex = 23
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "USB"
        '
        'chbAutoConnect
        '
        Me.chbAutoConnect.AutoSize = True
        Me.chbAutoConnect.Checked = True
        Me.chbAutoConnect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAutoConnect.Location = New System.Drawing.Point(15, 50)
        Me.chbAutoConnect.Name = "chbAutoConnect"
        Me.chbAutoConnect.Size = New System.Drawing.Size(106, 17)
        Me.chbAutoConnect.TabIndex = 22
        Me.chbAutoConnect.Text = "Connect at Start"
        Me.chbAutoConnect.UseVisualStyleBackColor = True
        '
        'nudDataCollect
        '
        Me.nudDataCollect.BackColor = System.Drawing.SystemColors.Info
        Me.nudDataCollect.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudDataCollect.Location = New System.Drawing.Point(15, 20)
        Me.nudDataCollect.Maximum = New Decimal(New Integer() {30000, 0, 0, 0})
        Me.nudDataCollect.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudDataCollect.Name = "nudDataCollect"
        Me.nudDataCollect.Size = New System.Drawing.Size(56, 21)
        Me.nudDataCollect.TabIndex = 13
        Me.nudDataCollect.ThousandsSeparator = True
        Me.nudDataCollect.Value = New Decimal(New Integer() {250, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(77, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(138, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Data collect interval (mSec)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbEnableLog
        '
        Me.cbEnableLog.AutoSize = True
        Me.cbEnableLog.Location = New System.Drawing.Point(25, 60)
        Me.cbEnableLog.Name = "cbEnableLog"
        Me.cbEnableLog.Size = New System.Drawing.Size(112, 17)
        Me.cbEnableLog.TabIndex = 11
        Me.cbEnableLog.Text = "Enable Debug Log"
        Me.cbEnableLog.UseVisualStyleBackColor = True
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(338, 148)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(57, 23)
        Me.btnDefault.TabIndex = 4
        Me.btnDefault.Text = "Default"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(56, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(94, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "[FCx.log] file path"
        '
        'txtLogPath
        '
        Me.txtLogPath.Enabled = False
        Me.txtLogPath.Location = New System.Drawing.Point(59, 96)
        Me.txtLogPath.Name = "txtLogPath"
        Me.txtLogPath.Size = New System.Drawing.Size(336, 21)
        Me.txtLogPath.TabIndex = 2
        '
        'btnLogPath
        '
        Me.btnLogPath.Location = New System.Drawing.Point(25, 95)
        Me.btnLogPath.Name = "btnLogPath"
        Me.btnLogPath.Size = New System.Drawing.Size(28, 21)
        Me.btnLogPath.TabIndex = 1
        Me.btnLogPath.Text = ".."
        Me.btnLogPath.UseVisualStyleBackColor = True
        '
        'ckbDebug
        '
        Me.ckbDebug.AutoSize = True
        Me.ckbDebug.Location = New System.Drawing.Point(25, 18)
        Me.ckbDebug.Name = "ckbDebug"
        Me.ckbDebug.Size = New System.Drawing.Size(86, 17)
        Me.ckbDebug.TabIndex = 0
        Me.ckbDebug.Text = "Debug Mode"
        Me.ckbDebug.UseVisualStyleBackColor = True
        '
        'tbpVoltAdj
        '
        Me.tbpVoltAdj.Controls.Add(Me.btnPrescaler)
        Me.tbpVoltAdj.Controls.Add(Me.btnVoltCalc)
        Me.tbpVoltAdj.Controls.Add(Me.btnVoltClear)
        Me.tbpVoltAdj.Controls.Add(Me.DataGridView1)
        Me.tbpVoltAdj.Controls.Add(Me.btnVoltDefault)
        Me.tbpVoltAdj.Controls.Add(Me.btnUpdateLCD_2)
        Me.tbpVoltAdj.Controls.Add(Me.tbVoltAdjust)
        Me.tbpVoltAdj.Location = New System.Drawing.Point(4, 22)
        Me.tbpVoltAdj.Name = "tbpVoltAdj"
        Me.tbpVoltAdj.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpVoltAdj.Size = New System.Drawing.Size(442, 312)
        Me.tbpVoltAdj.TabIndex = 8
        Me.tbpVoltAdj.Text = "Signal Level"
        Me.tbpVoltAdj.UseVisualStyleBackColor = True
        '
        'btnPrescaler
        '
        Me.btnPrescaler.Location = New System.Drawing.Point(339, 271)
        Me.btnPrescaler.Name = "btnPrescaler"
        Me.btnPrescaler.Size = New System.Drawing.Size(88, 23)
        Me.btnPrescaler.TabIndex = 26
        Me.btnPrescaler.Text = "Gate/Prescaler"
        Me.btnPrescaler.UseVisualStyleBackColor = True
        '
        'btnVoltCalc
        '
        Me.btnVoltCalc.Location = New System.Drawing.Point(339, 208)
        Me.btnVoltCalc.Name = "btnVoltCalc"
        Me.btnVoltCalc.Size = New System.Drawing.Size(88, 23)
        Me.btnVoltCalc.TabIndex = 25
        Me.btnVoltCalc.Text = "Calc"
        Me.btnVoltCalc.UseVisualStyleBackColor = True
        Me.btnVoltCalc.Visible = False
        '
        'btnVoltClear
        '
        Me.btnVoltClear.Location = New System.Drawing.Point(339, 179)
        Me.btnVoltClear.Name = "btnVoltClear"
        Me.btnVoltClear.Size = New System.Drawing.Size(88, 23)
        Me.btnVoltClear.TabIndex = 24
        Me.btnVoltClear.Text = "Clear"
        Me.btnVoltClear.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(6, 107)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(327, 197)
        Me.DataGridView1.TabIndex = 23
        '
        'btnVoltDefault
        '
        Me.btnVoltDefault.Location = New System.Drawing.Point(339, 150)
        Me.btnVoltDefault.Name = "btnVoltDefault"
        Me.btnVoltDefault.Size = New System.Drawing.Size(88, 23)
        Me.btnVoltDefault.TabIndex = 18
        Me.btnVoltDefault.Text = "Default"
        Me.btnVoltDefault.UseVisualStyleBackColor = True
        '
        'btnUpdateLCD_2
        '
        Me.btnUpdateLCD_2.Location = New System.Drawing.Point(339, 107)
        Me.btnUpdateLCD_2.Name = "btnUpdateLCD_2"
        Me.btnUpdateLCD_2.Size = New System.Drawing.Size(88, 37)
        Me.btnUpdateLCD_2.TabIndex = 19
        Me.btnUpdateLCD_2.Text = "Update Signal Table"
        Me.btnUpdateLCD_2.UseVisualStyleBackColor = True
        '
        'tbVoltAdjust
        '
        Me.tbVoltAdjust.BackColor = System.Drawing.SystemColors.Window
        Me.tbVoltAdjust.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbVoltAdjust.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbVoltAdjust.Location = New System.Drawing.Point(6, 6)
        Me.tbVoltAdjust.Multiline = True
        Me.tbVoltAdjust.Name = "tbVoltAdjust"
        Me.tbVoltAdjust.Size = New System.Drawing.Size(423, 95)
        Me.tbVoltAdjust.TabIndex = 2
        Me.tbVoltAdjust.Text = resources.GetString("tbVoltAdjust.Text")
        '
        'tbpAutorange
        '
        Me.tbpAutorange.Controls.Add(Me.btnAutorangeDefault)
        Me.tbpAutorange.Controls.Add(Me.btnUpdateLCD_3)
        Me.tbpAutorange.Controls.Add(Me.Label11)
        Me.tbpAutorange.Controls.Add(Me.Label10)
        Me.tbpAutorange.Controls.Add(Me.Label9)
        Me.tbpAutorange.Controls.Add(Me.nudVHFMin)
        Me.tbpAutorange.Controls.Add(Me.Label8)
        Me.tbpAutorange.Controls.Add(Me.nudHFMax)
        Me.tbpAutorange.Controls.Add(Me.Label6)
        Me.tbpAutorange.Controls.Add(Me.nudHFMin)
        Me.tbpAutorange.Controls.Add(Me.Label4)
        Me.tbpAutorange.Location = New System.Drawing.Point(4, 22)
        Me.tbpAutorange.Name = "tbpAutorange"
        Me.tbpAutorange.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpAutorange.Size = New System.Drawing.Size(442, 312)
        Me.tbpAutorange.TabIndex = 9
        Me.tbpAutorange.Text = "Autorange"
        Me.tbpAutorange.UseVisualStyleBackColor = True
        '
        'btnAutorangeDefault
        '
        Me.btnAutorangeDefault.Location = New System.Drawing.Point(279, 210)
        Me.btnAutorangeDefault.Name = "btnAutorangeDefault"
        Me.btnAutorangeDefault.Size = New System.Drawing.Size(88, 23)
        Me.btnAutorangeDefault.TabIndex = 29
        Me.btnAutorangeDefault.Text = "Default"
        Me.btnAutorangeDefault.UseVisualStyleBackColor = True
        '
        'btnUpdateLCD_3
        '
        Me.btnUpdateLCD_3.Location = New System.Drawing.Point(279, 254)
        Me.btnUpdateLCD_3.Name = "btnUpdateLCD_3"
        Me.btnUpdateLCD_3.Size = New System.Drawing.Size(132, 23)
        Me.btnUpdateLCD_3.TabIndex = 28
        Me.btnUpdateLCD_3.Text = "Update Autorange"
        Me.btnUpdateLCD_3.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(246, 121)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(25, 13)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "KHz"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(246, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(25, 13)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "KHz"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(246, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "KHz"
        Me.Label9.Visible = False
        '
        'nudVHFMin
        '
        Me.nudVHFMin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudVHFMin.Location = New System.Drawing.Point(166, 116)
        Me.nudVHFMin.Maximum = New Decimal(New Integer() {250000, 0, 0, 0})
        Me.nudVHFMin.Minimum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.nudVHFMin.Name = "nudVHFMin"
        Me.nudVHFMin.Size = New System.Drawing.Size(74, 23)
        Me.nudVHFMin.TabIndex = 24
        Me.nudVHFMin.ThousandsSeparator = True
        Me.nudVHFMin.Value = New Decimal(New Integer() {50000, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(31, 119)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 16)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Min VHF Frequency"
        '
        'nudHFMax
        '
        Me.nudHFMax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudHFMax.Location = New System.Drawing.Point(166, 75)
        Me.nudHFMax.Maximum = New Decimal(New Integer() {75000, 0, 0, 0})
        Me.nudHFMax.Name = "nudHFMax"
        Me.nudHFMax.Size = New System.Drawing.Size(74, 23)
        Me.nudHFMax.TabIndex = 22
        Me.nudHFMax.ThousandsSeparator = True
        Me.nudHFMax.Value = New Decimal(New Integer() {55000, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(36, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 16)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Max HF Frequency"
        '
        'nudHFMin
        '
        Me.nudHFMin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudHFMin.Location = New System.Drawing.Point(166, 37)
        Me.nudHFMin.Maximum = New Decimal(New Integer() {75000, 0, 0, 0})
        Me.nudHFMin.Name = "nudHFMin"
        Me.nudHFMin.Size = New System.Drawing.Size(74, 23)
        Me.nudHFMin.TabIndex = 20
        Me.nudHFMin.ThousandsSeparator = True
        Me.nudHFMin.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudHFMin.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(40, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Min HF Frequency"
        Me.Label4.Visible = False
        '
        'tbpFrequencyCounter
        '
        Me.tbpFrequencyCounter.Controls.Add(Me.Label5)
        Me.tbpFrequencyCounter.Controls.Add(Me.nudTmrAdj2)
        Me.tbpFrequencyCounter.Controls.Add(Me.nudTmrAdj1)
        Me.tbpFrequencyCounter.Controls.Add(Me.gbFreqOffsetB)
        Me.tbpFrequencyCounter.Controls.Add(Me.gbFreqOffsetA)
        Me.tbpFrequencyCounter.Controls.Add(Me.btnGateTimeClear)
        Me.tbpFrequencyCounter.Controls.Add(Me.Label2)
        Me.tbpFrequencyCounter.Controls.Add(Me.btnUpdateLCD_1)
        Me.tbpFrequencyCounter.Controls.Add(Me.tbFreqAdjust)
        Me.tbpFrequencyCounter.Controls.Add(Me.tbFreqOffset)
        Me.tbpFrequencyCounter.Location = New System.Drawing.Point(4, 22)
        Me.tbpFrequencyCounter.Name = "tbpFrequencyCounter"
        Me.tbpFrequencyCounter.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpFrequencyCounter.Size = New System.Drawing.Size(442, 312)
        Me.tbpFrequencyCounter.TabIndex = 2
        Me.tbpFrequencyCounter.Text = "Frequency Counter"
        Me.tbpFrequencyCounter.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(151, 106)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 16)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "large"
        '
        'nudTmrAdj2
        '
        Me.nudTmrAdj2.Location = New System.Drawing.Point(195, 104)
        Me.nudTmrAdj2.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudTmrAdj2.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.nudTmrAdj2.Name = "nudTmrAdj2"
        Me.nudTmrAdj2.Size = New System.Drawing.Size(59, 21)
        Me.nudTmrAdj2.TabIndex = 23
        '
        'nudTmrAdj1
        '
        Me.nudTmrAdj1.Location = New System.Drawing.Point(67, 104)
        Me.nudTmrAdj1.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTmrAdj1.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        Me.nudTmrAdj1.Name = "nudTmrAdj1"
        Me.nudTmrAdj1.Size = New System.Drawing.Size(59, 21)
        Me.nudTmrAdj1.TabIndex = 22
        '
        'gbFreqOffsetB
        '
        Me.gbFreqOffsetB.Controls.Add(Me.btnFreqOffsetClearB)
        Me.gbFreqOffsetB.Controls.Add(Me.nudFreqOffsetB)
        Me.gbFreqOffsetB.Controls.Add(Me.Label1)
        Me.gbFreqOffsetB.Location = New System.Drawing.Point(22, 217)
        Me.gbFreqOffsetB.Name = "gbFreqOffsetB"
        Me.gbFreqOffsetB.Size = New System.Drawing.Size(369, 39)
        Me.gbFreqOffsetB.TabIndex = 21
        Me.gbFreqOffsetB.TabStop = False
        Me.gbFreqOffsetB.Text = "VHF"
        '
        'btnFreqOffsetClearB
        '
        Me.btnFreqOffsetClearB.Location = New System.Drawing.Point(257, 16)
        Me.btnFreqOffsetClearB.Name = "btnFreqOffsetClearB"
        Me.btnFreqOffsetClearB.Size = New System.Drawing.Size(75, 23)
        Me.btnFreqOffsetClearB.TabIndex = 11
        Me.btnFreqOffsetClearB.Text = "Clear"
        Me.btnFreqOffsetClearB.UseVisualStyleBackColor = True
        '
        'nudFreqOffsetB
        '
        Me.nudFreqOffsetB.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudFreqOffsetB.Location = New System.Drawing.Point(137, 11)
        Me.nudFreqOffsetB.Maximum = New Decimal(New Integer() {500000000, 0, 0, 0})
        Me.nudFreqOffsetB.Minimum = New Decimal(New Integer() {500000000, 0, 0, -2147483648})
        Me.nudFreqOffsetB.Name = "nudFreqOffsetB"
        Me.nudFreqOffsetB.Size = New System.Drawing.Size(97, 23)
        Me.nudFreqOffsetB.TabIndex = 8
        Me.nudFreqOffsetB.ThousandsSeparator = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Frequency Offset"
        '
        'gbFreqOffsetA
        '
        Me.gbFreqOffsetA.Controls.Add(Me.btnFreqOffsetClearA)
        Me.gbFreqOffsetA.Controls.Add(Me.nudFreqOffsetA)
        Me.gbFreqOffsetA.Controls.Add(Me.Label3)
        Me.gbFreqOffsetA.Location = New System.Drawing.Point(22, 178)
        Me.gbFreqOffsetA.Name = "gbFreqOffsetA"
        Me.gbFreqOffsetA.Size = New System.Drawing.Size(370, 40)
        Me.gbFreqOffsetA.TabIndex = 20
        Me.gbFreqOffsetA.TabStop = False
        Me.gbFreqOffsetA.Text = "HF"
        '
        'btnFreqOffsetClearA
        '
        Me.btnFreqOffsetClearA.Location = New System.Drawing.Point(257, 11)
        Me.btnFreqOffsetClearA.Name = "btnFreqOffsetClearA"
        Me.btnFreqOffsetClearA.Size = New System.Drawing.Size(75, 23)
        Me.btnFreqOffsetClearA.TabIndex = 19
        Me.btnFreqOffsetClearA.Text = "Clear"
        Me.btnFreqOffsetClearA.UseVisualStyleBackColor = True
        '
        'nudFreqOffsetA
        '
        Me.nudFreqOffsetA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudFreqOffsetA.Location = New System.Drawing.Point(135, 11)
        Me.nudFreqOffsetA.Maximum = New Decimal(New Integer() {500000000, 0, 0, 0})
        Me.nudFreqOffsetA.Minimum = New Decimal(New Integer() {500000000, 0, 0, -2147483648})
        Me.nudFreqOffsetA.Name = "nudFreqOffsetA"
        Me.nudFreqOffsetA.Size = New System.Drawing.Size(97, 23)
        Me.nudFreqOffsetA.TabIndex = 18
        Me.nudFreqOffsetA.ThousandsSeparator = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 16)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Frequency Offset "
        '
        'btnGateTimeClear
        '
        Me.btnGateTimeClear.Location = New System.Drawing.Point(279, 101)
        Me.btnGateTimeClear.Name = "btnGateTimeClear"
        Me.btnGateTimeClear.Size = New System.Drawing.Size(75, 23)
        Me.btnGateTimeClear.TabIndex = 15
        Me.btnGateTimeClear.Text = "Default"
        Me.btnGateTimeClear.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(29, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "fine"
        '
        'btnUpdateLCD_1
        '
        Me.btnUpdateLCD_1.Location = New System.Drawing.Point(279, 281)
        Me.btnUpdateLCD_1.Name = "btnUpdateLCD_1"
        Me.btnUpdateLCD_1.Size = New System.Drawing.Size(132, 23)
        Me.btnUpdateLCD_1.TabIndex = 10
        Me.btnUpdateLCD_1.Text = "Update Counter"
        Me.btnUpdateLCD_1.UseVisualStyleBackColor = True
        '
        'tbFreqAdjust
        '
        Me.tbFreqAdjust.BackColor = System.Drawing.SystemColors.Window
        Me.tbFreqAdjust.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbFreqAdjust.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFreqAdjust.Location = New System.Drawing.Point(11, 6)
        Me.tbFreqAdjust.Multiline = True
        Me.tbFreqAdjust.Name = "tbFreqAdjust"
        Me.tbFreqAdjust.Size = New System.Drawing.Size(405, 130)
        Me.tbFreqAdjust.TabIndex = 1
        Me.tbFreqAdjust.Text = resources.GetString("tbFreqAdjust.Text")
        '
        'tbFreqOffset
        '
        Me.tbFreqOffset.BackColor = System.Drawing.SystemColors.Window
        Me.tbFreqOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbFreqOffset.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFreqOffset.Location = New System.Drawing.Point(11, 142)
        Me.tbFreqOffset.Multiline = True
        Me.tbFreqOffset.Name = "tbFreqOffset"
        Me.tbFreqOffset.Size = New System.Drawing.Size(405, 124)
        Me.tbFreqOffset.TabIndex = 16
        Me.tbFreqOffset.Text = "- Enter the value to be added/subtracted to the LCD frequency" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Cl" & _
            "ick ""Update LCD""  or ""Save"" to confirm"
        '
        'tbpAppearance
        '
        Me.tbpAppearance.Controls.Add(Me.lblVoltMode)
        Me.tbpAppearance.Controls.Add(Me.btnFontVoltMode)
        Me.tbpAppearance.Controls.Add(Me.lblChannel)
        Me.tbpAppearance.Controls.Add(Me.btnChannel)
        Me.tbpAppearance.Controls.Add(Me.btnBackColor)
        Me.tbpAppearance.Controls.Add(Me.lblFontVolt)
        Me.tbpAppearance.Controls.Add(Me.btnFontVolt)
        Me.tbpAppearance.Controls.Add(Me.lblFontFreq)
        Me.tbpAppearance.Controls.Add(Me.btnFontFreq)
        Me.tbpAppearance.Location = New System.Drawing.Point(4, 22)
        Me.tbpAppearance.Name = "tbpAppearance"
        Me.tbpAppearance.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpAppearance.Size = New System.Drawing.Size(442, 312)
        Me.tbpAppearance.TabIndex = 6
        Me.tbpAppearance.Text = "Appearance"
        Me.tbpAppearance.UseVisualStyleBackColor = True
        '
        'lblVoltMode
        '
        Me.lblVoltMode.AutoSize = True
        Me.lblVoltMode.Location = New System.Drawing.Point(19, 255)
        Me.lblVoltMode.Name = "lblVoltMode"
        Me.lblVoltMode.Size = New System.Drawing.Size(25, 13)
        Me.lblVoltMode.TabIndex = 8
        Me.lblVoltMode.Text = "Volt"
        '
        'btnFontVoltMode
        '
        Me.btnFontVoltMode.Location = New System.Drawing.Point(327, 255)
        Me.btnFontVoltMode.Name = "btnFontVoltMode"
        Me.btnFontVoltMode.Size = New System.Drawing.Size(80, 28)
        Me.btnFontVoltMode.TabIndex = 7
        Me.btnFontVoltMode.Text = "Font"
        Me.btnFontVoltMode.UseVisualStyleBackColor = True
        '
        'lblChannel
        '
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Location = New System.Drawing.Point(19, 21)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(46, 13)
        Me.lblChannel.TabIndex = 6
        Me.lblChannel.Text = "Channel"
        '
        'btnChannel
        '
        Me.btnChannel.Location = New System.Drawing.Point(327, 21)
        Me.btnChannel.Name = "btnChannel"
        Me.btnChannel.Size = New System.Drawing.Size(80, 28)
        Me.btnChannel.TabIndex = 5
        Me.btnChannel.Text = "Font"
        Me.btnChannel.UseVisualStyleBackColor = True
        '
        'btnBackColor
        '
        Me.btnBackColor.Location = New System.Drawing.Point(327, 107)
        Me.btnBackColor.Name = "btnBackColor"
        Me.btnBackColor.Size = New System.Drawing.Size(80, 28)
        Me.btnBackColor.TabIndex = 4
        Me.btnBackColor.Text = "Back Color"
        Me.btnBackColor.UseVisualStyleBackColor = True
        '
        'lblFontVolt
        '
        Me.lblFontVolt.BackColor = System.Drawing.SystemColors.Control
        Me.lblFontVolt.Location = New System.Drawing.Point(19, 146)
        Me.lblFontVolt.Name = "lblFontVolt"
        Me.lblFontVolt.Size = New System.Drawing.Size(281, 92)
        Me.lblFontVolt.TabIndex = 3
        Me.lblFontVolt.Text = "Volt"
        '
        'btnFontVolt
        '
        Me.btnFontVolt.Location = New System.Drawing.Point(327, 195)
        Me.btnFontVolt.Name = "btnFontVolt"
        Me.btnFontVolt.Size = New System.Drawing.Size(80, 28)
        Me.btnFontVolt.TabIndex = 2
        Me.btnFontVolt.Text = "Font"
        Me.btnFontVolt.UseVisualStyleBackColor = True
        '
        'lblFontFreq
        '
        Me.lblFontFreq.BackColor = System.Drawing.SystemColors.Control
        Me.lblFontFreq.Location = New System.Drawing.Point(19, 54)
        Me.lblFontFreq.Name = "lblFontFreq"
        Me.lblFontFreq.Size = New System.Drawing.Size(281, 92)
        Me.lblFontFreq.TabIndex = 1
        Me.lblFontFreq.Text = "FREQ"
        '
        'btnFontFreq
        '
        Me.btnFontFreq.Location = New System.Drawing.Point(327, 64)
        Me.btnFontFreq.Name = "btnFontFreq"
        Me.btnFontFreq.Size = New System.Drawing.Size(80, 28)
        Me.btnFontFreq.TabIndex = 0
        Me.btnFontFreq.Text = "Font"
        Me.btnFontFreq.UseVisualStyleBackColor = True
        '
        'tcSetUp
        '
        Me.tcSetUp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcSetUp.Controls.Add(Me.tbpAppearance)
        Me.tcSetUp.Controls.Add(Me.tbpFrequencyCounter)
        Me.tcSetUp.Controls.Add(Me.tbpAutorange)
        Me.tcSetUp.Controls.Add(Me.tbpVoltAdj)
        Me.tcSetUp.Controls.Add(Me.tbpDebug)
        Me.tcSetUp.Location = New System.Drawing.Point(-2, 2)
        Me.tcSetUp.Name = "tcSetUp"
        Me.tcSetUp.SelectedIndex = 0
        Me.tcSetUp.Size = New System.Drawing.Size(450, 338)
        Me.tcSetUp.TabIndex = 0
        '
        'frmSetUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackgroundImage = My.Resources.Resources.Wait
        Me.ClientSize = New System.Drawing.Size(452, 377)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.tcSetUp)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetUp"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SetUp"
        Me.TopMost = True
        Me.tbpDebug.ResumeLayout(False)
        Me.tbpDebug.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.nudDataCollect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpVoltAdj.ResumeLayout(False)
        Me.tbpVoltAdj.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpAutorange.ResumeLayout(False)
        Me.tbpAutorange.PerformLayout()
        CType(Me.nudVHFMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHFMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHFMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpFrequencyCounter.ResumeLayout(False)
        Me.tbpFrequencyCounter.PerformLayout()
        CType(Me.nudTmrAdj2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTmrAdj1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFreqOffsetB.ResumeLayout(False)
        Me.gbFreqOffsetB.PerformLayout()
        CType(Me.nudFreqOffsetB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFreqOffsetA.ResumeLayout(False)
        Me.gbFreqOffsetA.PerformLayout()
        CType(Me.nudFreqOffsetA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpAppearance.ResumeLayout(False)
        Me.tbpAppearance.PerformLayout()
        Me.tcSetUp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents tbpDebug As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chbAutoConnect As System.Windows.Forms.CheckBox
    Friend WithEvents nudDataCollect As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbEnableLog As System.Windows.Forms.CheckBox
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtLogPath As System.Windows.Forms.TextBox
    Friend WithEvents btnLogPath As System.Windows.Forms.Button
    Friend WithEvents ckbDebug As System.Windows.Forms.CheckBox
    Friend WithEvents tbpVoltAdj As System.Windows.Forms.TabPage
    Friend WithEvents btnPrescaler As System.Windows.Forms.Button
    Friend WithEvents btnVoltCalc As System.Windows.Forms.Button
    Friend WithEvents btnVoltClear As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnVoltDefault As System.Windows.Forms.Button
    Friend WithEvents btnUpdateLCD_2 As System.Windows.Forms.Button
    Friend WithEvents tbVoltAdjust As System.Windows.Forms.TextBox
    Friend WithEvents tbpAutorange As System.Windows.Forms.TabPage
    Friend WithEvents btnAutorangeDefault As System.Windows.Forms.Button
    Friend WithEvents btnUpdateLCD_3 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents nudVHFMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents nudHFMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nudHFMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbpFrequencyCounter As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudTmrAdj2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTmrAdj1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents gbFreqOffsetB As System.Windows.Forms.GroupBox
    Friend WithEvents btnFreqOffsetClearB As System.Windows.Forms.Button
    Friend WithEvents nudFreqOffsetB As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbFreqOffsetA As System.Windows.Forms.GroupBox
    Friend WithEvents btnFreqOffsetClearA As System.Windows.Forms.Button
    Friend WithEvents nudFreqOffsetA As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnGateTimeClear As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbFreqAdjust As System.Windows.Forms.TextBox
    Friend WithEvents tbFreqOffset As System.Windows.Forms.TextBox
    Friend WithEvents tbpAppearance As System.Windows.Forms.TabPage
    Friend WithEvents lblVoltMode As System.Windows.Forms.Label
    Friend WithEvents btnFontVoltMode As System.Windows.Forms.Button
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents btnChannel As System.Windows.Forms.Button
    Friend WithEvents btnBackColor As System.Windows.Forms.Button
    Friend WithEvents lblFontVolt As System.Windows.Forms.Label
    Friend WithEvents btnFontVolt As System.Windows.Forms.Button
    Friend WithEvents lblFontFreq As System.Windows.Forms.Label
    Friend WithEvents btnFontFreq As System.Windows.Forms.Button
    Friend WithEvents tcSetUp As System.Windows.Forms.TabControl
    Friend WithEvents btnUpdateLCD_1 As System.Windows.Forms.Button

End Class
