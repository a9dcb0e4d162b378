Imports System.Reflection

''' <summary>
''' The main window's jobs on the stand-in board.
''' </summary>
Public Class BoardTests

    <Fact>
    Public Sub Connect_NamesTheBoard_AndPutsTheMainWindowOnLine()
        ' The FC5 board answers :99 with ':', two counter bytes, "99 ID FC5" padded to ten
        ' characters, then "01.01" and CR, which is where the expected version comes from.
        Dim board As Process = StartBoard("FC5")
        Try
            OnUiThread(Sub()
                           FreshSettings()
                           Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                           Dim message As String = Nothing
                           ' The dialog's message is taken at its first change away from "Please
                           ' wait ...", so the assertion below sees what the search reported even
                           ' if the text changes again before StartProgram returns.
                           [When](Function() connect.lblMessage.Text <> "Please wait ...", Sub() message = connect.lblMessage.Text)
                           Dim main As frmMain = StartProgram()
                           Assert.Equal("FC5 interface found.", message)
                           Assert.Equal("01.01", versionFW)
                           Assert.Equal("On Line [FC5]", main.tssOnLine.Text)
                           Assert.Equal("FC5 Frequency Counter", main.Text)
                           Assert.True(main.btnPrescaler.Enabled AndAlso main.btnChangeVolt.Enabled)
                       End Sub)
        Finally
            StopBoard(board)
        End Try
    End Sub

    <Fact>
    Public Sub Retry_FindsABoardPluggedInAfterTheFirstSearch()
        Dim board As Process = Nothing
        Try
            OnUiThread(Sub()
                           FreshSettings()
                           Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                           ' No board exists at the first search, so the dialog ends up showing
                           ' btnContinue; only then is the board started and Retry clicked, and
                           ' the second search finds it.
                           [When](Function() connect.btnContinue.Visible,
                                  Sub()
                                      board = StartBoard("FC4")
                                      CType(connect.Controls("btnRetry"), Button).PerformClick()
                                  End Sub)
                           Dim main As frmMain = Global.FCx.My.Forms.frmMain
                           main.Show()
                           Assert.Equal("FC4 interface found.", connect.lblMessage.Text)
                           Assert.Equal(20, connect.ProgressBar1.Value)
                           Assert.Equal("On Line [FC4]", main.tssOnLine.Text)
                       End Sub)
        Finally
            If board IsNot Nothing Then StopBoard(board)
        End Try
    End Sub

    <Fact>
    Public Sub LiveDisplay_ShowsEachReading()
        ' The board answers :12 with 14,250,000 Hz, signal −12.37 × 1000 = −12370, mode 0 and volt
        ' type 0, shown as channel HF and unit dBm.
        WithProgram({"HF", "14250000", "-12.37", "900"},
                    Sub(main)
                        Dim received() As Byte = Nothing
                        ' received is set from whatever thread raises dataFrequency, so it is
                        ' waited for rather than read at once.
                        AddHandler Global.FCx.My.Forms.frmConnectCounter.dataFrequency, Sub(sender, bufferRX) received = bufferRX
                        Assert.True(WaitFor(Function() main.lblFrequency.Text = "14,250,000"))
                        Assert.True(WaitFor(Function() received IsNot Nothing), "a handler that is not a control got no reading")
                        Assert.Equal(" [HF] ", main.gbChannel.Text)
                        ' −12.37 is expected as −12.3, not −12.4: the dBm value is cut to one
                        ' decimal, not rounded.
                        Assert.Equal("-12.3", main.lblVin.Text)
                        Assert.Equal("dBm", main.lblVoltMode.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub GateAndSignal_SwitchTheBoardsChannelAndUnit()
        WithProgram({"VHF", "145500000", "1.5"},
                    Sub(main)
                        ' Mode starts at 0, shown as HF; the only board command that changes the
                        ' mode is :22, which flips it between 0 and 2, so the prescaler button
                        ' moves the label to VHF.
                        Assert.True(WaitFor(Function() main.gbChannel.Text = " [HF] "))
                        main.btnPrescaler.PerformClick()
                        Assert.True(WaitFor(Function() main.gbChannel.Text = " [VHF] "))
                        Assert.Equal("145,500,00", main.lblFrequency.Text)
                        ' The volt type starts at 0 (dBm) and :23 steps it by one, modulo 6, so
                        ' one click gives type 1, shown as Vpeak with three decimals: 1500 becomes
                        ' 1.500.
                        main.btnChangeVolt.PerformClick()
                        Assert.True(WaitFor(Function() main.lblVoltMode.Text = "Vpeak"))
                        Assert.Equal("1.500", main.lblVin.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ConnectionLost_WhenTheBoardIsGone_TheMainWindowGoesOffLine()
        Dim board As Process = StartBoard("2CH")
        OnUiThread(Sub()
                       FreshSettings()
                       Dim main As frmMain = StartProgram()
                       Assert.Equal("On Line [2CH]", main.tssOnLine.Text)
                       StopBoard(board)
                       ' With the board process gone no answer comes back, so sendAndReceive gives
                       ' an empty string.
                       Assert.Equal("", Global.FCx.My.Forms.frmConnectCounter.sendAndReceive(":99" & vbCr))
                       main.btnPrescaler.PerformClick()
                       Assert.Contains("[0] Connection lost.", Boxes)
                       Assert.Equal("Off Line", main.tssOnLine.Text)
                       Assert.False(main.btnPrescaler.Enabled OrElse main.btnChangeVolt.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Public Sub WriteTimeout_ReopensTheBoard_ForTheProgramsOwnForms()
        WithProgram({"FC4", "14250000"},
                    Sub(main)
                        Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                        Assert.True(WaitFor(Function() main.lblFrequency.Text = "14,250,000"))
                        ' Readings are stopped and the link closed, so receive fails; status is
                        ' put back to 0 so that only the timer's run can bring it to 2.
                        connect.stopContinuosRxData()
                        connect.comm.comCloseCommunications()
                        connect.receive()
                        connect.status = 0
                        ' tmrWriteTimeout is a private shared field of SerialHID, reached by
                        ' reflection; 100 ms makes it fire soon.
                        Dim writeTimeout As Timers.Timer = GetType(SerialHID).GetField("tmrWriteTimeout", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
                        writeTimeout.Interval = 100
                        writeTimeout.Start()
                        ' A System.Timers.Timer raises Elapsed on a pool thread, whose My.Forms
                        ' instances differ from the UI thread's, so the wait checks connect, the
                        ' instance the program's windows use.
                        Assert.True(WaitFor(Function() connect.status = 2), "the status was set on another thread's form")
                        ' The interval goes back to 20 s so the timer does not fire again during
                        ' the rest of the check, and the label is cleared so the next wait needs a
                        ' fresh reading.
                        writeTimeout.Interval = 20000
                        main.lblFrequency.Text = ""
                        connect.startContinuosRxData(500)
                        Assert.True(WaitFor(Function() main.lblFrequency.Text = "14,250,000"), "no reading after a failed read")
                    End Sub)
    End Sub

    <Fact>
    Public Sub DeviceChangeNotice_WhileOffLine_ConnectsOnceTheBoardIsBack()
        Dim board As Process = Nothing
        Try
            OnUiThread(Sub()
                           FreshSettings()
                           Dim main As frmMain = StartProgram()
                           Assert.Equal("Off Line", main.tssOnLine.Text)
                           board = StartBoard("FC4", "14250000")
                           ' This platform sends no device notices, so one is built by hand and
                           ' handed straight to the window's WndProc by reflection; the
                           ' reconnection must happen within that call, since the next line checks
                           ' the status without waiting.
                           Dim notice() As Object = {Message.Create(main.Handle, 537, New IntPtr(&H7), IntPtr.Zero)}
                           GetType(frmMain).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, notice)
                           Assert.Equal("On Line [FC4]", main.tssOnLine.Text)
                           Assert.True(main.btnPrescaler.Enabled AndAlso main.btnChangeVolt.Enabled)
                           Assert.True(WaitFor(Function() main.lblFrequency.Text = "14,250,000"), "no reading after the reconnection")
                       End Sub)
        Finally
            If board IsNot Nothing Then StopBoard(board)
        End Try
    End Sub

    <Fact>
    Public Sub BoardId_NamesEachBoardTypeAndReadsItsVersion()
        OnUiThread(Sub()
                       Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                       ' Each entry is the name, the expected boardDesc and the characters before
                       ' 99: FC4 and FC5 ids carry two characters there, as the board's answers
                       ' carry two counter bytes after ':'.
                       For Each board In {({"FC3", "HF", ""}), ({"FC3_VHF", "VHF", ""}), ({"FC3_2CH", "2CH", ""}), ({"FC4", "FC4", "00"}), ({"FC5", "FC5", "00"})}
                           Assert.True(connect.testFCxID(":" & board(2) & "99 ID " & board(0).PadRight(10) & " 02.07"))
                           Assert.Equal(board(1), connect.boardDesc)
                           Assert.Equal("02.07", versionFW)
                       Next
                       Assert.False(connect.testFCxID(":99 ID FC9        01.01"))
                       Assert.Equal(0, connect.status)
                   End Sub)
    End Sub

End Class
