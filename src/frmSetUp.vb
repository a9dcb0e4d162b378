' Runs the setup dialog for the frequency counter: it loads local settings from the registry, and
' when the counter is online it reads the board's calibration values into the controls and into a
' 16-row level-offset grid. Device exchanges go through frmConnectCounter, and every read or write
' pauses continuous reception first and restarts it afterwards. The grid holds a 0 dB reading per
' frequency; updateSlopeOffset sorts it and fills slope and offset for each row, and only then
' does updateOffsetTable send the rows to the board. Save writes the registry, sends the
' adjustment values and restarts the application, while Exit only closes the form.
Imports System.Environment
Imports System.ComponentModel

Public Class frmSetUp

    Dim myPortName As String = "COM1"
    Dim openSet As Boolean
    Dim tempView As Integer
    ''' <summary>
    ''' Text that CellValidating has already corrected, held until CellEndEdit writes it into the
    ''' cell; Nothing means there is nothing pending.
    ''' </summary>
    Dim checkedCellText As String
    ''' <summary>
    ''' Set only while DataError calls EndEdit a second time, so a DataError raised by that call
    ''' does not start another retry.
    ''' </summary>
    Dim endingEditAgain As Boolean

    ' Font and Color Dialogs
    Dim fontDlg As New FontDialog
    Dim colorDlg As New ColorDialog

    ' Offset table
    Private Const DB_OFFSET_HF As Short = 0
    Private Const DB_OFFSET_VHF As Short = 10
    Private Const DB_OFFSET_ROW As Short = 9
    Private Const DB_OFFSET_ROW_2CH As Short = 15
    ''' <summary>
    ''' Last grid row and table index used; together with offsetTableStart = 0 it gives rows 0 to
    ''' 15, sixteen entries, in every loop over the table.
    ''' </summary>
    Dim offsetTableRow As Short
    Dim offsetTableStart As Short
    ''' <summary>
    ''' Default frequencies for the table, in kHz as in the grid. Only indexes offsetTableStart to
    ''' offsetTableRow (0 to 15) are copied by btnVoltDefault, so the four trailing zeros are never
    ''' used.
    ''' </summary>
    Dim offsetTableDefaultFreq() As Integer = {75, 100, 250, 500, 750, 1000, 5000, 10000, 25000, 50000, _
                                               75000, 100000, 250000, 350000, 500000, 750000, 0, 0, 0, 0}
    ''' <summary>
    ''' Default 0 dB values, one for each entry of offsetTableDefaultFreq at the same index.
    ''' </summary>
    Dim offsetTableDefaultDb() As Single = {-4.16F, -4.16F, -3.28F, -1.82F, -0.84F, -0.35F, 0.72F, 0.53F, 0.63F, -0.16F, _
                                            0.53F, 0.43F, 0.33F, 1.02F, 3.17F, 9.13F, 0, 0, 0, 0}

    ' DataGridView columns
    Private Const COL_FREQ As String = "Frequency KHz"
    ''' <summary>
    ''' Each column constant is both the header text and the key that the Cells(...) lookups below
    ''' use, so renaming one changes both.
    ''' </summary>
    Private Const COL_0DB As String = "0dB"
    Private Const COL_SLOPE As String = "Slope"
    Private Const COL_OFFSET As String = "Offset"
    Private Const COL_STATUS As String = "Status"

    ''' <summary>
    ''' Runs for Exit and for any other close, so the exit is logged however the form ends.
    ''' </summary>
    Private Sub frmSetUp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' ************************************************************************** Log Message
        Log.logTitle("Exit SETUP mode")

    End Sub

    ''' <summary>
    ''' Reads the settings and builds the grid while the tab control is still hidden; the device
    ''' values are read later in Shown, once the form can paint.
    ''' </summary>
    Private Sub frmSetUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' ************************************************************************** Log Message
        Log.logTitle("SETUP mode")

        ' ************************************************************************** Load SetUp
        tcSetUp.Visible = False
        ' The wait image shows through while tcSetUp is hidden, until frmSetUp_Shown makes the
        ' tabs visible after the serial reads.
        Me.BackgroundImage = My.Resources.Wait
        Me.BackgroundImageLayout = ImageLayout.Center

        ' ************************************************************************** read counter status and LCD debug mode
        nudDataCollect.Value = CDec(registryRead("UsbPort", "DataCollect", DATA_COLLECT))
        chbAutoConnect.Checked = CBool(registryRead("UsbPort", "AutoConnect", True))
        ckbDebug.Checked = CBool(registryRead("Main", "Debug", False))

        cbEnableLog.Checked = CBool(registryRead("Main", "EnableDebugLog", False))
        txtLogPath.Text = CStr(registryRead("Main", "DebugLogPath", getdataDir()))

        ' ************************************************************************** Appearence
        lblChannel.Font = frmMain.gbChannel.Font
        ' The preview labels start as copies of the main form's labels, so the font buttons edit
        ' the look that is in use now, and btnSave stores these labels' settings.
        lblChannel.ForeColor = frmMain.gbChannel.ForeColor
        lblChannel.BackColor = frmMain.gbChannel.BackColor

        lblFontFreq.Font = frmMain.lblFrequency.Font
        lblFontFreq.ForeColor = frmMain.lblFrequency.ForeColor
        lblFontFreq.BackColor = frmMain.lblFrequency.BackColor

        lblFontVolt.Font = frmMain.lblVin.Font
        lblFontVolt.ForeColor = frmMain.lblVin.ForeColor
        lblFontVolt.BackColor = frmMain.lblVin.BackColor

        lblVoltMode.Font = frmMain.lblVoltMode.Font
        lblVoltMode.ForeColor = frmMain.lblVoltMode.ForeColor
        lblVoltMode.BackColor = frmMain.lblVoltMode.BackColor

        ' ************************************************************************** LCD Debug Mode
        If ckbDebug.Checked = False Then
            ' Without the Debug setting the debug tab is taken out of the tab control; the
            ' autorange tab below is always taken out, although its values are still read and
            ' sent.
            tcSetUp.Controls.Remove(tbpDebug)
        End If

        ' ************************************************************************** Autorange tab
        tcSetUp.Controls.Remove(tbpAutorange)

        ' ************************************************************************** Initialize Offset table
        gbFreqOffsetA.Visible = True
        gbFreqOffsetB.Visible = True
        btnPrescaler.Visible = True
        ' Grid row r maps to board table index r + offsetTableStart in readOffsetTable and
        ' updateOffsetTable.
        offsetTableStart = 0
        offsetTableRow = 15
        With DataGridView1
            .Rows.Clear()
            .Columns.Clear()

            ' Button
            Dim btn As New DataGridViewButtonColumn()
            ' Added first, so the button column has index 0; CellClick tests ColumnIndex = 0 and
            ' CellValidating treats indexes 1 and 2 as frequency and 0 dB, so this order must stay
            ' as it is.
            DataGridView1.Columns.Add(btn)
            btn.HeaderText = "Read 0dB"
            btn.Text = "Read"
            btn.Name = "COL_BTN"
            btn.Width = 65
            btn.UseColumnTextForButtonValue = True

            ' Data columns
            addColumn(COL_FREQ, format_freq, 90, True)
            ' addColumn makes every column Single; frequency and status are changed here to
            ' Integer and String. The values passed to Rows.Add elsewhere follow this column
            ' order: button, frequency, 0 dB, status, slope, offset.
            .Columns(COL_FREQ).ValueType = GetType(Integer)
            addColumn(COL_0DB, format_dB2, 80, True)
            addColumn(COL_STATUS, " ", 70, False)
            addColumn(COL_SLOPE, "#0.000000", 80, False)
            addColumn(COL_OFFSET, "#0.0000", 80, False)

            .Columns(COL_STATUS).ValueType = GetType(String)
            .Columns(COL_STATUS).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ReadOnly = False
            .RowHeadersVisible = False
        End With

    End Sub

    ''' <summary>
    ''' Enables the device controls and reads the board only when the counter is online; offline,
    ''' the form shows registry and appearance settings with the device buttons disabled.
    ''' </summary>
    Private Sub frmSetUp_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim status As Integer

        ' Paints the form with the wait image before the blocking serial reads in getAdjData
        ' start.
        Me.Refresh()

        status = frmConnectCounter.status
        If status <> onLineStatus.onLine Then
            tbFreqAdjust.Enabled = False
            tbFreqOffset.Enabled = False

            tbVoltAdjust.Enabled = False
            btnUpdateLCD_1.Enabled = False
            btnUpdateLCD_2.Enabled = False
            btnUpdateLCD_3.Enabled = False
            btnFreqOffsetClearA.Enabled = False
            btnFreqOffsetClearB.Enabled = False
            btnVoltDefault.Enabled = False
            btnVoltClear.Enabled = False
            btnGateTimeClear.Enabled = False
            btnPrescaler.Enabled = False
        Else
            tbFreqAdjust.Enabled = True
            tbFreqOffset.Enabled = True

            tbVoltAdjust.Enabled = True
            btnUpdateLCD_1.Enabled = True
            btnUpdateLCD_2.Enabled = True
            btnUpdateLCD_3.Enabled = True
            btnFreqOffsetClearA.Enabled = True
            btnFreqOffsetClearB.Enabled = True
            btnVoltDefault.Enabled = True
            btnVoltClear.Enabled = True
            btnPrescaler.Enabled = True

            ' Fills the adjustment controls and the offset grid from the board; while it runs the
            ' tabs stay hidden.
            getAdjData()
        End If
        tcSetUp.Visible = True
        Me.Refresh()

    End Sub


#Region "Counter Adjust ---------------------------------------------------------------------------"
    ''' <summary>
    ''' Adds a right-aligned text column named and headed by colName; its value type defaults to
    ''' Single and writable = False makes it read-only.
    ''' </summary>
    Private Sub addColumn(ByRef colName As String, ByRef format As String, ByRef w As Integer, _
                          ByRef writable As Boolean)
        Dim col As New DataGridViewTextBoxColumn()

        With col
            .HeaderText = colName
            .Name = colName
            .DefaultCellStyle.Format = format
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
            .ValueType = GetType(Single)
            .Width = w
            .ReadOnly = Not writable
        End With

        DataGridView1.Columns.Add(col)
    End Sub

    ''' <summary>
    ''' Reads gate-time adjustment, channel frequency offsets, autorange limits and the offset table
    ''' from the board. Each reply field is taken at boardOffset plus a fixed position, since the
    ''' start of the payload depends on the board type.
    ''' </summary>
    Private Sub getAdjData()
        Dim boardOffset As Integer
        Dim freqOffsetA As Integer
        Dim freqOffsetB As Integer
        Dim freqHFmin As Integer
        Dim freqHFmax As Integer
        Dim freqVHFmin As Integer
        Dim buffer(4) As Byte ' buffer byte
        Dim GateTimeAdjust As Integer
        Dim FineAdjust As Integer

        ' Callers in this file already check the status; this return also covers any other caller.
        If frmConnectCounter.status <> onLineStatus.onLine Then
            Exit Sub
        End If

        ' close CONTinuos READING mode
        frmConnectCounter.stopContinuosRxData()

        ' read boardOffset
        boardOffset = FC_BufferOffset(frmConnectCounter.boardType)


        ' read GateTimeAdjust and FineAdjust (0-255) value
        buffer = frmConnectCounter.sendAndReceiveBuffer(CMD_ReadGateTimeAdj, 7)
        ' The two adjustment bytes follow the payload start; the controls show them shifted, e.g.
        ' bytes 5 and 50 appear as 0 and 0, and updateAdjData adds the same 5 and 50 back.
        GateTimeAdjust = buffer(boardOffset + 1)
        FineAdjust = buffer(boardOffset + 2)

        nudTmrAdj1.Value = GateTimeAdjust - 5
        nudTmrAdj2.Value = FineAdjust - 50

        ' ************************************************************************** Log Message
        Log.logMsg(MessageType.Normal, "FCx: Read GateTimeAdj [" & GateTimeAdjust.ToString & " " & FineAdjust.ToString & "].")

        ' read FreqOffset ChHF & ChVHF (Integer in Hz from LCD to GUI)
        buffer = frmConnectCounter.sendAndReceiveBuffer(CMD_ReadFreqOffset, 11)
        ' Each channel offset is a 4-byte little-endian Int32 in Hz: channel HF at payload +1,
        ' channel VHF at +5.
        freqOffsetA = BitConverter.ToInt32(buffer, boardOffset + 1)

        ' Setting a NumericUpDown outside its Minimum and Maximum raises an exception; that case
        ' shows 0 and logs a warning rather than stopping the read.
        Try
            nudFreqOffsetA.Value = freqOffsetA
            Log.logMsg(MessageType.Normal, "FCx: Read FreqOffset ChHF [" & freqOffsetA.ToString & "].")
        Catch ex As Exception
            nudFreqOffsetA.Value = 0
            Log.logMsg(MessageType.Warning, "FCx: Wrong FreqOffset ChHF [" & freqOffsetA.ToString & "].")
        End Try

        freqOffsetB = BitConverter.ToInt32(buffer, boardOffset + 5)
        Try
            nudFreqOffsetB.Value = freqOffsetB
            Log.logMsg(MessageType.Normal, "FCx: Read FreqOffset ChVHF [" & freqOffsetB.ToString & "].")
        Catch ex As Exception
            nudFreqOffsetB.Value = 0
            Log.logMsg(MessageType.Warning, "FCx: Wrong FreqOffset ChVHF [" & freqOffsetB.ToString & "].")
        End Try

        ' read FreqAutorange (Integer in Hz from LCD to GUI)
        buffer = frmConnectCounter.sendAndReceiveBuffer(CMD_ReadFreqAutorange, boardOffset + 15)
        ' Three Int32 values in Hz at +1, +5 and +9; dividing by 1000 shows kHz, so 250000 appears
        ' as 250. An out-of-range value falls back to the matching default constant.
        freqHFmin = BitConverter.ToInt32(buffer, boardOffset + 1)
        Try
            nudHFMin.Value = freqHFmin / 1000
            Log.logMsg(MessageType.Normal, "FCx: Read FreqAutorange HF Min [" & freqHFmin.ToString & "].")
        Catch ex As Exception
            nudHFMin.Value = HFMinAUTO_DEFAULT
            Log.logMsg(MessageType.Warning, "FCx: Wrong FreqAutorange HF Min [" & freqHFmin.ToString & "].")
        End Try

        freqHFmax = BitConverter.ToInt32(buffer, boardOffset + 5)
        Try
            nudHFMax.Value = freqHFmax / 1000
            Log.logMsg(MessageType.Normal, "FCx: Read FreqAutorange HF Max [" & freqHFmax.ToString & "].")
        Catch ex As Exception
            nudHFMax.Value = HFMaxAUTO_DEFAULT
            Log.logMsg(MessageType.Warning, "FCx: Wrong FreqAutorange HF Max [" & freqHFmax.ToString & "].")
        End Try

        freqVHFmin = BitConverter.ToInt32(buffer, boardOffset + 9)
        Try
            nudVHFMin.Value = freqVHFmin / 1000
            Log.logMsg(MessageType.Normal, "FCx: Read FreqAutorange VHF Min [" & freqVHFmin.ToString & "].")
        Catch ex As Exception
            nudVHFMin.Value = VHFMinAUTO_DEFAULT
            Log.logMsg(MessageType.Warning, "FCx: Wrong FreqAutorange VHF Min [" & freqVHFmin.ToString & "].")
        End Try

        ' read Offset Table
        readOffsetTable()

        ' restart CONTinuos READING mode 
        frmConnectCounter.startContinuosRxData(DATA_COLLECT)

    End Sub

    ''' <summary>
    ''' Recalculates slope and offset, then writes every row to the board. The grid must already
    ''' hold rows 0 to offsetTableRow, as readOffsetTable or btnVoltDefault leave it.
    ''' </summary>
    Private Sub updateOffsetTable()
        Dim row As Integer
        Dim freq As Single
        Dim dB0 As Single
        Dim slope As Single
        Dim offset As Single

        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE Failed to updateOffsetTable")
            Exit Sub
        End If

        ' Runs first because the grid is sorted by frequency in there and slope and offset are
        ' filled from the sorted rows, so what gets written is consistent.
        updateSlopeOffset()

        For row = 0 To offsetTableRow
            freq = CSng(DataGridView1.Rows(row).Cells(COL_FREQ).Value)
            dB0 = CSng(DataGridView1.Rows(row).Cells(COL_0DB).Value)
            slope = CSng(DataGridView1.Rows(row).Cells(COL_SLOPE).Value)
            offset = CSng(DataGridView1.Rows(row).Cells(COL_OFFSET).Value)
            ' Each row is sent with its own call, and each call stops and restarts continuous
            ' reception; the row index plus offsetTableStart selects the board's table entry.
            writeOffsetTable(CShort(row + offsetTableStart), CInt(freq), dB0, slope, offset)
            DataGridView1.Rows(row).Cells(COL_STATUS).Value = "updated"
        Next row

    End Sub

    ''' <summary>
    ''' Sends the gate-time adjustment, both frequency offsets and the autorange limits as three
    ''' commands, then asks the main form to read the offset again. Used by Save and by the Update
    ''' buttons on the first and third panels.
    ''' </summary>
    Private Sub updateAdjData()
        Dim GateTimeAdjust As Integer
        Dim FineAdjust As Integer
        Dim freqOffsetA As Integer
        Dim freqOffsetB As Integer
        Dim freqHFmin As Integer
        Dim freqHFmax As Integer
        Dim freqVHFmin As Integer
        Dim BufferLessSig As Byte()
        Dim BufferCH2 As Byte()

        ' read GateTimeAdjust and FineAdjust (0-255) value
        GateTimeAdjust = CInt(nudTmrAdj1.Value + 5)
        ' Undoes the display shift from getAdjData: a shown value of -1 is sent as 4, and -20 as
        ' 30.
        FineAdjust = CInt(nudTmrAdj2.Value + 50)
        ' Three bytes (indexes 0 to 2) for the gate-time command.
        ReDim BufferLessSig(3)

        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE Failed to update AdjTime & Offsets")
            Exit Sub
        End If

        ' close CONTinuos READING mode
        frmConnectCounter.stopContinuosRxData()

        ' CByte accepts only 0 to 255, so the shifted control values must stay in that range.
        BufferLessSig(0) = CByte(GateTimeAdjust)
        BufferLessSig(1) = CByte(FineAdjust)
        BufferLessSig(2) = CByte(BufferLessSig(2) = 0)

        frmConnectCounter.sendBuffer(CMD_SendGateTimeAdj, BufferLessSig)


        ' ************************************************************************** Log Message
        Log.logMsg(MessageType.Normal, "FCx: Update GateTimeAdj [" & GateTimeAdjust.ToString & " " & FineAdjust.ToString & "].")

        ' update FreqOffset ChHF & ChVHF (Integer in Hz from LCD to GUI)
        freqOffsetA = CInt(nudFreqOffsetA.Value)
        ' BitConverter.GetBytes gives 4 little-endian bytes; channel HF goes in bytes 0 to 3 and
        ' channel VHF in bytes 4 to 7, the same layout that getAdjData reads back.
        BufferLessSig = BitConverter.GetBytes(freqOffsetA)
        Log.logMsg(MessageType.Normal, "FCx: Update FreqOffsetHF [" & freqOffsetA.ToString & "].")
        freqOffsetB = CInt(nudFreqOffsetB.Value)
        BufferCH2 = BitConverter.GetBytes(freqOffsetB)
        Log.logMsg(MessageType.Normal, "FCx: Update FreqOffsetVHF [" & freqOffsetB.ToString & "].")

        ' ReDim Preserve grows the 4-byte array to 8 bytes and keeps channel HF in front, so
        ' channel VHF can be copied in after it.
        ReDim Preserve BufferLessSig(7) 'qui rileva (8 - 1) per 2 canali 
        Array.ConstrainedCopy(BufferCH2, 0, BufferLessSig, 4, 4)
        frmConnectCounter.sendBuffer(CMD_SendFreqOffset, BufferLessSig)

        ' update FreqAutorange  (Integer in Hz from LCD to GUI)
        freqHFmin = CInt(nudHFMin.Value * 1000)
        ' The controls hold kHz, so 250 becomes 250000 Hz before conversion; the payload is HF
        ' min, HF max, VHF min at bytes 0, 4 and 8.
        BufferLessSig = BitConverter.GetBytes(freqHFmin)
        Log.logMsg(MessageType.Normal, "FCx: Update FreqAutorange HF Min [" & freqHFmin.ToString & "].")
        freqHFmax = CInt(nudHFMax.Value * 1000)
        BufferCH2 = BitConverter.GetBytes(freqHFmax)
        Log.logMsg(MessageType.Normal, "FCx: Update FreqAutorange HF Max [" & freqHFmax.ToString & "].")
        ReDim Preserve BufferLessSig(7) 'qui rileva (8 - 1) per 2 canali 
        Array.ConstrainedCopy(BufferCH2, 0, BufferLessSig, 4, 4)

        freqVHFmin = CInt(nudVHFMin.Value * 1000)
        BufferCH2 = BitConverter.GetBytes(freqVHFmin)
        Log.logMsg(MessageType.Normal, "FCx: Update FreqAutorange VHF Min [" & freqVHFmin.ToString & "].")
        ' Grows the array to 12 bytes, making room for the third value.
        ReDim Preserve BufferLessSig(11)
        Array.ConstrainedCopy(BufferCH2, 0, BufferLessSig, 8, 4)
        frmConnectCounter.sendBuffer(CMD_SendFreqAutorange, BufferLessSig)

        ' restart CONTinuos READING mode 
        frmConnectCounter.startContinuosRxData(DATA_COLLECT)

        ' update freqOffset in mainForm
        frmMain.getOffset()
    End Sub

    ''' <summary>
    ''' Clears the grid and requests the table one entry at a time, adding one grid row for each
    ''' index from offsetTableStart to offsetTableRow. Status stays blank because these values match
    ''' the board.
    ''' </summary>
    Private Sub readOffsetTable()
        Dim boardOffset As Integer
        Dim buffer(4) As Byte ' buffer byte
        Dim req(0) As Byte ' buffer byte
        Dim row As Short
        Dim freq As Integer
        Dim slope As Single
        Dim dB0 As Single
        Dim offset As Single

        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE Failed to read OffsetTable")
            Exit Sub
        End If

        ' close CONTinuos READING mode
        frmConnectCounter.stopContinuosRxData()

        'request Offset Table
        boardOffset = FC_BufferOffset(frmConnectCounter.boardType)

        ' Any edits in the grid are dropped; the rows shown afterwards are the board's values
        ' only.
        DataGridView1.Rows.Clear()

        For row = offsetTableStart To offsetTableRow
            ' The request payload is the single table index byte.
            req(0) = CByte(row)
            frmConnectCounter.sendBuffer(CMD_ReadOffsetTable, req)
            ' A reply too short for a field makes ToInt32 throw; each Try below then shows that
            ' field as 0 and does not drop the whole row.
            buffer = frmConnectCounter.receiveBuffer(22)

            Try
                freq = BitConverter.ToInt32(buffer, boardOffset + 1)
            Catch
                freq = 0
            End Try

            Try
                ' Fields are stored as scaled integers: dB0 in thousandths, slope in millionths
                ' and offset in ten-thousandths, e.g. -4160 reads as -4.16 dB.
                dB0 = CSng(BitConverter.ToInt32(buffer, boardOffset + 5) / 1000)
            Catch ex As Exception
                dB0 = 0
            End Try

            Try
                slope = CSng(BitConverter.ToInt32(buffer, boardOffset + 9) / 1000000)
            Catch ex As Exception
                slope = 0
            End Try

            Try
                offset = CSng(BitConverter.ToInt32(buffer, boardOffset + 13) / 10000)
            Catch ex As Exception
                offset = 0
            End Try
            With DataGridView1
                ' Values follow the column order: empty button cell, frequency, formatted 0 dB,
                ' blank status, slope, offset.
                .Rows.Add("", freq, Format(dB0, format_dB2), " ", slope, offset)
            End With

            ' ************************************************************************** Log Message
            Log.logMsg(MessageType.Normal, "FCx: Read OffsetTable [" & row.ToString & "][" & freq.ToString & _
                       "] dB0[" & dB0.ToString & "] slope[" & Format(slope, "#0.000000") & _
                       "] offset[" & Format(offset, "#0.0000") & "].")
            ' Pauses between entries, so a 16-row read takes at least 1.6 seconds.
            System.Threading.Thread.Sleep(100)
        Next

        Me.Refresh()
        ' restart CONTinuos READING mode 
        frmConnectCounter.startContinuosRxData(DATA_COLLECT)
    End Sub

    ''' <summary>
    ''' Packs one table entry and sends it. Values are scaled the opposite way to readOffsetTable,
    ''' e.g. dB0 -4.16 becomes -4160, slope 0.005867 becomes 5867 and offset -4.7467 becomes -47467.
    ''' </summary>
    Private Sub writeOffsetTable(ByRef memNumber As Short, _
                                 ByRef freq As Integer, _
                                 ByRef dB0 As Single, _
                                 ByRef slope As Single, _
                                 ByRef offset As Single)
        ' 18 bytes: index at 0, then frequency, dB0, slope and offset as 4-byte little-endian
        ' integers at 1, 5, 9 and 13; byte 17 stays zero.
        Dim Buffer(17) As Byte
        Dim ConvBuf(4) As Byte

        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE Failed to write OffsetTable")
            Exit Sub
        End If

        ' close CONTinuos READING mode
        frmConnectCounter.stopContinuosRxData()

        Try
            ' Any conversion that overflows (a CByte or CInt out of range) jumps to the Catch,
            ' which logs an error; no command is sent for that entry.
            Buffer(0) = CByte(memNumber)
            ConvBuf = BitConverter.GetBytes(freq)
            Array.ConstrainedCopy(ConvBuf, 0, Buffer, 1, 4)

            ConvBuf = BitConverter.GetBytes(CInt(dB0 * 1000))
            Array.ConstrainedCopy(ConvBuf, 0, Buffer, 5, 4)

            ConvBuf = BitConverter.GetBytes(CInt(slope * 1000000))
            Array.ConstrainedCopy(ConvBuf, 0, Buffer, 9, 4)

            ConvBuf = BitConverter.GetBytes(CInt(offset * 10000))
            Array.ConstrainedCopy(ConvBuf, 0, Buffer, 13, 4)

            frmConnectCounter.sendBuffer(CMD_SendOffsetTable, Buffer)

            Log.logMsg(MessageType.Normal, "FCx: Write OffsetTable [" & memNumber.ToString & "][" & freq.ToString & _
                       "] dB0[" & dB0.ToString & "] slope[" & Format(slope, "#0.000000") & _
                       "] offset[" & Format(offset, "#0.0000") & "].")
        Catch ex As Exception
            Log.logMsg(MessageType.Error, "FCx: ERROR Write OffsetTable [" & memNumber.ToString & "][" & freq.ToString & _
                       "] dB0[" & dB0.ToString & "] slope[" & Format(slope, "#0.000000") & _
                       "] offset[" & Format(offset, "#0.0000") & "].")
        End Try

        ' restart CONTinuos READING mode 
        frmConnectCounter.startContinuosRxData(DATA_COLLECT)
    End Sub

    ''' <summary>
    ''' Sorts the grid by frequency, then for each adjacent pair of points fits a straight line dB =
    ''' slope × f + offset and stores it on the higher-frequency row. Row 0 has no lower neighbour,
    ''' so it gets slope 0 with its own 0 dB value as offset, a flat line.
    ''' </summary>
    Private Sub updateSlopeOffset()
        Dim f1 As Single
        Dim f2 As Single
        Dim row As Short
        Dim dB0_f1 As Single
        Dim dB0_f2 As Single
        Dim slope As Single
        Dim offset As Single

        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE Failed to updateSlopeOffset")
            Exit Sub
        End If

        row = 0
        ' ordina la tabella per frequenza
        DataGridView1.Sort(DataGridView1.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        ' la prima riga forzo slope e offset a 0
        DataGridView1.Rows(0).Cells(COL_SLOPE).Value = 0
        ' Columns(1) used in the sort is the frequency column, because the button column is index
        ' 0.
        DataGridView1.Rows(0).Cells(COL_OFFSET).Value = DataGridView1.Rows(0).Cells(COL_0DB).Value
        DataGridView1.Rows(0).Cells(COL_STATUS).Value = "ok"

        ' Stops at offsetTableRow - 1 because each pass reads the row after it; row 0 was set
        ' above.
        For row = 0 To offsetTableRow - 1
            ' nel ciclo For in realtà faccio due passate per 
            ' aggiornare due righe alla volta della DataGridView1. 
            ' Ad ogni for vengono fissati due punti f1 f2 
            ' e calcolati slope e offset per la riga succ. a f2 
            f1 = CSng(DataGridView1.Rows(row).Cells(COL_FREQ).Value)
            dB0_f1 = CSng(DataGridView1.Rows(row).Cells(COL_0DB).Value)
            f2 = CSng(DataGridView1.Rows(row + 1).Cells(COL_FREQ).Value)
            dB0_f2 = CSng(DataGridView1.Rows(row + 1).Cells(COL_0DB).Value)

            ' Equal frequencies, e.g. two unread rows both at 0, would divide by zero, so that row
            ' gets slope and offset 0.
            If f1 <> f2 Then
                ' Example with points (100, -4.16) and (250, -3.28): slope = 0.88 / 150 = 0.005867
                ' and offset = (250 × -4.16 - 100 × -3.28) / 150 = -4.7467; at f = 100 the line
                ' gives back -4.16.
                slope = CSng(Math.Round((dB0_f2 - dB0_f1) / (f2 - f1), 6))
                offset = CSng(Math.Round(((f2 * dB0_f1) - (f1 * dB0_f2)) / (f2 - f1), 4))
            Else
                slope = 0
                offset = 0
            End If

            ' The pair's line is stored on the upper row, so each row's coefficients cover the
            ' span from the row before up to it.
            DataGridView1.Rows(row + 1).Cells(COL_SLOPE).Value = slope
            DataGridView1.Rows(row + 1).Cells(COL_OFFSET).Value = offset
            DataGridView1.Rows(row + 1).Cells(COL_STATUS).Value = "ok"
        Next row
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Stores connection, debug, log and appearance settings, then sends the adjustment values and
    ''' restarts. Fonts are saved as three semicolon-separated fields (name, size, style) and
    ''' colours as ARGB integers. The offset table is not part of this; it is sent only by
    ''' btnUpdateLCD_2.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' ************************************************************************** registry
        registryWrite("UsbPort", "DataCollect", nudDataCollect.Value)
        registryWrite("UsbPort", "AutoConnect", chbAutoConnect.Checked)

        registryWrite("Main", "Debug", ckbDebug.Checked)

        registryWrite("Main", "EnableDebugLog", cbEnableLog.Checked)
        registryWrite("Main", "DebugLogPath", txtLogPath.Text)

        ' ************************************************************************** Appearence
        registryWrite("Status", "FreqFont", lblFontFreq.Font.Name & ";" & lblFontFreq.Font.Size.ToString & ";" & _
                      (Val(lblFontFreq.Font.Style)).ToString)
        ' One background colour, taken from the voltage preview, is stored for both the frequency
        ' and voltage displays, which matches btnBackColor setting both labels.
        registryWrite("Status", "FreqColor", lblFontFreq.ForeColor.ToArgb)
        '*************************
        registryWrite("Status", "VoltFont", lblFontVolt.Font.Name & ";" & lblFontVolt.Font.Size.ToString & ";" & _
                      (Val(lblFontVolt.Font.Style)).ToString)
        registryWrite("Status", "VoltColor", lblFontVolt.ForeColor.ToArgb)
        registryWrite("Status", "BackColor", lblFontVolt.BackColor.ToArgb)
        '*************************
        registryWrite("Status", "ChannelFont", lblChannel.Font.Name & ";" & lblChannel.Font.Size.ToString & ";" & _
                      (Val(lblChannel.Font.Style)).ToString)
        registryWrite("Status", "ChannelColor", lblChannel.ForeColor.ToArgb)
        '*************************
        registryWrite("Status", "VoltModeFont", lblVoltMode.Font.Name & ";" & lblVoltMode.Font.Size.ToString & ";" & _
                      (Val(lblVoltMode.Font.Style)).ToString)
        registryWrite("Status", "VoltModeColor", lblVoltMode.ForeColor.ToArgb)

        ' ************************************************************************** Update and restart
        updateAdjData()
        ' ************************************************************************** Log Message
        Log.logTitle("Parameters saved. Exit SETUP.")

        ' Runs after updateAdjData, which returns early without sending when the counter is
        ' offline, so Save still stores the registry values and restarts.
        restartApplication()

    End Sub

    ''' <summary>
    ''' Nothing is written; FormClosing logs the exit.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' ************************************************************************** Exit from SETUP without save
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts browsing at the current log path; a cancelled dialog leaves the text unchanged.
    ''' </summary>
    Private Sub btnLogPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogPath.Click

        With FolderBrowserDialog1
            .RootFolder = SpecialFolder.Desktop
            .SelectedPath = txtLogPath.Text
            .Description = "Select the log file directory"

            If .ShowDialog() = DialogResult.OK Then
                txtLogPath.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only an explicit OK goes on; Cancel leaves every setting unchanged.
    ''' </summary>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click

        If MsgBox("Default values will be restored and application restarted." & Chr(13) & _
                  "Please confirm.", MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, "FCx - SetUp") = MsgBoxResult.Cancel Then Exit Sub

        ' ************************************************************************** Log Message
        Log.logMsg(MessageType.Normal, "SETUP delete ")

        ' Passes Nothing for both arguments before logging and restarting.
        registryDelete(Nothing, Nothing)

        ' ************************************************************************** Log Message
        Log.logTitle("Exit SETUP and RESTART")

        restartApplication()

    End Sub

    ''' <summary>
    ''' All four font buttons share fontDlg, so each one first loads its own label's font and colour
    ''' into it and the previous button's choice does not carry over.
    ''' </summary>
    Private Sub btnFrequencyFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFontFreq.Click
        '
        ' MyFontDialog1 properties
        '
        With fontDlg
            .ShowColor = True
            .ShowEffects = True
            .ShowHelp = True
            .AllowScriptChange = False
            .Font = lblFontFreq.Font
            .Color = lblFontFreq.ForeColor

            ' show the dialog
            Try
                ' Only OK copies the chosen font and colour to the preview; an exception from the
                ' dialog shows the warning and leaves the label as it was.
                If .ShowDialog() = DialogResult.OK Then
                    lblFontFreq.Font = .Font
                    lblFontFreq.ForeColor = .Color
                End If
            Catch ex As Exception
                MessageBox.Show("Sorry, font not changed." & ControlChars.CrLf & _
                                "Only 'true type' font can be selected.", "FCx SetUp", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Same pattern as the frequency font button, applied to the voltage preview.
    ''' </summary>
    Private Sub btnFontVolt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFontVolt.Click
        '
        ' MyFontDialog1 properties
        '
        With fontDlg
            .ShowColor = True
            .ShowEffects = True
            .ShowHelp = True
            .AllowScriptChange = False
            .Font = lblFontVolt.Font
            .Color = lblFontVolt.ForeColor

            ' show the dialog
            Try
                If .ShowDialog() = DialogResult.OK Then
                    lblFontVolt.Font = .Font
                    lblFontVolt.ForeColor = .Color
                End If
            Catch ex As Exception
                MessageBox.Show("Sorry, font not changed." & ControlChars.CrLf & _
                                "Only 'true type' font can be selected.", "FCx SetUp", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the voltage-mode preview.
    ''' </summary>
    Private Sub btnFontVoltMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFontVoltMode.Click
        '
        ' MyFontDialog1 properties
        '
        With fontDlg
            .ShowColor = True
            .ShowEffects = True
            .ShowHelp = True
            .AllowScriptChange = False
            .Font = lblVoltMode.Font
            .Color = lblVoltMode.ForeColor

            ' show the dialog
            Try
                If .ShowDialog() = DialogResult.OK Then
                    lblVoltMode.Font = .Font
                    lblVoltMode.ForeColor = .Color
                End If
            Catch ex As Exception
                MessageBox.Show("Sorry, font not changed." & ControlChars.CrLf & _
                                "Only 'true type' font can be selected.", "FCx SetUp", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the channel preview.
    ''' </summary>
    Private Sub btnChannel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChannel.Click

        ' MyFontDialog1 properties
        '
        With fontDlg
            .ShowColor = True
            .ShowEffects = True
            .ShowHelp = True
            .AllowScriptChange = False
            .Font = lblChannel.Font
            .Color = lblChannel.ForeColor

            ' show the dialog
            Try
                If .ShowDialog() = DialogResult.OK Then
                    lblChannel.Font = .Font
                    lblChannel.ForeColor = .Color
                End If
            Catch ex As Exception
                MessageBox.Show("Sorry, font not changed." & ControlChars.CrLf &
                                "Only 'true type' font can be selected.", "FCx SetUp",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' The dialog starts from the main form's channel background; the chosen colour goes to the
    ''' frequency and voltage previews, and btnSave later stores it.
    ''' </summary>
    Private Sub btnBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackColor.Click

        colorDlg.Color = frmMain.gbChannel.BackColor
        If colorDlg.ShowDialog() = DialogResult.OK Then
            lblFontFreq.BackColor = colorDlg.Color
            lblFontVolt.BackColor = colorDlg.Color
        End If

    End Sub

    ''' <summary>
    ''' Changes only the control; the board gets the value when updateAdjData runs.
    ''' </summary>
    Private Sub btnFreqOffsetClearB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFreqOffsetClearB.Click
        nudFreqOffsetB.Value = 0
    End Sub

    Private Sub btnFreqOffsetClearA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFreqOffsetClearA.Click
        nudFreqOffsetA.Value = 0
    End Sub

    Private Sub btnGateTimeClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGateTimeClear.Click
        ' The values reset to 0 even offline. Only a connected FC5 board gets -1 and -20, sent
        ' as 4 and 30.
        nudTmrAdj1.Value = 0
        nudTmrAdj2.Value = 0

        If frmConnectCounter.status <> onLineStatus.onLine Then
            Exit Sub
        End If

        If frmConnectCounter.boardType = FC_Type.FC5 Then
            nudTmrAdj1.Value = -1
            nudTmrAdj2.Value = -20
        End If

        ' ************************************************************************** Log Message
        Log.logMsg(MessageType.Normal, "FCx: set default GateTimeAdj [" & nudTmrAdj1.Value.ToString & " " & nudTmrAdj2.Value.ToString & "].")

    End Sub

    ''' <summary>
    ''' Sends the same values as Save's device step but writes no registry values and does not
    ''' restart.
    ''' </summary>
    Private Sub btnUpdateLCD_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateLCD_1.Click
        ' ************************************************************************** update offset 
        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE btnUpdateLCD_1 failed.")
            Exit Sub
        End If

        updateAdjData()
    End Sub

    ''' <summary>
    ''' Tabs are hidden while the table is written and read back, and the read-back replaces the
    ''' grid with what the board holds.
    ''' </summary>
    Private Sub btnUpdateLCD_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateLCD_2.Click
        ' ************************************************************************** update offset table 
        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE btnUpdateLCD_2 failed.")
            Exit Sub
        End If

        tcSetUp.Visible = False
        updateOffsetTable()
        readOffsetTable()
        tcSetUp.Visible = True
    End Sub

    ''' <summary>
    ''' updateAdjData sends the gate-time and frequency-offset values as well, not only the
    ''' autorange limits.
    ''' </summary>
    Private Sub btnUpdateLCD_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateLCD_3.Click
        ' ************************************************************************** update Autorange 
        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE btnUpdateLCD_3 failed.")
            Exit Sub
        End If

        updateAdjData()
    End Sub

    ''' <summary>
    ''' Keeps the frequencies and zeroes the 0 dB, slope and offset cells; nothing is sent until the
    ''' table update button is pressed.
    ''' </summary>
    Private Sub btnVoltClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVoltClear.Click
        ' ************************************************************************** Clear offset table
        Dim row As Short

        For row = 0 To offsetTableRow
            DataGridView1.Rows(row).Cells(COL_0DB).Value = 0
            DataGridView1.Rows(row).Cells(COL_SLOPE).Value = 0
            DataGridView1.Rows(row).Cells(COL_OFFSET).Value = 0
            DataGridView1.Rows(row).Cells(COL_STATUS).Value = "clear"
        Next row

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the default arrays with slope and offset 0; the fit is recalculated
    ''' when the table is sent or Calc is pressed.
    ''' </summary>
    Private Sub btnVoltDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVoltDefault.Click
        ' ************************************************************************** Default offset table
        Dim row As Short

        DataGridView1.Rows.Clear()
        For row = offsetTableStart To offsetTableRow
            With DataGridView1
                .Rows.Add("", offsetTableDefaultFreq(row), _
                          Format(offsetTableDefaultDb(row), format_dB2), "default", 0, 0)
            End With
        Next

        Log.logMsg(MessageType.Normal, "FCx: cleared OffsetTable to default value.")
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Recalculates slope and offset only; nothing is sent to the board.
    ''' </summary>
    Private Sub btnVoltCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVoltCalc.Click
        updateSlopeOffset()
    End Sub

    ''' <summary>
    ''' Forwards to the main form's handler, passing this form as the sender and Nothing for the
    ''' event arguments.
    ''' </summary>
    Private Sub btnPrescaler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrescaler.Click
        frmMain.btnPrescaler_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Only the controls change; the values reach the board through updateAdjData.
    ''' </summary>
    Private Sub btnAutorangeDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutorangeDefault.Click

        nudHFMin.Value = HFMinAUTO_DEFAULT
        nudHFMax.Value = HFMaxAUTO_DEFAULT

        nudVHFMin.Value = VHFMinAUTO_DEFAULT

    End Sub

    ''' <summary>
    ''' Sets the LCD debug flag through writeDebugFlag when online; offline it only logs.
    ''' </summary>
    Private Sub btnLcdDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If frmConnectCounter.status <> onLineStatus.onLine Then
            Log.logMsg(MessageType.Normal, "FCx: OFFLINE Failed to update LCD Debug Mode")
            Exit Sub
        End If

        writeDebugFlag(interfaceStatus.flagLCD, True)
    End Sub

    ''' <summary>
    ''' A click on the button column reads one live measurement and stores its frequency and level
    ''' correction in the clicked row. The header row (index -1) is ignored.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Dim buffer(20) As Byte ' buffer byte
        Dim freq As Integer
        Dim sample As Integer
        Dim level0 As Single

        ' read 0dB sample in the click row
        If e.ColumnIndex = 0 And e.RowIndex >= 0 Then
            ' The grid row index names the row in log messages and selects the row to update; it
            ' is not passed to the board.
            Dim memNumber As Short = CShort(e.RowIndex)

            ' read measured signal
            buffer = frmConnectCounter.sendAndReceiveBuffer(CMD_ReadData, 19)
            ' The measured frequency is a little-endian Int32 at byte 4; dividing by 1000 gives
            ' the kHz used in the grid.
            freq = CInt(BitConverter.ToInt32(buffer, 4) / 1000)

            ' Little-endian 16-bit sample: byte 17 is the high byte and byte 16 the low.
            sample = buffer(17) * 256 + buffer(16)
            ' Example: sample 819 gives 819 × 2.44379 / 25 - 80 = 0.0586, rounded to 0.06.
            level0 = CSng(Math.Round((sample * 2.44379 / 25) - 80, 2))

            ' ************************************************************************** Log Message
            Log.logMsg(MessageType.Normal, "FCx: Read 0dBOffset [" & memNumber.ToString & "] " & "sample[" _
                       & sample.ToString & "] dB0[" & level0.ToString & "].")

            ' Limits the reading to ±10 dB, e.g. 17.75 becomes 10.
            If level0 > 10 Then level0 = 10
            If level0 < -10 Then level0 = -10

            ' ************************************************************************** Log Message
            Log.logMsg(MessageType.Normal, "FCx: Read 0dBOffset [" & memNumber.ToString & "][" & freq.ToString _
                       & "] [" & level0.ToString & "].")

            ' ************************************************************************** Datagrid
            DataGridView1.Rows(memNumber).Cells(COL_STATUS).Value = "read"
            DataGridView1.Rows(memNumber).Cells(COL_FREQ).Value = freq
            ' The sign is inverted, so a reading of 0.06 is stored as -0.06; slope and offset are
            ' reset because the row's point has changed.
            DataGridView1.Rows(memNumber).Cells(COL_0DB).Value = Format(-1 * level0, format_dB2)

            DataGridView1.Rows(memNumber).Cells(COL_SLOPE).Value = 0
            DataGridView1.Rows(memNumber).Cells(COL_OFFSET).Value = 0

        End If
    End Sub

    Private Function CleanInputNumber(ByVal str As String) As String
        CleanInputNumber = System.Text.RegularExpressions.Regex.Replace(str, "[a-zA-Z\b\s-.,]", "")
    End Function

    ''' <summary>
    ''' Mono's grid commits the text it read before CellValidating ran, so the checked text is put
    ''' in the cell once the edit has ended.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        ' Cleared after each edit, so a corrected text is never written into a later cell.
        If checkedCellText IsNot Nothing Then DataGridView1(e.ColumnIndex, e.RowIndex).Value = checkedCellText
        checkedCellText = Nothing
    End Sub

    ''' <summary>
    ''' Mono's grid parses the typed text into its cell value's type before CellValidating runs, so
    ''' text that does not parse ends here: it is put back as CellValidating's rule starts from it
    ''' and the edit is ended again, once.
    ''' </summary>
    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Acts only on commit errors while an editor is open, and not during its own retry.
        If e.Context <> DataGridViewDataErrorContexts.Commit OrElse DataGridView1.EditingControl Is Nothing OrElse endingEditAgain Then Exit Sub
        Dim cntrl As Control = DataGridView1.EditingControl
        ' Numeric text keeps its integer part (Fix truncates toward zero, so "-3.9" becomes "-3");
        ' anything else becomes "0".
        cntrl.Text = If(IsNumeric(cntrl.Text), CStr(Fix(CDbl(cntrl.Text))), "0")
        ' The flag stays set only for this EndEdit call; Finally clears it even if the call
        ' throws.
        endingEditAgain = True
        Try
            DataGridView1.EndEdit()
        Finally
            endingEditAgain = False
        End Try
    End Sub

    ''' <summary>
    ''' Corrects the typed frequency or 0 dB text in place before it is committed and marks the row
    ''' as edited. Column 1 is frequency and column 2 is 0 dB, as set up in Load.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        Dim field As DataGridViewCell
        Dim cntrl As Control
        Dim newVal As Single

        ' Other columns are either read-only or not checked here.
        If (e.ColumnIndex = 1 Or e.ColumnIndex = 2) And e.RowIndex >= 0 Then
            field = DataGridView1(e.ColumnIndex, e.RowIndex)

            If field.IsInEditMode Then
                cntrl = DataGridView1.EditingControl
                ' An empty cell counts as 0, so clearing a cell does not leave it empty.
                If cntrl.Text = "" Then cntrl.Text = "0"

                If IsNumeric(cntrl.Text) Then
                    newVal = Convert.ToSingle(cntrl.Text)

                    Select Case e.ColumnIndex
                        Case 1
                            ' Frequencies become whole positive numbers, e.g. "-123.7" becomes
                            ' 123.
                            newVal = CSng(Math.Abs(System.Math.Truncate(newVal)))
                        Case 2
                            ' 0 dB is clamped to ±80 and rounded to two decimals, e.g. -95 becomes
                            ' -80 and 3.456 becomes 3.46.
                            If newVal < -80 Then newVal = -80
                            If newVal > 80 Then newVal = 80
                            newVal = CSng(Math.Round(newVal, 2))
                    End Select
                    cntrl.Text = newVal.ToString
                Else
                    cntrl.Text = "0"
                End If
                ' Kept for CellEndEdit, which writes this text into the cell after the edit ends.
                checkedCellText = cntrl.Text

                ' A changed point makes the row's coefficients stale, so they are zeroed and the
                ' row shows "edit" until Calc or a table update refits it.
                DataGridView1.Rows(e.RowIndex).Cells(COL_SLOPE).Value = 0
                DataGridView1.Rows(e.RowIndex).Cells(COL_OFFSET).Value = 0
                DataGridView1.Rows(e.RowIndex).Cells(COL_STATUS).Value = "edit"
            End If
        End If
    End Sub
#End Region
End Class
