' Main window of a USB frequency counter front end. On load it restores its size and position and
' the label fonts and colours from the registry, then shows the modal connect dialog and
' subscribes to frmConnectCounter's dataFrequency and connectionLost events. Each received packet
' is decoded in updateFrequency into the frequency text, a channel caption and a voltage readout
' or bar. Channel offsets read once by getOffset are held in freqOffset and appended to the
' caption for the channel each packet reports. WndProc watches device-change messages to reconnect
' a replugged unit or test a live link, and FormClosing saves the window geometry.
Imports System.Threading

Public Class frmMain
    ''' <summary>
    ''' Signature matches AccessForm so MyMarshalToForm can pass it to Control.Invoke.
    ''' </summary>
    Private Delegate Sub MarshalToForm(ByVal action As String, ByVal textToAdd As String)
    ''' <summary>
    ''' Declared with upper bound 2 (three slots); getOffset fills index 0 for channel A and index 1
    ''' for channel B, which updateFrequency then selects by channel.
    ''' </summary>
    Private freqOffset(2) As Integer
    ''' <summary>
    ''' Holds the channel of the most recently decoded packet, stored by updateButtons.
    ''' </summary>
    Private currentChannel As Integer

#Region "Main Form Events"

    ''' <summary>
    ''' Saves window geometry to the "Status" registry section so frmMain_Load can restore it; in
    ''' debug mode it logs the exit and pauses the thread before closing the log window.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        '-- Main form location on screen
        If Me.Location.X < 0 Or Me.Location.Y < 0 Then
            'no save
        Else
            ' Reached only when both coordinates are non-negative, so a position such as the
            ' -32000 a minimized window reports is never stored and restored on the next start.
            registryWrite("Status", "MainPosX", Me.Location.X)
            registryWrite("Status", "MainPosY", Me.Location.Y)
        End If
        '-- Main Form Size
        registryWrite("Status", "MainWidth", Me.Size.Width)
        registryWrite("Status", "MainHeight", Me.Size.Height)

        If flagDebug Then
            logTitle("FCx program exit.")
            logMsg(MessageType.Normal, "DELAY 2 sec.")
            Thread.Sleep(1000)
            frmLog.Close()
        End If

    End Sub

    ''' <summary>
    ''' Order matters: the single-instance check ends the process before anything else runs,
    ''' registryKeyValue is set before the first registryRead, and the debug flag is read before
    ''' updateRegistry may clear stored settings.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim mainSize As Size
        Dim tX, tY As Integer

        '-- Check if the software already is running, yes terminate
        If AlreadyRunning() Then End
        '-- set the registry key of the software
        setRegistryAndPid()
        '-- debug state
        flagDebug = registryRead("Main", "Debug", False)
        '-- update registry database
        updateRegistry()

        '-- setting debug log file name
        debugLogFileName = registryRead("Main", "DebugLogPath", getdataDir) + "\" + DEBUG_LOG_FILENAME
        '-- show Log Form
        If flagDebug And registryRead("Main", "EnableDebugLog", False) Then
            ' The log window appears only when both Debug and EnableDebugLog are true in the
            ' registry.
            frmLog.Show()
        End If

        '-- Main Window default start position and size
        tX = registryRead("Status", "MainPosX", 0)
        tY = registryRead("Status", "MainPosY", 0)
        ' Missing keys fall back to (0,0) and 500 x 275 pixels.
        mainSize.Width = registryRead("Status", "MainWidth", 500)
        mainSize.Height = registryRead("Status", "MainHeight", 275)

        Me.Location = New Drawing.Point(tX, tY)
        Me.Size = mainSize

        ' Styles the labels before the connect dialog so the window looks right while connecting.
        initText()

        '-- connect the USB unit
        logTitle("Connect USB")
        ' Modal, so loading waits here until the dialog closes; its status afterwards decides
        ' whether the form starts online or offline.
        frmConnectCounter.ShowDialog()
        If frmConnectCounter.status = onLineStatus.onLine Then
            setOnLineLed(onLineStatus.onLine)
            enableButtons(True)
            frmConnectCounter.startContinuosRxData(DATA_COLLECT)
            logMsg(MessageType.Normal, "FCx: interface [" & frmConnectCounter.boardDesc & "] CONNECTED.")
        Else
            setOnLineLed(onLineStatus.offLine)
            enableButtons(False)
            logMsg(MessageType.Warning, "FCx: interface NOT CONNECTED.")
        End If

        ' Handlers are attached whether or not the unit connected, so a later reconnection made in
        ' WndProc still delivers packets to updateFrequency and loss notices to connectionOff.
        AddHandler frmConnectCounter.dataFrequency, AddressOf updateFrequency
        AddHandler frmConnectCounter.connectionLost, AddressOf connectionOff

        ' When offline getOffset returns at once and both offsets stay 0, so no offset appears in
        ' the caption.
        Call getOffset()

        ' Uses boardDesc even when the connection failed.
        Me.Text = frmConnectCounter.boardDesc & " Frequency Counter"

        logTitle("Start Connection executed")

    End Sub

    ''' <summary>
    ''' Each font is read as a "name;size;style" string and each colour as an ARGB integer, with the
    ''' defaults shown; one background colour is shared by all four controls.
    ''' </summary>
    Private Sub initText()
        Dim fontFreq, fontVin, fontVoltMode, fontChannel As Font
        Dim colorFreq, colorVin, colorVoltMode, colorChannel, colorBack As Color

        fontFreq = setFont(registryRead("Status", "FreqFont", "Terminator Two;48;0"))
        colorFreq = Color.FromArgb(registryRead("Status", "FreqColor", Color.Black.ToArgb))
        colorBack = Color.FromArgb(registryRead("Status", "BackColor", SystemColors.Control.ToArgb))
        lblFrequency.Font = fontFreq
        ' Height is the font size plus a 30 pixel margin, e.g. a 48 point font gives 78.
        lblFrequency.Height = fontFreq.Size + 30
        lblFrequency.ForeColor = colorFreq
        lblFrequency.BackColor = colorBack

        fontVin = setFont(registryRead("Status", "VoltFont", "Terminator Two;48;0"))
        colorVin = Color.FromArgb(registryRead("Status", "VoltColor", Color.Black.ToArgb))
        Dim measureString As Size
        ' Width is sized to the sample "0.000" in the chosen font so a five-character reading
        ' fits.
        measureString = TextRenderer.MeasureText("0.000", fontVin)
        lblVin.Font = fontVin
        lblVin.Height = fontVin.Size + 10
        lblVin.Width = measureString.Width
        lblVin.Top = lblFrequency.Top + lblFrequency.Height + 10
        lblVin.ForeColor = colorVin
        lblVin.BackColor = colorBack

        fontVoltMode = setFont(registryRead("Status", "VoltModeFont", "Tahoma;16;0"))
        colorVoltMode = Color.FromArgb(registryRead("Status", "VoltModeColor", Color.Black.ToArgb))
        lblVoltMode.Font = fontVoltMode
        lblVoltMode.ForeColor = colorVoltMode
        ' Centres lblVoltMode on lblVin, e.g. lblVin.Top 100 and Height 58 with a mode label 26
        ' high gives 100 + 29 - 13 = 116.
        lblVoltMode.Top = lblVin.Top + lblVin.Height / 2 - lblVoltMode.Height / 2
        ' Placed directly to the right of lblVin.
        lblVoltMode.Left = lblVin.Left + lblVin.Width
        lblVoltMode.BackColor = colorBack

        fontChannel = setFont(registryRead("Status", "ChannelFont", "Tahoma;16;0"))
        colorChannel = Color.FromArgb(registryRead("Status", "ChannelColor", Color.Black.ToArgb))
        gbChannel.Font = fontChannel
        gbChannel.ForeColor = colorChannel
        gbChannel.BackColor = colorBack

    End Sub
    '-- Build a font from the registry string "name;size;style"
    Private Function setFont(ByVal reg As String) As Font

        ' Needs all three fields; fewer raises IndexOutOfRangeException, a non-integer style
        ' raises InvalidCastException, and since Val returns 0 for non-numeric text the Font
        ' constructor rejects that size. Example: "Tahoma;16;1" gives Tahoma 16 Bold.
        Dim fontSize As Single
        Dim fontName As String
        Dim newFont As Font
        Dim style As FontStyle
        Dim parts() As String

        parts = reg.Split(";"c)
        fontName = parts(0)
        fontSize = Val(parts(1))
        style = CType(CInt(parts(2)), FontStyle)
        newFont = New Font(fontName, fontSize, style)
        Return newFont

    End Function
    Public Sub getOffset()

        ' The five-byte array is replaced by whatever buffer sendAndReceiveBuffer returns.
        Dim bufferRX(4) As Byte

        If frmConnectCounter.status = onLineStatus.offLine Then Return
        bufferRX = frmConnectCounter.sendAndReceiveBuffer(CMD_ReadFreqOffset, 11)
        ' The reply carries the two channel offsets as little-endian Int32s after the board's lead
        ' bytes, at FC_BufferOffset + 1 and + 5, as frmSetUp.getAdjData reads them.
        freqOffset(0) = System.BitConverter.ToInt32(bufferRX, FC_BufferOffset(frmConnectCounter.boardType) + 1)
        freqOffset(1) = System.BitConverter.ToInt32(bufferRX, FC_BufferOffset(frmConnectCounter.boardType) + 5)

    End Sub
    '-- Find out if the software is already running
    Private Function AlreadyRunning() As Boolean

        ' Only processes with the current process name are compared; if any started earlier the
        ' user is warned and True is returned, so the newer copy exits and the oldest keeps
        ' running.
        Dim index As Integer
        Dim processName As String
        Dim pCurrent As Process = Process.GetCurrentProcess
        processName = pCurrent.ProcessName
        Dim processes As Process() = Process.GetProcessesByName(processName)

        ' The list includes the current process, so a count of one means no other copy.
        If processes.Length = 1 Then Return False

        For index = 0 To processes.Length - 1

            If processes(index).StartTime < pCurrent.StartTime Then
                MessageBox.Show("Another instance is already running.", _
                                "Already Running [" & processName & "]", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return True
            End If
        Next

        Return False

    End Function
    Private Sub setRegistryAndPid()

        ' Registry root path used as registryKeyValue.
        registryKeyValue = "Software\BrareVik\FCx\"

    End Sub

#End Region

#Region "Connection Event"
    'gestisce la disconnessione improvvisa 
    Private Sub connectionOff(sender As Object, status As String)

        ' Raised through frmConnectCounter.connectionLost; it clears the firmware version and
        ' description, shows the offline indicator, disables the buttons and reports the status
        ' text in a modal box.
        versionFW = "--.--"
        descrFW = ""
        setOnLineLed(onLineStatus.offLine)
        enableButtons(False)
        MsgBox("[" & status & "] Connection lost.", MsgBoxStyle.Exclamation, "FCx")
        logMsg(MessageType.Warning, "FCx: interface NOT CONNECTED.")

    End Sub

#End Region

#Region "Data Receiving Event"
    Private Sub updateFrequency(ByVal sender As Object, _
                            ByVal bufferRX() As Byte)

        ' Packet layout as read here: bytes 4-7 frequency as Int32, bytes 8-11 the measured input
        ' scaled by 1000, byte 12 the mode and byte 13 the voltage display type.
        Dim copyFrequency As Int32 = System.BitConverter.ToInt32(bufferRX, 4)
        Dim valFrequency As Int32
        Dim txtFrequency As String
        Dim channelFreq As Integer
        Dim updateFreq As Integer
        Dim mode As Integer
        Dim typeVolt As Integer
        Dim calValue As Single = System.BitConverter.ToInt32(bufferRX, 8)

        ' Restores the decimal scale, e.g. a raw 12345 becomes 12.345.
        calValue /= 1000
        mode = bufferRX(12)
        typeVolt = bufferRX(13)
        valFrequency = bufferRX(17) * 256 + bufferRX(16)

        '-- calculate value for the channel frequency
        '-- and the format used for the output on displays
        txtFrequency = Format(copyFrequency, format_freq)

        ' Modes 0-1 and 3 are channel A, 2 and 4 channel B; any other mode leaves the labels
        ' untouched and channelFreq at 0. channelFreq then picks the freqOffset entry whose
        ' non-zero value is appended to the caption.
        Select Case mode

            Case 0, 1                           '-- Channel A Default Fixed                       
                channelFreq = 0
                updateFreq = 1
                gbChannel.Text = " [HF] "
                lblFrequency.Text = txtFrequency

            Case 2                              '-- Channel B Default Fixed
                channelFreq = 1
                updateFreq = 10
                gbChannel.Text = " [VHF] "
                If Not copyFrequency = 0 Then
                    ' A non-zero channel B reading is shown without its last character, e.g. a
                    ' 10-character formatted text shows its first 9; zero is shown in full.
                    lblFrequency.Text = Microsoft.VisualBasic.Left(txtFrequency, Len(txtFrequency) - 1)
                Else
                    lblFrequency.Text = txtFrequency
                End If

            Case 3                              '-- Channel A auto gain test
                channelFreq = 0
                updateFreq = 1
                gbChannel.Text = " [HF] [AUTO] "
                lblFrequency.Text = txtFrequency

            Case 4                              '-- Channel B auto gain test
                channelFreq = 1
                updateFreq = 10
                gbChannel.Text = " [VHF] [AUTO] "
                If Not copyFrequency = 0 Then
                    lblFrequency.Text = Microsoft.VisualBasic.Left(txtFrequency, Len(txtFrequency) - 1)
                Else
                    lblFrequency.Text = txtFrequency
                End If

        End Select

        '-- inform to the button if an update is required
        Call updateButtons(channelFreq)
        '-- copyFrequency offset to the VFO selected
        If Not freqOffset(channelFreq) = 0 Then gbChannel.Text &= "[Offset " & Format(freqOffset(channelFreq), format_freq) & "] "

        '-- voltage value calibration value
        If typeVolt = 4 Then
            ' Type 4 shows the bar instead of the numeric labels; every other type shows the
            ' labels and hides the bar.
            barVin.Visible = True
            lblVoltMode.Visible = False
            lblVin.Visible = False
        Else
            barVin.Visible = False
            lblVoltMode.Visible = True
            lblVin.Visible = True
        End If
        Select Case typeVolt

            Case 0
                lblVoltMode.Text = "dBm"
                ' Truncates toward zero to one decimal, e.g. -12.37 gives -123.7, then -123, then
                ' -12.3.
                lblVin.Text = Format(Math.Truncate(calValue * 10) / 10, format_dB)
            Case 1
                lblVoltMode.Text = "Vpeak"
                lblVin.Text = Format(calValue, "#0.000")
            Case 2
                lblVoltMode.Text = "Vpp"
                lblVin.Text = Format(calValue, "#0.000")
            Case 3
                lblVoltMode.Text = "Vrms"
                lblVin.Text = Format(calValue, "#0.000")
            Case 4
                If calValue < 0 Then calValue = 0
                ' Value takes an Integer, so the Single is rounded by the implicit conversion,
                ' e.g. 37.6 becomes 38; negatives were already clamped to 0.
                barVin.Value = calValue
            Case 5
                lblVoltMode.Text = "AD8307"
                lblVin.Text = Format(calValue, "#0.000")

        End Select


    End Sub

#End Region

#Region "Buttons Click Event"
    Private Sub tsmSetUp_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles tsmSetUp.Click

        '--setup frame
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            ' Holding Ctrl while opening setup turns debug on and stores it, so it stays on for
            ' later starts.
            flagDebug = True
            registryWrite("Main", "Debug", True)
            If registryRead("Main", "EnableDebugLog", False) Then frmLog.Show()
        End If

        frmSetUp.ShowDialog()
        ' Disposing the default instance makes the next ShowDialog create a fresh form.
        frmSetUp.Dispose()

    End Sub
    Private Sub tsmExit_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles tsmExit.Click

        Me.Close()

    End Sub
    Private Sub tsmAbout_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles tsmAbout.Click

        frmAbout.ShowDialog()

    End Sub
    Private Sub btnChangeVolt_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnChangeVolt.Click

        ' Nothing is read back here; the new voltage type shows only when updateFrequency decodes
        ' later packets.
        Call frmConnectCounter.sendCMD(CMD_ChangeVolt)

    End Sub

    Public Sub btnPrescaler_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnPrescaler.Click

        Call frmConnectCounter.sendCMD(CMD_ChangeChannel)

    End Sub
#End Region

#Region "General Functions"
    ''' <summary>
    ''' Maps a connection state to the status-strip text and icon; an unlisted value leaves the text
    ''' unchanged and clears the icon. Refresh repaints at once so the change shows even while the
    ''' UI thread goes on with blocking work.
    ''' </summary>
    Public Sub setOnLineLed(ByVal status As Integer)

        Dim onLineImage As Bitmap = Nothing

        Select Case status
            Case onLineStatus.offLine
                tssOnLine.Text = ("Off Line")
                onLineImage = My.Resources.red_off
            Case onLineStatus.inProgress
                tssOnLine.Text = ("Connecting")
                onLineImage = My.Resources.red_on
            Case onLineStatus.onLine
                tssOnLine.Text = ("On Line [" & frmConnectCounter.boardDesc & "]")
                onLineImage = My.Resources.green_blink
            Case onLineStatus.onLineLogging
                tssOnLine.Text = ("Collecting Data [" & frmConnectCounter.boardDesc & "]")
                onLineImage = My.Resources.yellow_blink
            Case onLineStatus.onHold
                tssOnLine.Text = ("On Hold [" & frmConnectCounter.boardDesc & "]")
                onLineImage = My.Resources.red_on
            Case onLineStatus.wait
                tssOnLine.Text = ("WAIT...")
                onLineImage = My.Resources.red_on
        End Select

        tssOnLine.Image = onLineImage
        Me.Refresh()

    End Sub
    Private Sub updateRegistry()

        Dim regVersion As String

        ' A missing key returns the default "01.01", so a first start returns without deleting
        ' anything.
        regVersion = registryRead("Main", "Version", "01.01")
        If regVersion = "01.01" Then
            Return
        Else
            ' Any other stored version triggers registryDelete and then stamps the current
            ' version, so this runs once per mismatch.
            registryDelete(Nothing, Nothing)
            regVersion = "01.01"
            registryWrite("Main", "Version", regVersion)
        End If

    End Sub

    Private Sub updateButtons(ByVal channel As Object)

        ' Channel is an Object compared with late binding; the prescaler button is shown and
        ' enabled on channel B, and nothing here hides it again on channel A.
        If channel = 1 Then
            btnPrescaler.Visible = True
            btnPrescaler.Enabled = True
        End If
        currentChannel = channel

    End Sub
    Private Sub enableButtons(ByVal status As Boolean)

        If status Then
            'enable
            btnPrescaler.Enabled = True
            btnChangeVolt.Enabled = True

        Else
            'disable
            btnPrescaler.Enabled = False
            btnChangeVolt.Enabled = False

        End If

    End Sub

