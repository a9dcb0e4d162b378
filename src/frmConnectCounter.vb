''' <summary>
''' Runs the start-up connection dialog for the counter board, then serves as the gateway the rest
''' of the program uses to talk to it. On load it creates a HID transport, hooks its data-frequency
''' callback and starts a timer whose tick runs one connection attempt. A found board hides the
''' dialog with OK, while a failure shows Retry, Continue and Exit. The shared myStatus field tracks
''' on-line state: the test routines, the send wrappers and the lost-connection path write it, and
''' sendCMD_OnLine and the Retry loop read it. Transport events are re-raised through Raise, which
''' marshals them onto each subscriber's UI thread.
''' </summary>
Public Class frmConnectCounter

    ''' <summary>
    ''' Every send and receive wrapper delegates to this transport, and it stays Nothing until the
    ''' Load handler runs, so the wrappers need the form to be loaded first.
    ''' </summary>
    Public WithEvents comm As SerialBaseClass
    Private readTimeoutRetry As Int16 = 0
    Private writeTimeoutRetry As Int16 = 0
    ''' <summary>
    ''' Chooses testHid or testSerial in testConnection and is exposed as portInUse; Load sets it to
    ''' "HID", so testSerial is reached only if the value changes.
    ''' </summary>
    Private _usbDriver As String = "HID"
    Private portList As New ArrayList()
    Private portName As String = "COM1"

    ''' <summary>
    ''' Holds an onLineStatus value; tryToConnect leaves it on-line or off-line so callers can
    ''' decide what to do next.
    ''' </summary>
    Private myStatus As Integer
    Private myDelay As Integer = 5
    ''' <summary>
    ''' Index into unitID and FC_Desc set by testFCxID; it stays 0 until a board reply matches.
    ''' </summary>
    Private myUnitType As Integer

    Public Event connectionLost(ByVal sender As Object, ByVal myStatusStr As String)
    Public Event dataFrequency(ByVal sender As Object, ByVal bufferRX As Byte())

    Private Sub frmConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.serialPort
        lblAuthor.Text = "teltatix FCx v01.01"
        ProgressBar1.Visible = False

        _usbDriver = "HID"
        Log.logMsg(MessageType.Normal, "CON: loading drive: [" & _usbDriver & "].")

        comm = New SerialHID()
        lblDriver.Text = "USB HID"

        ' Hooked before any connection attempt so frequency data from the transport reaches
        ' dataFrequency subscribers through Raise.
        AddHandler comm.ThreadDataFrequency, AddressOf Me.myThreadDataFrequency

        'prelevo i valori dal registro
        myDelay = reg.registryRead("ComPort", "DelayTime", CMD_DELAY_TIME)
        Log.logMsg(MessageType.Normal, "CON: waiting time after CMD [" & myDelay.ToString & "]mS.")

        ' The search runs from the timer tick rather than here, so the dialog is shown before the
        ' blocking port scan starts.
        tmrConnect.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared by the start-up timer and each Retry pass; both read myStatus afterwards to decide
    ''' whether to stop.
    ''' </summary>
    Sub tryToConnect()
        Me.Cursor = Cursors.WaitCursor
        If Not testConnection() Then
            lblMessage.Text = "FCx interface not found."
            btnRetry.Visible = True
            btnContinue.Visible = True
            btnExit.Visible = True
            myStatus = onLineStatus.offLine
        Else
            'si è connesso
            If testFwVersion() Then
                lblMessage.Text = FC_Desc(myUnitType) + " interface found."
                ' tmrVisible hides the dialog with OK on its first tick, so the message stays
                ' readable until then.
                tmrVisible.Enabled = True
            Else
                lblMessage.Text = "FCx f/w is incompatible."
                tmrVisible.Enabled = True
            End If
            myStatus = onLineStatus.onLine
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Function testConnection() As Boolean
        Dim result As Boolean

        If _usbDriver = "HID" Then
            result = testHid()
        Else
            result = testSerial()
        End If

        If result Then
            ' The driver name is passed to the log form only after a successful test.
            frmLog.portInUse = _usbDriver
        End If

        Return result
    End Function

    Public Function testHid() As Boolean
        myStatus = onLineStatus.inProgress
        Try
            ' When a device is present, the board's reply to the ID command decides the result;
            ' otherwise connectionLost fires with status text "3" and the function falls through
            ' to False.
            If comm.comFindTheHid() Then
                Log.logMsg(MessageType.Normal, "CON: read ID msg on port [HID].")
                Return testFCxID(sendAndReceive(CMD_ID))
            Else
                Log.logMsg(MessageType.Normal, "CON: *** NO board FOUND ***.")
                descrFW = ""
                myThreadConnectionLost(Me, "3")
            End If
        Catch ex As Exception
            ' Any transport exception marks the link off-line and ends in False.
            myStatus = onLineStatus.offLine
            Log.logMsg(MessageType.Normal, "CON: testHid exception [" & ex.Message & "].")
            descrFW = "(v01.01)"
        End Try
        Return False
    End Function

    Private Function testSerial() As Boolean
        Dim msg As String

        myStatus = onLineStatus.inProgress
        'If retrieve connection values from registry
        Dim frcSelectPort As Boolean = reg.registryRead("ComPort", "ForceSelection", False)

        Try
            If frcSelectPort = False Then
                portList = readPortList()
                'facciomVedere nella formLog
                frmLog.updatePortList(portList)

                portName = reg.registryRead("ComPort", "LastPort", "COM1")
                lblMessage.Text = "Searching ... " & portName
                lblMessage.Refresh()

                If comm.comTestPort(portName) Then
                    ' board found on lastPort
                    msg = "Board found on last used port: " & portName & "."
                    Log.logMsg(MessageType.Normal, "CON: " & msg)
                    lblMessage.Text = msg
                    lblMessage.Refresh()
                    Me.Refresh()
                    myStatus = onLineStatus.onLine
                    Return True
                Else
                    ' search the port witin the list
                    For Each portName In portList
                        lblMessage.Text = "Search port ... " & portName
                        lblMessage.Refresh()

                        If comm.comTestPort(portName) Then
                            ' board found
                            reg.registryWrite("ComPort", "LastPort", portName)
                            myStatus = onLineStatus.onLine
                            Return True
                        End If
                    Next
                End If
            Else
                portName = reg.registryRead("ComPort", "ForcedPort", "COM1")
                msg = "Forced to search port: " & portName & "."
                Log.logMsg(MessageType.Normal, "CON: " & msg)
                lblMessage.Text = msg
                lblMessage.Refresh()

                If comm.comTestPort(portName) Then
                    ' board found on preselectedPort
                    myStatus = onLineStatus.onLine
                    Return True
                End If
            End If
            ' failed
            myStatus = onLineStatus.offLine
            Log.logMsg(MessageType.Warning, "CON: *** NO board FOUND ***.")
            Return False
        Catch ex As Exception
            ' search serial port bug
            myStatus = onLineStatus.offLine
            Log.logMsg(MessageType.Normal, "CON: testSerial exception [" & ex.Message & "].")
            Return False
        End Try
    End Function

    Private Function testFwVersion() As Boolean
        'facciom un check sulla versionie delle board
        Return True
    End Function

    Public Function testFCxID(ByVal msg As String) As Boolean
        Dim kk As Integer

        ' The reply is matched against each unitID case-insensitively, and the first hit fixes the
        ' unit type. The version is five characters starting 19 positions past that unit's buffer
        ' offset, with Mid counting from 1: with an offset of 0 it reads characters 19 to 23.
        For kk = 0 To unitID.Length - 1
            If InStr(msg, unitID(kk), CompareMethod.Text) > 0 Then
                myUnitType = kk
                versionFW = Mid(msg, FC_BufferOffset(kk) + 19, 5) 'converto a 5 digit "01.00"
                descrFW = FC_Desc(kk) + " (v" + versionFW + ")"

                ' Characters 8 to 17 of the reply are logged as the board name.
                Log.logMsg(MessageType.Normal, "CON: board [" & Mid(msg, 8, 10) & "] [" & versionFW & "] FOUND on port [" & _usbDriver & "].")
                myStatus = onLineStatus.onLine
                Return True 'found
            End If
        Next

        Log.logMsg(MessageType.Warning, "CON: board not recognized, got [" & msg & "].")
        descrFW = " v01.01"
        myStatus = onLineStatus.offLine

        ' The main window title is updated here only on the not-found path.
        frmMain.Text = "teltatix FCx " & descrFW

        Return False 'not found
    End Function

    Public Function readPortList() As ArrayList
        portList.Clear()

        Dim serialPort As String
        Dim newPortList() As Char
        Dim thisPort As Char

        ' Rebuilds the shared portList in place from "COM" plus only the digits after each name's
        ' first three characters. So "COM12" stays "COM12", and a name with a trailing non-digit
        ' such as "COM3x" becomes "COM3".
        For Each serialPort In My.Computer.Ports.SerialPortNames
            newPortList = serialPort.Substring(3).ToCharArray()
            serialPort = "COM"
            For Each thisPort In newPortList
                If Char.IsDigit(thisPort) Then serialPort += thisPort.ToString
            Next
            portList.Add(serialPort)
        Next

        ' Sort compares the names as strings, so "COM10" comes before "COM2".
        portList.Sort()
        Return portList
    End Function

    Private Sub myThreadConnectionLost(ByVal sender As Object, ByVal status As String)
        myStatus = onLineStatus.offLine
        ' connectionLostEvent is the backing delegate Visual Basic generates for the event;
        ' passing it to Raise lets handlers run on their own UI thread when this is called from
        ' the transport's thread.
        Raise(connectionLostEvent, New Object() {sender, status})
    End Sub

    Private Sub myThreadDataFrequency(ByVal sender As Object, ByVal bufferRX As Byte())
        Raise(dataFrequencyEvent, New Object() {sender, bufferRX})
    End Sub

    ''' <summary>
    ''' Invokes each subscriber separately. A handler whose target is a control needing invoke is
    ''' queued asynchronously on that control's thread, and any other handler runs synchronously
    ''' here. With no subscribers the delegate is Nothing and nothing happens.
    ''' </summary>
    Public Shared Sub Raise(ByVal [event] As [Delegate], ByVal data As Object())
        If [event] Is Nothing Then Return
        For Each d As [Delegate] In [event].GetInvocationList
            Dim s As System.ComponentModel.ISynchronizeInvoke = TryCast(d.Target, System.ComponentModel.ISynchronizeInvoke)
            If s IsNot Nothing AndAlso s.InvokeRequired Then
                'Prefer async
                s.BeginInvoke(d, data)
            Else
                d.DynamicInvoke(data)
            End If
        Next
    End Sub

    Public Function sendAck(ByVal msg As String) As Boolean
        Return comm.comSendAck(msg)
    End Function

    Public Function sendAndReceive(ByVal msg As String) As String
        Return comm.comSendAndReceive(msg)
    End Function

    ''' <summary>
    ''' Unlike sendCMD_OnLine, this sends even when off-line. A failed send marks the link off-line
    ''' and raises connectionLost directly on the calling thread, with the numeric off-line value
    ''' converted to text.
    ''' </summary>
    Public Function sendCMD(ByVal msg As String) As Boolean
        Dim result As Boolean
        result = comm.comSendCMD(msg)
        If result = False Then
            myStatus = onLineStatus.offLine
            Log.logMsg(MessageType.Warning, "CON: SendCMD connection LOST[2]")
            RaiseEvent connectionLost(Me, myStatus)
        End If

        Return result
    End Function

    Public Function sendCMD_OnLine(ByVal msg As String) As Boolean
        Dim result As Boolean
        ' Once off-line, for example after Continue or a lost link, this returns False without
        ' touching the transport, so callers never wait on a dead port.
        If myStatus = onLineStatus.offLine Then
            Log.logMsg(MessageType.Warning, "CON: OFF LINE SendCMD failed [" & msg & "].")
            Return False
        End If
        result = comm.comSendCMD(msg)
        If result = False Then
            myStatus = onLineStatus.offLine
            Log.logMsg(MessageType.Warning, "CON: SendCMD connection LOST[2]")
            RaiseEvent connectionLost(Me, myStatus)
        End If

        Return result
    End Function

    Public Function sendBuffer(ByVal cmd As String, ByVal buffer() As Byte) As Boolean
        Return comm.comSendBuffer(cmd, buffer)
    End Function

    Public Function sendAndReceiveBuffer(ByVal msg As String, ByVal bytesNr As Integer) As Array
        Return comm.comSendAndReceiveBuffer(msg, bytesNr)
    End Function

    Public Function receive() As String
        Return comm.comReceive()
    End Function

    Public Function receiveBuffer(ByVal bytesNr As Integer) As Array
        Return comm.comReceiveBuffer(bytesNr)
    End Function

    Public Sub startContinuosRxData(ByVal stepTime As Integer)
        comm.comStartContinuosRxData(stepTime)
    End Sub

    Public Sub stopContinuosRxData()
        comm.comStopContinuosRxData()
    End Sub

    Public Property status() As Integer
        Get
            Return myStatus
        End Get
        Set(ByVal Value As Integer)
            myStatus = Value
        End Set
    End Property

    Public ReadOnly Property portInUse() As String
        Get
            Return _usbDriver
        End Get
    End Property

    Public ReadOnly Property boardType() As String
        Get
            ' Returns the unit index converted to text.
            Return myUnitType
        End Get
    End Property

    Public ReadOnly Property boardDesc() As String
        Get
            Return FC_Desc(myUnitType)
        End Get
    End Property

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' The transport is closed before End terminates the whole application at once.
        comm.comCloseCommunications()
        Log.logMsg(MessageType.Normal, "CON: exit")

        End
    End Sub

    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        Dim cnt As Integer
        Dim Times As Integer = 5

        btnRetry.Enabled = False
        btnContinue.Enabled = False

        ProgressBar1.Value = ProgressBar1.Minimum
        ' Splits the bar into five equal steps; with a 0 to 100 range each step is 20, so the
        ' fifth attempt fills it.
        ProgressBar1.Step = CInt((ProgressBar1.Maximum - ProgressBar1.Minimum) / Times)
        ProgressBar1.Visible = True

        For cnt = 1 To Times
            btnExit.Enabled = False
            ProgressBar1.PerformStep()
            Refresh()

            tryToConnect()
            If (myStatus = onLineStatus.onLine) Then
                Exit For
            Else
                btnExit.Enabled = True
                ' Between failed attempts the UI thread sleeps two seconds, then DoEvents
                ' processes queued input, so the Exit button enabled just above can respond.
                Threading.Thread.Sleep(2000)
                Application.DoEvents()
            End If
        Next

        btnRetry.Enabled = True
        btnContinue.Enabled = True
    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        ' The form is only hidden, not closed. The status stays 0, so sendCMD_OnLine will refuse
        ' commands. Ending the dialog through DialogResult re-enables the main window under Mono too.
        DialogResult = DialogResult.Cancel
        Visible = False

        Log.logMsg(MessageType.Warning, "CON: continue OFF LINE")
    End Sub

    Private Sub tmrVisible_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrVisible.Tick
        ' Disabled first so the dialog is hidden only once; OK tells the caller the board was
        ' found.
        tmrVisible.Enabled = False
        DialogResult = DialogResult.OK
        Visible = False
    End Sub

    Private Sub tmrConnect_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrConnect.Tick
        ' Disabled before connecting, so the tick starts exactly one attempt.
        tmrConnect.Enabled = False
        tryToConnect()
    End Sub
End Class
