Public Class SerialHID : Inherits SerialBaseClass
    Private MyHid As New Hid
    Private MyDeviceManagement As New HidDeviceManagement()
    Public Event ThreadCompleteHex(ByVal sender As Object, ByVal bufferRX() As Byte)
    Public Event ThreadConnectionLost(ByVal sender As Object, ByVal status As String)
    Public Event dataFrequency(ByVal sender As Object, ByVal bufferRX() As Byte)
    Public Event connectionLost(ByVal sender As Object, ByVal msg As String)
    ''' <summary>
    ''' These timers are shared, so each new instance replaces the timers earlier instances were
    ''' using.
    ''' </summary>
    Private Shared tmrReadTimeout As System.Timers.Timer
    Private Shared tmrWriteTimeout As System.Timers.Timer
    Private Shared tmrContinuousDataCollect As System.Timers.Timer
    Dim success As Boolean = False      'The success/failure of hid API functions
    Dim transferInProgress As Boolean = False    ' Set to true when a read is in progress
    Dim deviceNotificationHandle As IntPtr    ' Used in registering for device notifications
    Dim exclusiveAccess As Boolean    ' Drives the requested access to the device-
    ' False requests read/write access.
    ' True requests exclusive access.
    Dim fileStreamdevicedata As System.IO.FileStream  'Used to perform read and write operations
    Dim hidHandle As Microsoft.Win32.SafeHandles.SafeFileHandle
    Dim hidUsage As String
    Dim myDeviceDetected As Boolean = False
    Dim myDevicePathName As String
    Dim writeHandle As Microsoft.Win32.SafeHandles.SafeFileHandle
    Dim UseControlTransfersOnly As Boolean = False
    Dim readTimeoutRetry As Short = 0
    Dim writeTimeoutRetry As Short = 0
    ''' <summary>
    ''' The pause in milliseconds between a write and the following read or return.
    ''' </summary>
    Const MY_DELAY As Short = 5
    Const MODULE_NAME As String = "SerialHID"
    Dim comBuffer() As Byte = Nothing
    Dim comBufferRx() As Byte = Nothing
    ''' <summary>
    ''' The program's forms: the default instances of the UI thread that creates this link. A
    ''' timer's pool thread would get new default instances of its own.
    ''' </summary>
    Dim mainForm As frmMain = frmMain
    Dim connectForm As frmConnectCounter = frmConnectCounter
    Dim busy As Boolean = False
    Dim bytesNr As Integer

    Public Sub New()
        MyBase.New()
        'System.Timers
        tmrContinuousDataCollect = New Timers.Timer(25)
        tmrContinuousDataCollect.Stop()
        AddHandler tmrContinuousDataCollect.Elapsed, AddressOf OnFrequencyCollect

        tmrReadTimeout = New Timers.Timer(2000) : tmrReadTimeout.Enabled = True : tmrReadTimeout.Stop()
        AddHandler tmrReadTimeout.Elapsed, AddressOf OnReadTimeout

        tmrWriteTimeout = New Timers.Timer(20000) : tmrWriteTimeout.Enabled = True : tmrWriteTimeout.Stop()
        AddHandler tmrWriteTimeout.Elapsed, AddressOf OnWriteTimeout
    End Sub

    Private Sub GetInputReportBufferSize()
        Dim inputReportBufferSize As Integer
        Try
            MyHid.GetNumberOfInputBuffers(hidHandle, inputReportBufferSize)
        Catch ex As Exception
            DisplayException(MODULE_NAME, Reflection.MethodBase.GetCurrentMethod.Name, ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Scanning starts at index 1 to skip the report ID and stops at the first CR, which is
    ''' excluded. For {0, ':', 'A', 'C', 'K', ' ', 13}, the CR is at i = 6, so 5 bytes give ":ACK ".
    ''' A CR at index 1 gives "". If there is no CR, the scan ends at the buffer length.
    ''' </summary>
    Private Function BufferToMsg(ByVal buffer() As Byte) As String
        Dim i As Short = 1
        Dim buffer2() As Byte = {0}
        If buffer Is Nothing Then Return ""
        Try
            Do Until buffer(i) = 13             'find CR
                i = i + 1
            Loop
        Catch exception As Exception
        End Try
        Array.Resize(buffer2, i - 1)            'copy data
        System.Buffer.BlockCopy(buffer, 1, buffer2, 0, i - 1)
        Dim utf As New System.Text.UTF8Encoding
        Return utf.GetString(buffer2)
    End Function

    Private Function SendOutputReports(ByVal outputReportBuffer() As Byte) As Boolean
        ' This allocates OutputReportByteLength + 1 bytes so the payload starts at index 1, with
        ' byte 0 left as report ID 0. The resize below trims to the report length, which drops the
        ' last payload byte. Payloads longer than OutputReportByteLength make BlockCopy throw
        ' before the Try.
        Dim buffer(MyHid.Capabilities.OutputReportByteLength) As Byte         'Create a buffer to hold the output report.
        Dim sendHandle As Microsoft.Win32.SafeHandles.SafeFileHandle = hidHandle
        System.Buffer.BlockCopy(outputReportBuffer, 0, buffer, 1, outputReportBuffer.Count)
        success = False
        outputReportBuffer(0) = 0
        Try
            If hidHandle.IsInvalid = False Then
                If (MyHid.Capabilities.OutputReportByteLength > 0) Then
                    Array.Resize(buffer, MyHid.Capabilities.OutputReportByteLength)    'Set the size of the Output report buffer.
                    If UseControlTransfersOnly Then
                        success = MyHid.SendOutputReportViaControlTransfer(hidHandle, buffer)
                    Else
                        If (fileStreamdevicedata.CanWrite) Then
                            ' If Write blocks for 20 s, OnWriteTimeout runs on a pool thread and
                            ' closes and reopens the device, and this Write then fails.
                            tmrWriteTimeout.Start()
                            Try
                                fileStreamdevicedata.Write(buffer, 0, buffer.Length)
                                success = True
                                writeTimeoutRetry = 0               'reset write timeout
                            Catch ex As Exception
                                Log.logMsg(TraceLevel.Error, "SerialHID.SendOutputReport exception 1 [" & ex.Message & "].")
                            End Try
                            tmrWriteTimeout.Stop()
                        Else
                            Log.logMsg(TraceLevel.Error, "SerialHID.SendOutputReport fileStream.CanWrite = [False].")
                        End If
                    End If
                Else
                    Log.logMsg(TraceLevel.Error, "SerialHID.SendOutputReport doesn't have an Output report.")
                End If
            Else
                Log.logMsg(TraceLevel.Error, "SerialHID.SendOutputReport Invalid handle. The device is a system (mouse or keyboard). No attempt to write an Output report was made.")
            End If
        Catch ex As Exception
            Log.logMsg(TraceLevel.Error, "SerialHID.SendOutputReport exception 2 [" & ex.Message & "].")
            RaiseEvent ThreadConnectionLost(Me, "HID: writing device removed")

            success = False
        End Try

        ' A failed send closes the stream and handle it was sent on, unless OnWriteTimeout has
        ' already replaced them. Traffic resumes only after comFindTheHid opens the device again.
        If Not success Then
            If hidHandle Is sendHandle Then comCloseCommunications()
            Log.logMsg(TraceLevel.Error, "SerialHID.SendOutputReport failed to send command.")
        End If
        SendOutputReports = success
    End Function

    ''' <summary>
    ''' Returns an InputReportByteLength buffer whose byte 0 is the report ID. Returns Nothing if
    ''' the handle is invalid, the device has no input report or the read failed.
    ''' </summary>
    Private Function ReadInputReports(ByVal async As Boolean) As Array
        Dim buffer() As Byte = Nothing         'Create a buffer to hold the data returned from the device
        Dim myAsyncResult As IAsyncResult = Nothing
        Try
            success = False
            If hidHandle.IsInvalid = False Then
                If (MyHid.Capabilities.InputReportByteLength > 0) Then
                    Array.Resize(buffer, MyHid.Capabilities.InputReportByteLength)    'Set the size of the Input report buffer.
                    If UseControlTransfersOnly Then
                        success = MyHid.GetInputReportViaControlTransfer(hidHandle, buffer)
                    Else
                        transferInProgress = True                                'to signal a read is in progress
                        ' If the read blocks for 2 s, OnReadTimeout sends the sync command ':' +
                        ' CR.
                        tmrReadTimeout.Start()
                        If (fileStreamdevicedata.CanRead) Then
                            If Not async Then
                                fileStreamdevicedata.Read(buffer, 0, buffer.Length)
                                transferInProgress = False
                                readTimeoutRetry = 0               'reset read timeout
                            End If
                            success = True
                        End If
                        tmrReadTimeout.Stop()
                    End If
                    If (success = False) Then
                        Log.logMsg(TraceLevel.Error, "SerialHID.ReadInputReports failed to read.")
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent ThreadConnectionLost(Me, "HID: reading device removed")
            success = False
        End Try
        ' The timer is stopped and the flag cleared here again so that neither stays set when the
        ' read throws or the stream cannot read.
        tmrReadTimeout.Stop()
        If Not async Then transferInProgress = False
        If Not success Then buffer = Nothing
        ReadInputReports = buffer
    End Function

    Private Sub pauseRX()
        tmrContinuousDataCollect.Stop()
    End Sub

    ''' <summary>
    ''' The reply must be exactly ":ACK " after the CR is stripped. There are at most 3 attempts,
    ''' and a failed send skips the read for that attempt.
    ''' </summary>
    Public Overrides Function comSendAck(ByVal msg As String) As Boolean
        Dim myMsg As String = ""
        Dim [try] As Integer
        Log.logMsg(TraceLevel.Info, "HID: SendACK [" & msg & "].")
        For [try] = 1 To RETRY_MAX
            If SendOutputReports(StrToByteArray(msg)) Then
                System.Threading.Thread.Sleep(MY_DELAY)
                myMsg = BufferToMsg(ReadInputReports(False))
                If myMsg = ":ACK " Then
                    Log.logMsg(TraceLevel.Verbose, "HID: SendACK received [" & myMsg & "].")
                    Return True
                End If
            End If
            Log.logMsg(TraceLevel.Warning, "HID: SendACK retry [" & [try].ToString & "].")
        Next
        Log.logMsg(TraceLevel.Warning, "HID: SendACK missed ACK.")
        Return False
    End Function

    Public Overrides Function comSendAndReceive(ByVal msg As String) As String
        Dim myMsg As String = ""
        Dim [try] As Integer
        Log.logMsg(TraceLevel.Info, "HID: Send&Receive [" & msg & "].")
        For [try] = 1 To RETRY_MAX                                        'try 3 times
            ' The read is attempted even after a failed send. The first non-empty reply is
            ' returned, and "" is returned after 3 attempts.
            If Not SendOutputReports(StrToByteArray(msg)) Then
                Log.logMsg(TraceLevel.Warning, "HID: Send&Receive connection LOST.")
            End If
            System.Threading.Thread.Sleep(MY_DELAY)
            myMsg = BufferToMsg(ReadInputReports(False))
            If myMsg <> "" Then
                Log.logMsg(TraceLevel.Verbose, "HID: Send&Receive received [" & myMsg & "].")
                Return myMsg
            End If
            Log.logMsg(TraceLevel.Warning, "HID: Send&Receive retry [" & [try].ToString & "].")
        Next
        Log.logMsg(TraceLevel.Error, "frmConnectAnalyzer.sendAndReceive timeout, no msg received.")
        Return ""
    End Function

    Public Overrides Function comSendCMD(ByVal msg As String) As Boolean
        Dim [try] As Integer
        ' The sync command ':' + CR is not logged.
        If msg <> CMD_SYNC Then
            Log.logMsg(TraceLevel.Info, "HID: SendCMD [" & msg & "].")
        End If
        For [try] = 1 To RETRY_MAX                                        'try 3 times
            If SendOutputReports(StrToByteArray(msg)) Then
                System.Threading.Thread.Sleep(MY_DELAY)
                Return True
            End If
            Log.logMsg(TraceLevel.Warning, "HID: SendCMD retry [" & [try].ToString & "].")
        Next
        Return False
    End Function

    ''' <summary>
    ''' The result has bytesNr + 1 elements. Report bytes 1 to bytesNr fill the first bytesNr, and
    ''' the last element stays 0. For example, bytesNr = 8 returns 9 bytes. bytesNr must not exceed
    ''' InputReportByteLength - 1. When no report could be read, every element stays 0.
    ''' </summary>
    Public Overrides Function comSendAndReceiveBuffer(ByVal msg As String, ByVal bytesNr As Integer) As Array
        Dim buffer(MyHid.Capabilities.InputReportByteLength - 1) As Byte 'only data (discard first byte)
        Dim buffer2(bytesNr) As Byte        'add second cr
        Log.logMsg(TraceLevel.Info, "HID: Send&ReceiveBuffer [" & msg & "].")
        SendOutputReports(StrToByteArray(msg))
        System.Threading.Thread.Sleep(MY_DELAY)
        buffer = ReadInputReports(False)
        If buffer IsNot Nothing Then Array.Copy(buffer, 1, buffer2, 0, bytesNr)
        Return buffer2
    End Function

    ''' <summary>
    ''' The report is the cmd bytes, then the data starting at cmd.Length, then CR, padded with
    ''' zeros to OutputReportByteLength. For example, a 2-character cmd with 4 data bytes puts the
    ''' data at 2 to 5 and the CR at 6. SendOutputReports then drops the last byte of this array, so
    ''' the CR must fall before it.
    ''' </summary>
    Public Overrides Function comSendBuffer(ByVal cmd As String, ByVal buffer() As Byte) As Boolean
        Dim buffer0() As Byte = StrToByteArray(cmd)
        ReDim Preserve buffer0(MyHid.Capabilities.OutputReportByteLength - 1)
        Array.ConstrainedCopy(buffer, 0, buffer0, cmd.Length, buffer.Length)
        buffer0(cmd.Length + buffer.Length) = 13
        Return SendOutputReports(buffer0)
    End Function

    Public Overrides Function comReceive() As String
        Dim myString As String = ""
        myString = BufferToMsg(ReadInputReports(False))
        Log.logMsg(TraceLevel.Verbose, "HID: Receive [" & myString & "].")
        Return myString
    End Function

    Public Overrides Function comReceiveBuffer(ByVal bytesNr As Integer) As Array
        Dim buffer(MyHid.Capabilities.InputReportByteLength - 1) As Byte 'only data (discard first byte)
        Dim buffer2(bytesNr) As Byte        'add second cr
        Log.logMsg(TraceLevel.Info, "CON: ReceiveBuffer.")
        buffer = ReadInputReports(False)
        If buffer IsNot Nothing Then Array.Copy(buffer, 1, buffer2, 0, bytesNr)
        Return buffer2
    End Function

    Public Overrides Sub comStartContinuosRxData(ByVal stepTime As Integer)
        Log.logMsg(TraceLevel.Verbose, "HID: start RX events, event time [" & stepTime.ToString & "] mSec.")
        ' The polling interval is clamped to at least 2 ms.
        If stepTime < 2 Then
            stepTime = 2
            Log.logMsg(TraceLevel.Warning, "HID: step time < 2mS, forced to [" & stepTime.ToString & "] mSec.")
        End If
        ' eventNr is cleared so the wait at the end of each poll does not hold the first one.
        eventNr = 0
        tmrContinuousDataCollect.Interval = stepTime
        Log.logMsg(TraceLevel.Always, "HID: set data collection interval [" & tmrContinuousDataCollect.Interval.ToString & "] mSec.")
        busy = False
        tmrContinuousDataCollect.Start()
        Log.logMsg(TraceLevel.Verbose, "HID: enabled RX events.")
    End Sub

    Public Overrides Sub comStopContinuosRxData()
        Log.logMsg(TraceLevel.Verbose, "HID: stop RX events")
        pauseRX()
        Log.logMsg(TraceLevel.Verbose, "HID: disabled RX events.")
    End Sub

    ''' <summary>
    ''' There are no named ports over HID. The board is reached only through comFindTheHid.
    ''' </summary>
    Public Overrides Function comOpenPort(ByRef portName As String) As Boolean
        Return False
    End Function

    Public Overrides Function comTestPort(ByVal portName As String) As Boolean
        Return False
    End Function

    Public Overrides Sub comCloseCommunications()
        If fileStreamdevicedata IsNot Nothing Then fileStreamdevicedata.Close()
        If hidHandle IsNot Nothing Then
            If hidHandle.IsInvalid = False Then hidHandle.Close()
        End If
        myDeviceDetected = False
        Log.logMsg(TraceLevel.Always, "HID: communications closed.")
    End Sub

    Public Overrides Function comFindTheHid() As Boolean
        Dim myGuid As Guid
        Dim devicePathName(255) As String
        Dim deviceFound As Boolean
        Dim i As Integer
        Dim buffer() As Byte = Nothing
        Dim outputReportBuffer() As Byte = Nothing
        Dim thisProductId As Integer
        Try
            myDeviceDetected = False
            ' Get HID class's Globally Unique Identifier (GUID).
            Call Hid.HidD_GetHidGuid(myGuid)
            ' Fills 'hidGuid' with the HID device's globally unique identifier (GUID).

            deviceFound = MyDeviceManagement.FindDeviceFromGuid(myGuid, devicePathName)     'Find the GUID of the target device.
            If deviceFound Then       'Open a device and put its handle in an array to avoid the need to open and close repeatedly.
                i = 0
                Do
                    ' Access 0 opens the path for query only. That is enough for
                    ' HidD_GetAttributes even on devices opened by the system.
                    hidHandle = FileIO.CreateFile(devicePathName(i), 0, FileIO.FileShare.Read Or FileIO.FileShare.Write, IntPtr.Zero, FileIO.OpeningFlags.OPEN_EXISTING, 0, 0)
                    If hidHandle.IsInvalid = False Then        'The returned handle is valid,
                        ' so find out if this is the device we're looking for.
                        ' Set the Size property of DeviceAttributes to the number of bytes in the structure
                        ' before calling HidD_GetAttributes.
                        MyHid.DeviceAttributes.Size = System.Runtime.InteropServices.Marshal.SizeOf(MyHid.DeviceAttributes)
                        ' Get the Device/Product/Version IDs for this device and put them in a structure.
                        success = Hid.HidD_GetAttributes(hidHandle, MyHid.DeviceAttributes)

                        If success = True Then      'The attributes structure is valid.
                            ' Find out if the device matches the one we're looking for.
                            If MyHid.DeviceAttributes.VendorID = VENDOR_ID Then
                                ' A match needs the vendor ID plus any entry of ProductID. The
                                ' loop stops at the first match or after all 256 path slots.
                                For Each thisProductId In ProductID
                                    If MyHid.DeviceAttributes.ProductID = thisProductId Then
                                        myDeviceDetected = True
                                        myDevicePathName = devicePathName(i)        'save the DevicePathName for future use
                                        ' The device has been detected.
                                        Log.logMsg(TraceLevel.Always, "HID: FCx interface board detected VID[" & Hex(VENDOR_ID).PadLeft(4, "0") & "] PID[" & Hex(thisProductId).PadLeft(4, "0") & "][" & Hex(MyHid.DeviceAttributes.VersionNumber).PadLeft(4, "0") & "].")
                                    End If
                                Next
                                If Not myDeviceDetected Then hidHandle.Close()
                            Else                                                    'if it is not ours close the handle
                                myDeviceDetected = False
                                hidHandle.Close()
                            End If                              'device matches the one we're looking for
                        Else
                            Log.logMsg(TraceLevel.Error, "SerialHID.FindTheHid Error in filling HIDD_ATTRIBUTES structure.")
                            myDeviceDetected = False
                            hidHandle.Close()
                        End If 'valid HIDD_ATTRIBUTES structure
                    End If 'valid handle
                    i = i + 1
                Loop Until myDeviceDetected = True Or i = devicePathName.Length()
            End If                                ' End of If DeviceFound = True
            If myDeviceDetected Then
                ' The device was detected.
                ' Register to receive notifications if the device is removed or attached.
                success = MyDeviceManagement.RegisterForDeviceNotifications(
                    myDevicePathName,
                    connectForm.Handle,
                    myGuid,
                    deviceNotificationHandle)
                ' Get the device's capablities.

                MyHid.Capabilities = MyHid.GetDeviceCapabilities(hidHandle)
                ' When registration fails, the read/write handle and stream are not opened, and the
                ' board counts as not found.
                If (success = False) Then
                    myDeviceDetected = False
                    hidHandle.Close()
                    GoTo CloseForm
                End If
                hidUsage = MyHid.GetHidUsage(MyHid.Capabilities)
                GetInputReportBufferSize()
                ' The query-only handle is replaced here by a read/write handle on the same path.
                hidHandle.Close()

                ' Open a handle to the device.
                hidHandle = FileIO.CreateFile(myDevicePathName,
                    CUInt(FileIO.GENERIC_READ Or FileIO.GENERIC_WRITE),
                    FileIO.FileShare.Read Or FileIO.FileShare.Write,
                    IntPtr.Zero,
                    FileIO.OpeningFlags.OPEN_EXISTING, 0, 0)
                If (hidHandle.IsInvalid) Then     'the device is a system mouse or keyboard
                    exclusiveAccess = True        'no need to try again for read/write
                    Log.logMsg(TraceLevel.Always, "HID: FindTheHid device is a system [" & hidUsage & "].")
                    Log.logMsg(TraceLevel.Always, "HID: FindTheHid Applications can access Feature reports only.")
                Else          'the device is not a system mouse or keyboard
                    If (MyHid.Capabilities.InputReportByteLength > 0) Then         'Set the size of the Input report byte array.
                        Array.Resize(buffer, MyHid.Capabilities.InputReportByteLength)
                        ' Open a FileStream for the device handle.
                        fileStreamdevicedata = New System.IO.FileStream(hidHandle, System.IO.FileAccess.ReadWrite, buffer.Length, False)
                    End If

                    If (MyHid.Capabilities.OutputReportByteLength > 0) Then        'Set the size of the Output report byte array.
                        Array.Resize(outputReportBuffer, MyHid.Capabilities.OutputReportByteLength)
                    End If
                    MyHid.FlushQueue(hidHandle)       'Flush any waiting reports in the input buffer. (optional)
                End If
            Else
                Log.logMsg(TraceLevel.Warning, "HID: FCx interface board NOT FOUND.")
