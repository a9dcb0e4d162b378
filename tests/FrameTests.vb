Imports System.Reflection

''' <summary>
''' The rules under the live display: the frame checks of SerialHID's data collection, and
''' frmMain.updateFrequency's branches.
''' </summary>
Public Class FrameTests

    ''' <summary>
    ''' A :12 answer: ':', record type, count 7, frequency, signal x 1000, mode, volt type, two
    ''' spare bytes, ADC sample, CR.
    ''' </summary>
    Private Shared Function Frame(ByVal frequency As Integer, ByVal signal As Integer, ByVal mode As Byte, ByVal volt As Byte, Optional ByVal recordType As Byte = 1, Optional ByVal cr As Byte = 13) As Byte()
        ' Field order matches the board's :12 answer: frequency and signal as four bytes each in
        ' the machine's byte order, starting at offsets 4 and 8, then mode, volt type and a zero
        ' ADC sample; 19 bytes in all.
        Return New Byte() {Asc(":"), recordType, 7, 0}.Concat(BitConverter.GetBytes(frequency)).Concat(BitConverter.GetBytes(signal)) _
            .Concat(New Byte() {mode, volt, 0, 0, 0, 0, cr}).ToArray()
    End Function

    <Fact>
    Public Sub DataCollection_PassesOnlyWholeFrequencyRecords()
        Dim folder As String = FreshSettings()
        Dim peer As String = IO.Path.Combine(folder, "peer")
        ' socat links two ptys: one in the HID device folder, named 04d8-fe03 so that
        ' HidD_GetAttributes reads a vendor and product id from it, and peer, through which this
        ' code plays the board.
        Dim device As Process = Process.Start(New ProcessStartInfo("socat", "PTY,link=" & IO.Path.Combine(HidDeviceManagement.DeviceFolder, "04d8-fe03") & ",rawer PTY,link=" & peer & ",rawer") With {.UseShellExecute = False})
        Try
            OnUiThread(Sub()
                           Assert.True(WaitFor(Function() IO.File.Exists(peer)))
                           Log.flagDebug = True
                           debugLogFileName = IO.Path.Combine(folder, DEBUG_LOG_FILENAME)
                           ' Buffer size 1 sends each write straight to the pty, as FileIO's
                           ' streams do.
                           Dim board As New IO.FileStream(peer, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
                           Dim hid As New SerialHID()
                           Dim passed As New List(Of Integer)
                           ' Offset 4 is where the frequency starts in a frame, so passed lists
                           ' the frequencies that got through.
                           AddHandler hid.ThreadDataFrequency, Sub(s, data) passed.Add(BitConverter.ToInt32(data, 4))
                           Assert.True(hid.comFindTheHid())
                           hid.comStartContinuosRxData(20)
                           ' The first frame has record type 2 and the second lacks its CR; only
                           ' the third, frequency 3, is whole.
                           For Each answer In {Frame(1, 0, 0, 0, recordType:=2), Frame(2, 0, 0, 0, cr:=0), Frame(3, 0, 0, 0)}
                               Dim request(64) As Byte
                               Dim count As Integer = 0
                               ' A pty read can return part of a report, so reading goes on until
                               ' all 65 bytes are in.
                               Do While count < 65
                                   count += board.Read(request, count, 65 - count)
                               Loop
                               Assert.Equal(":12" & vbCr, Text.Encoding.ASCII.GetString(request, 1, 4))
                               Dim reply(64) As Byte
                               ' Byte 0 stays the report ID and the answer starts at byte 1, as
                               ' the board writes it.
                               answer.CopyTo(reply, 1)
                               board.Write(reply, 0, 65)
                           Next
                           Assert.True(WaitFor(Function() passed.Count > 0, 3000))
                           hid.comStopContinuosRxData()
                           hid.comCloseCommunications()
                           board.Close()
                           Assert.Equal({3}, passed)
                           Dim written As String = IO.File.ReadAllText(debugLogFileName)
                           Assert.Contains("HID: wrong record type", written)
                           Assert.Contains("HID: collect data ERROR CR not found", written)
                       End Sub)
        Finally
            Process.Start("kill", device.Id.ToString()).WaitForExit()
            device.WaitForExit(5000)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateFrequency_FollowsTheChannelAndTheVoltType()
        OnUiThread(Sub()
                       Dim main As New frmMain()
                       Dim update As MethodInfo = GetType(frmMain).GetMethod("updateFrequency", BindingFlags.Instance Or BindingFlags.NonPublic)
                       Dim show = Function(frame As Byte()) As String
                                      ' updateFrequency is private and takes a sender and the
                                      ' frame, so it is called by reflection with the form itself
                                      ' as sender.
                                      update.Invoke(main, {main, frame})
                                      Return main.gbChannel.Text & "|" & main.lblFrequency.Text & "|" & main.lblVin.Text & "|" & main.lblVoltMode.Text
                                  End Function
                       ' Mode 3 shows HF AUTO, 4 VHF AUTO, 2 VHF and 1 HF; volt type 0 shows dBm
                       ' with one decimal, −3299 giving −3.2 by cutting, while types 2, 3 and 5
                       ' show three decimals.
                       Assert.Equal(" [HF] [AUTO] |7,050,000|-3.2|dBm", show(Frame(7050000, -3299, 3, 0)))
                       Assert.Equal(" [VHF] [AUTO] |145,500,00|0.250|Vpp", show(Frame(145500000, 250, 4, 2)))
                       Assert.Equal(" [VHF] |0|1.000|Vrms", show(Frame(0, 1000, 2, 3)))
                       Assert.Equal(" [HF] |10|0.123|AD8307", show(Frame(10, 123, 1, 5)))
                       ' With volt type 4 the bar follows the signal's whole part: 512000 gives
                       ' 512, and −5000 leaves it at 0.
                       show(Frame(10, -5000, 1, 4))
                       Assert.Equal(0, main.barVin.Value)
                       show(Frame(10, 512000, 1, 4))
                       Assert.Equal(512, main.barVin.Value)
                       main.Dispose()
                   End Sub)
    End Sub

End Class