#End Region

#Region "Form Updating Marshalling"
    ''' <summary>
    ''' Control.Invoke runs AccessForm on the form's UI thread and blocks the caller until it
    ''' finishes, so worker threads can reach the controls.
    ''' </summary>
    Public Sub MyMarshalToForm(ByVal action As String, ByVal textToDisplay As String)

        Dim args(1) As Object
        Dim ptfd As MarshalToForm

        args(0) = action
        args(1) = textToDisplay
        ptfd = AddressOf AccessForm
        Me.Invoke(ptfd, args)

    End Sub
    Private Sub AccessForm(ByVal action As String, ByVal formText As String)

        Try
            Select Case action
                Case "AddItemToListBox"
            End Select

        Catch ex As Exception

            ' The exception is shown and then rethrown, so it also reaches the caller of Invoke.
            DisplayException(Me.Name, ex)
            Throw

        End Try

    End Sub

#End Region

#Region "Exception"
    Public Shared Sub DisplayException(ByVal moduleName As String, _
                                       ByVal e As System.Exception)

        Dim errMsg As String
        Dim caption As String

        ' The method name comes from the exception's TargetSite; Shared so any module can call it
        ' with its own name.
        errMsg = "Exception: " & e.Message & _
                 vbCrLf & "Module: " & moduleName & _
                 vbCrLf & "Method: " & e.TargetSite.Name
        caption = "Unexpected Exception"
        MessageBox.Show(errMsg, caption, MessageBoxButtons.OK)

    End Sub