CloseForm:
            End If
        Catch ex As Exception
            Log.logMsg(TraceLevel.Error, "SerialHid.FindTheHid exception [" & ex.Message & "].")
        End Try
        Return myDeviceDetected
    End Function

    Private Sub OnFrequencyCollect(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        ' The timer is stopped for the whole poll so Elapsed cannot run again while a send and
        ' read are still pending. Every Exit Sub and every exception below leaves polling stopped.
        tmrContinuousDataCollect.Stop()
        Try
            Array.Resize(comBuffer, MyHid.Capabilities.InputReportByteLength)
            Try
                ' transferInProgress is cleared when a synchronous read ends. While it is set, each
                ' tick skips the exchange but still checks the count of the last buffer.
                If Not transferInProgress Then           'only one send&receive at a time
                    SendOutputReports(StrToByteArray(CMD_ReadData))
                    ' success is a shared field set by SendOutputReports and ReadInputReports, and
                    ' also by the timeout handlers on other threads. It must be read right after
                    ' the call it refers to.
                    If success = True Then
                        comBuffer = ReadInputReports(False)
                        If success = False Then         'handle RX error
                            Log.logMsg(TraceLevel.Error, "HID: collect data ERROR device not connected.")
                            Exit Sub
                        End If

                        ' Index 1 is checked because index 0 holds the report ID.
                        If comBuffer(1) = Asc(":") Then
                            ' it is a matrix
                            bytesNr = ((comBuffer(3) + (comBuffer(4) * 256)) * 2) + 1
                            If comBuffer(bytesNr + 4) = 13 Then
                                ReDim Preserve comBufferRx(bytesNr + 3)
                                ' This copies indices 1 to bytesNr+4 (13 bytes in the example), so
                                ' the report ID is dropped and the CR ends up as the last element
                                ' of comBufferRx. A count too large for the report makes the index
                                ' go out of range, and the inner Catch handles it.
                                Array.Copy(comBuffer, 1, comBufferRx, 0, bytesNr + 4)
                                myThreadCompleteHex(comBufferRx)
                            Else
                                Log.logMsg(TraceLevel.Error, "HID: collect data ERROR CR not found bytes received [" & bytesNr.ToString & "].")
                            End If
                        Else
                            Log.logMsg(TraceLevel.Error, "HID: collect data ERROR ':' not found bytes received [" & bytesNr.ToString & "].")
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                DisplayException(MODULE_NAME, Reflection.MethodBase.GetCurrentMethod.Name, ex)
            End Try
            ' The timer is not restarted until eventNr drops below 1. The message loop is pumped
            ' while waiting.
            Do Until eventNr < 1

                System.Windows.Forms.Application.DoEvents()
            Loop


            ' A count of zero in bytes 3 and 4 ends continuous collection. The timer is only
            ' restarted for a nonzero count.
            If comBuffer(3) = 0 And comBuffer(4) = 0 Then
                Log.logMsg(TraceLevel.Error, "HID: stop collecting data.")
            Else
                tmrContinuousDataCollect.Start()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The record type is the byte after ':'. Only type 1 is passed on as frequency data.
    ''' </summary>
    Private Sub myThreadCompleteHex(ByVal bufferRX() As Byte)
        Select Case bufferRX(1)
            Case 1
                OnProcessingEventDataFrequency(Me, bufferRX)
            Case Else
                Log.logMsg(TraceLevel.Warning, "HID: wrong record type [" & Bytes_To_String2(bufferRX) & "].")

        End Select
    End Sub

    ''' <summary>
    ''' Handlers whose target needs a thread switch, such as a form, are queued with BeginInvoke,
    ''' which does not wait. All others run on the calling thread, which for timer events is a pool
    ''' thread.
    ''' </summary>
    Public Shared Sub Raise(ByVal [event] As [Delegate], ByVal data() As Object)
        If [event] Is Nothing Then Return
        For Each handler As [Delegate] In [event].GetInvocationList()
            Dim synch As System.ComponentModel.ISynchronizeInvoke = TryCast(handler.Target, System.ComponentModel.ISynchronizeInvoke)
            If synch IsNot Nothing AndAlso synch.InvokeRequired Then
                synch.BeginInvoke(handler, data)
            Else
                handler.DynamicInvoke(data)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This runs on a pool thread while the read may still be blocked. Its send overwrites the
    ''' shared success field.
    ''' </summary>
    Private Sub OnReadTimeout(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        tmrReadTimeout.Stop()
        success = SendOutputReports(StrToByteArray(CMD_SYNC))
        Log.logMsg(TraceLevel.Error, "SerialHID.OnReadTimeout CMD_SYNC sent")
    End Sub

    ''' <summary>
    ''' Closes, searches for and reopens the board. On success it marks the link online and sends
    ''' the sync command. Otherwise it reports the connection as lost.
    ''' </summary>
    Private Sub OnWriteTimeout(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs)
        tmrWriteTimeout.Stop()
        comCloseCommunications()
        Log.logMsg(TraceLevel.Error, "SerialHID.OnWriteTimeout CloseCommunications")
        success = comFindTheHid()
        Log.logMsg(TraceLevel.Error, "SerialHID.OnWriteTimeout FindTheHid [" & success.ToString & "].")
        If success Then
            mainForm.BeginInvoke(Sub() mainForm.setOnLineLed(-1))
            connectForm.status = onLineStatus.onLine
            Log.logMsg(TraceLevel.Error, "SerialHID.OnWriteTimeout set on line")
            SendOutputReports(StrToByteArray(CMD_SYNC))
            Log.logMsg(TraceLevel.Error, "SerialHID.OnWriteTimeout CMD_SYNC sent")
        Else
            OnProcessingConnectionLost(Me, "HID OnWriteTimeout")
            Log.logMsg(TraceLevel.Error, "SerialHID.OnWriteTimeout connectionLost event issued")
        End If
    End Sub

    ''' <summary>
    ''' Serial line settings have no meaning for HID and are ignored.
    ''' </summary>
    Public Overrides WriteOnly Property BaudRate As String
        Set(value As String)
        End Set
    End Property

    Public Overrides WriteOnly Property DataBits As String
        Set(value As String)
        End Set
    End Property

    Public Overrides WriteOnly Property Parity As String
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' Always reports "HID". Assigned values are ignored.
    ''' </summary>
    Public Overrides Property PortName As String
        Get
            Return "HID"
        End Get
        Set(value As String)
        End Set
    End Property

    Public Overrides Sub ProcessingConnectionLost(sender As Object, status As String)
    End Sub

    Public Overrides Sub SetPortNameValues(obj As ArrayList)
    End Sub

    Public Overrides WriteOnly Property NewLine As String
        Set(value As String)
        End Set
    End Property

    Public Overrides WriteOnly Property StopBits As String
        Set(value As String)
        End Set
    End Property

End Class
