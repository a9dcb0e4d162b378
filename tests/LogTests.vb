''' <summary>
''' Checks Log.logMsg in both modes. With the Debug and EnableDebugLog settings on, the started
''' program shows frmLog, and a logged line reaches both its list and the debug log file, each line
''' carrying its level number, here " 0: ". In normal mode a TraceLevel.Info line, which is
''' MessageType.Normal, is dropped, while an Error line is written with the code 4. There the debug
''' flag and the file path are set directly and no program is started.
''' </summary>
Public Class LogTests

    <Fact>
    Public Sub DebugMode_SendsEachLoggedLineToTheLogFileAndTheLogWindow()
        Dim board As Process = StartBoard("HF")
        Try
            OnUiThread(Sub()
                           Dim folder As String = FreshSettings()
                           registryWrite("Main", "Debug", True)
                           registryWrite("Main", "EnableDebugLog", True)
                           StartProgram()
                           Dim window As frmLog = Global.FCx.My.Forms.frmLog
                           Assert.True(window.Visible)
                           Assert.Equal("Port in use: HID", window.lblPort.Text)
                           Log.logMsg(0, "a line from the test")
                           Assert.True(WaitFor(Function() window.lstLog.Items.Cast(Of String)().Any(Function(l) l.EndsWith(" 0: a line from the test"))))
                           Assert.Contains(" 0: a line from the test", IO.File.ReadAllText(IO.Path.Combine(folder, DEBUG_LOG_FILENAME)))
                       End Sub)
        Finally
            StopBoard(board)
        End Try
    End Sub

    <Fact>
    Public Sub NormalMode_WritesOnlyErrors()
        Dim folder As String = FreshSettings()
        debugLogFileName = IO.Path.Combine(folder, DEBUG_LOG_FILENAME)
        Log.flagDebug = False
        Log.logMsg(Global.FCx.TraceLevel.Info, "an info line")
        Log.logMsg(Global.FCx.TraceLevel.Error, "an error line")
        Dim written As String = IO.File.ReadAllText(debugLogFileName)
        Assert.DoesNotContain("an info line", written)
        Assert.Contains(" 4: an error line", written)
    End Sub

End Class