#End Region

#Region "Message Event"
    ''' <summary>
    ''' Handles only WM_DEVICECHANGE (0x219) itself; every other message goes to the base WndProc,
    ''' and device-change messages never reach it.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '-- for the device plug/unplug/plug
        Const WM_DEVICECHANGE As Integer = 537
        Dim flagStatus As Boolean

        Select Case m.Msg

            Case WM_DEVICECHANGE
                Try
                    Select Case m.WParam.ToInt32()
                        ' DBT_DEVICEARRIVAL and DBT_DEVICEREMOVECOMPLETE are ignored here;
                        ' reconnection and link checks wait for DBT_DEVNODES_CHANGED (0x7).
                        Case &H8000
                            Exit Sub
                        Case &H8004
                            Exit Sub
                        Case &H7
                            ' When offline a new device-node change triggers a connection attempt;
                            ' on success the same steps as a successful start in frmMain_Load
                            ' follow.
                            If frmConnectCounter.status = onLineStatus.offLine Then
                                logMsg(MessageType.Normal, "MAIN: FCx unit board searching...")
                                frmConnectCounter.tryToConnect()
                                If frmConnectCounter.status = onLineStatus.onLine Then
                                    setOnLineLed(onLineStatus.onLine)
                                    enableButtons(True)
                                    frmConnectCounter.startContinuosRxData(DATA_COLLECT)
                                    logMsg(MessageType.Normal, "MAIN: force to restore view.")
                                    logTitle("Restore Connection executed")
                                Else
                                    setOnLineLed(onLineStatus.offLine)
                                    logMsg(MessageType.Error, "frmMain.WndProc FCx Connection failed")
                                End If

                            Else
                                ' test for alive connection
                                If frmConnectCounter.status = onLineStatus.onLine Then
                                    ' When already online the link is probed; a failed testHid
                                    ' only switches the indicator to offline and logs the removal.
                                    flagStatus = frmConnectCounter.testHid()
                                    If Not flagStatus Then
                                        setOnLineLed(onLineStatus.offLine)
                                        logTitle("Unit removed")
                                    End If

                                End If
                            End If
                            Exit Sub
                        Case Else
                            logMsg(MessageType.Error, "frmMain.WndProc unmanaged m.WParam: [" & m.WParam.ToInt32().ToString() & "].")
                    End Select
                Catch myException As Exception
                    logMsg(MessageType.Error, "frmMain.WndProc exception: [" & myException.Message & "].")
                    DisplayException(Me.Name, myException)
                    ' The error is logged and shown before rethrowing to the message loop.
                    Throw
                End Try

            Case Else
                MyBase.WndProc(m)

        End Select

    End Sub

#End Region

End Class
