Imports System.Reflection

''' <summary>
''' SetUp, opened from the main window's menu, on the stand-in board.
''' </summary>
Public Class SetUpTests

    ''' <summary>
    ''' Opens SetUp as the menu does and does act in it once its tabs show; act ends the dialog.
    ''' </summary>
    Private Shared Sub InSetUp(ByVal main As frmMain, ByVal act As Action(Of frmSetUp))
        ' frmSetUp's default instance is the one the menu opens, so the handler below and act see
        ' the dialog on screen.
        Dim setUp As frmSetUp = Global.FCx.My.Forms.frmSetUp
        ' The handler is registered before the menu click, because the click opens the dialog and
        ' act must run while it is open; act waits for the tab control to show, so the dialog's
        ' controls are in place.
        [When](Function() setUp.Visible AndAlso setUp.tcSetUp.Visible,
               Sub()
                   Try
                       act(setUp)
                   Finally
                       ' When act fails before closing the dialog, it is closed here so no dialog
                       ' is left open after a failure.
                       If Not setUp.IsDisposed AndAlso setUp.Visible Then setUp.Close()
                   End Try
               End Sub)
        main.tsmSetUp.PerformClick()
    End Sub

    Private Shared Function Row(ByVal grid As DataGridView, ByVal index As Integer) As String
        ' Cell 0 is the read button column, so only the data cells are joined, each by its
        ' formatted value: 14250 kHz reads as "14,250".
        Return String.Join("|", grid.Rows(index).Cells.Cast(Of DataGridViewCell)().Skip(1).Select(Function(c) CStr(c.FormattedValue)))
    End Function

    Private Shared Sub ClickReadButton(ByVal grid As DataGridView, ByVal rowIndex As Integer)
        ' CellClick is raised through the protected OnCellClick for column 0 of the row, the same
        ' path as a mouse click on that cell.
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellEventArgs(0, rowIndex)})
    End Sub

    ''' <summary>
    ''' Types text into a cell, as a user does, and ends the edit as Return does.
    ''' </summary>
    Private Shared Function Typed(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String) As String
        grid.CurrentCell = grid(column, 0)
        ' BeginEdit(True) selects the cell's text; the editing control's text is then replaced and
        ' EndEdit commits it, so the grid's parsing and the program's cell rules run as after
        ' typing. The stored value is returned for comparison.
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.EndEdit()
        Return CStr(grid(column, 0).Value)
    End Function

    <Fact>
    Public Sub Open_OnLineReadsTheBoard_OffLineDisablesItsControls()
        ' The first run has no board arguments and expects SetUp off line: both update buttons and
        ' tbVoltAdjust are disabled and the signal table stays empty.
        WithProgram(Nothing, Sub(main)
                                 InSetUp(main, Sub(s)
                                                   Assert.False(s.btnUpdateLCD_1.Enabled OrElse s.btnUpdateLCD_2.Enabled OrElse s.tbVoltAdjust.Enabled)
                                                   Assert.Equal(0, s.DataGridView1.Rows.Count)
                                                   s.btnExit.PerformClick()
                                               End Sub)
                             End Sub)
        WithProgram({"FC5"}, Sub(main)
                                 InSetUp(main, Sub(s)
                                                   Assert.True(s.btnUpdateLCD_1.Enabled AndAlso s.btnUpdateLCD_2.Enabled AndAlso s.tbVoltAdjust.Enabled)
                                                   ' The FC5's signal table has 16 slots of 16 zero
                                                   ' bytes, read as 16 rows, the last all zeros; its
                                                   ' autorange block holds 100000, 55000000 and
                                                   ' 50000000, and the middle value shows in kHz as
                                                   ' 55000 in nudHFMax.
                                                   Assert.Equal(16, s.DataGridView1.Rows.Count)
                                                   Assert.Equal("0|0.00| |0.000000|0.0000", Row(s.DataGridView1, 15))
                                                   Assert.Equal(55000D, s.nudHFMax.Value)
                                                   s.btnExit.PerformClick()
                                               End Sub)
                             End Sub)
    End Sub

    <Fact>
    Public Sub UpdateCounter_WritesGateAndOffsets_AndTheMainWindowShowsTheOffset()
        WithProgram({"HF"}, Sub(main)
                                InSetUp(main, Sub(s)
                                                  s.tcSetUp.SelectedTab = s.tbpFrequencyCounter
                                                  s.nudTmrAdj1.Value = 3
                                                  s.nudTmrAdj2.Value = -20
                                                  s.nudFreqOffsetA.Value = 1500
                                                  s.nudFreqOffsetB.Value = -250
                                                  ' btnUpdateLCD_1 writes the gate adjustments and
                                                  ' both offsets; the board stores them (:31, :33) and
                                                  ' returns them on :30 and :32, which the reopened
                                                  ' dialog reads back.
                                                  s.btnUpdateLCD_1.PerformClick()
                                                  s.btnExit.PerformClick()
                                              End Sub)
                                Assert.True(WaitFor(Function() main.gbChannel.Text = " [HF] [Offset 1,500] "))
                                InSetUp(main, Sub(s)
                                                  Assert.Equal({3D, -20D, 1500D, -250D}, {s.nudTmrAdj1.Value, s.nudTmrAdj2.Value, s.nudFreqOffsetA.Value, s.nudFreqOffsetB.Value})
                                                  s.tcSetUp.SelectedTab = s.tbpFrequencyCounter
                                                  s.btnFreqOffsetClearA.PerformClick()
                                                  s.btnFreqOffsetClearB.PerformClick()
                                                  s.btnGateTimeClear.PerformClick()
                                                  Assert.Equal({0D, 0D, 0D, 0D}, {s.nudTmrAdj1.Value, s.nudTmrAdj2.Value, s.nudFreqOffsetA.Value, s.nudFreqOffsetB.Value})
                                                  s.btnExit.PerformClick()
                                              End Sub)
                            End Sub)
    End Sub

    <Fact>
    Public Sub GateTime_IsSentWithItsBias_AndDefaultsOnAnFC5()
        WithProgram({"FC5"}, Sub(main)
                                 InSetUp(main, Sub(s)
                                                   s.tcSetUp.SelectedTab = s.tbpFrequencyCounter
                                                   ' The board keeps the gate bytes as adjustment + 5
                                                   ' and fine adjustment + 50, so −5 and 50 are sent as
                                                   ' 0 and 100.
                                                   s.nudTmrAdj1.Value = -5
                                                   s.nudTmrAdj2.Value = 50
                                                   s.btnUpdateLCD_1.PerformClick()
                                                   ' On an FC5 the clear button sets −1 and −20, not
                                                   ' the zeros the HF board gets above, and writes
                                                   ' nothing: the board still holds the values sent
                                                   ' before.
                                                   s.btnGateTimeClear.PerformClick()
                                                   Assert.Equal({-1D, -20D}, {s.nudTmrAdj1.Value, s.nudTmrAdj2.Value})
                                                   s.btnExit.PerformClick()
                                               End Sub)
                                 Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                                 ' Continuous readings are stopped before the direct :30 request,
                                 ' so that request's answer is the one read back.
                                 connect.stopContinuosRxData()
                                 Threading.Thread.Sleep(600)
                                 connect.stopContinuosRxData()
                                 Dim answer() As Byte = CType(connect.sendAndReceiveBuffer(":30" & vbCr, 7), Byte())
                                 ' The answer is ':', the FC5's two counter bytes, then the gate
                                 ' bytes at indexes 3 and 4: −5 + 5 = 0 and 50 + 50 = 100.
                                 Assert.Equal({0, 100}, {answer(3), answer(4)})
                             End Sub)
    End Sub

    <Fact>
    Public Sub SignalTable_ReadUpdateAndReadBack()
        WithProgram({"FC5", "14250000", "-12.37", "900"},
                    Sub(main)
                        InSetUp(main, Sub(s)
                                          Dim grid As DataGridView = s.DataGridView1
                                          s.tcSetUp.SelectedTab = s.tbpVoltAdj
                                          ' The default table puts 500 kHz at −1.82 in row 3; Read
                                          ' replaces it with the board's reading, 14,250,000 Hz
                                          ' shown as 14,250 kHz, and marks the row read.
                                          s.btnVoltDefault.PerformClick()
                                          Assert.Equal("500|-1.82|default|0.000000|0.0000", Row(grid, 3))
                                          ClickReadButton(grid, 3)
                                          Assert.Equal("14,250|-7.98|read|0.000000|0.0000", Row(grid, 3))
                                          s.btnVoltClear.PerformClick()
                                          Assert.Equal("14,250|0.00|clear|0.000000|0.0000", Row(grid, 3))
                                          s.btnVoltDefault.PerformClick()
                                          ClickReadButton(grid, 3)
                                          ' After the write the read row comes back at index 7,
                                          ' after 10,000 kHz, with a blank status. Its last two
                                          ' columns fit the line from the row before: (−7.98 −
                                          ' 0.53) / (14250 − 10000) = −0.002002 and 0.53 +
                                          ' 0.0020024 × 10000 = 20.5535.
                                          s.btnUpdateLCD_2.PerformClick()
                                          Assert.Equal("10,000|0.53| |-0.000038|0.9100", Row(grid, 6))
                                          Assert.Equal("14,250|-7.98| |-0.002002|20.5535", Row(grid, 7))
                                          s.btnExit.PerformClick()
                                      End Sub)
                    End Sub)
    End Sub

    <Fact>
    Public Sub SignalTable_Rules_ClampsAndEqualFrequencies()
        WithProgram({"FC5", "1000", "0", "1000"},
                    Sub(main)
                        InSetUp(main, Sub(s)
                                          Dim grid As DataGridView = s.DataGridView1
                                          s.tcSetUp.SelectedTab = s.tbpVoltAdj
                                          s.btnVoltDefault.PerformClick()
                                          ClickReadButton(grid, 0)
                                          Assert.Equal("1|-10.00|read|0.000000|0.0000", Row(grid, 0))
                                          ' The level column keeps at most 80, rounds to two
                                          ' decimals and turns text that is not a number into 0.
                                          Assert.Equal("80", Typed(grid, 2, "95.456"))
                                          Assert.Equal("-12.35", Typed(grid, 2, "-12.345"))
                                          Assert.Equal("0", Typed(grid, 2, "abc"))
                                          ' The frequency column drops the sign and the fraction:
                                          ' −123.7 and −123 both become 123.
                                          Assert.Equal("123", Typed(grid, 1, "-123.7"))
                                          Assert.Equal("123", Typed(grid, 1, "-123"))
                                          ClickReadButton(grid, 0)
                                          Assert.Equal("0", Typed(grid, 1, ""))
                                          grid(1, 0).Value = 100
                                          grid(2, 0).Value = -4.16
                                          s.btnUpdateLCD_2.PerformClick()
                                          ' The last two columns are the slope and intercept of
                                          ' the line from the row before: row 0 gets slope 0 and
                                          ' its own level, a row with the same frequency as the
                                          ' one before gets 0 and 0, and row 2 gives (−3.28 +
                                          ' 4.16) / (250 − 100) = 0.005867 and −4.16 − 0.005867 ×
                                          ' 100 = −4.7467.
                                          Assert.Equal("100|-4.16| |0.000000|-4.1600", Row(grid, 0))
                                          Assert.Equal("100|-4.16| |0.000000|0.0000", Row(grid, 1))
                                          Assert.Equal("250|-3.28| |0.005867|-4.7467", Row(grid, 2))
                                          s.btnExit.PerformClick()
                                      End Sub)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Appearance_SaveStoresFontsAndColours_AndTheRestartedProgramShowsThem()
        WithProgram(Nothing, Sub(main)
                                 InSetUp(main, Sub(s)
                                                   s.tcSetUp.SelectedTab = s.tbpAppearance
                                                   ' Fonts and colours are set straight on the tab's
                                                   ' sample labels; Save stores them and ends with a
                                                   ' restart.
                                                   s.lblFontFreq.Font = New Font("DejaVu Sans", 30, FontStyle.Bold)
                                                   s.lblFontFreq.ForeColor = Color.Red
                                                   s.lblChannel.Font = New Font("DejaVu Sans", 12, FontStyle.Italic)
                                                   s.lblChannel.ForeColor = Color.Blue
                                                   s.lblFontFreq.BackColor = Color.Yellow
                                                   s.lblFontVolt.BackColor = Color.Yellow
                                                   s.btnSave.PerformClick()
                                               End Sub)
                             End Sub)
        ' After the restart the program is started again on the UI thread and must show the stored
        ' fonts and colours.
        Assert.True(Restarted)
        OnUiThread(Sub()
                       Dim main As frmMain = StartProgram()
                       Assert.Equal({"DejaVu Sans", "30", "Bold", "60"}, {main.lblFrequency.Font.Name, CStr(main.lblFrequency.Font.Size), main.lblFrequency.Font.Style.ToString(), CStr(main.lblFrequency.Height)})
                       Assert.Equal({Color.Red.ToArgb(), Color.Yellow.ToArgb(), Color.Yellow.ToArgb()}, {main.lblFrequency.ForeColor.ToArgb(), main.lblFrequency.BackColor.ToArgb(), main.gbChannel.BackColor.ToArgb()})
                       Assert.Equal({"12", "Italic", CStr(Color.Blue.ToArgb())}, {CStr(main.gbChannel.Font.Size), main.gbChannel.Font.Style.ToString(), CStr(main.gbChannel.ForeColor.ToArgb())})
                   End Sub)
    End Sub

    <Fact>
    Public Sub DebugTab_SaveStoresItsValues_AndDefaultWipesAllSettings()
        Dim logFolder As String = Nothing
        OnUiThread(Sub()
                       logFolder = FreshSettings()
                       registryWrite("Main", "Debug", True)
                       InSetUp(StartProgram(), Sub(s)
                                                   s.tcSetUp.SelectedTab = s.tbpDebug
                                                   s.nudDataCollect.Value = 250
                                                   s.chbAutoConnect.Checked = False
                                                   s.cbEnableLog.Checked = True
                                                   s.txtLogPath.Text = logFolder & "/"
                                                   s.btnSave.PerformClick()
                                               End Sub)
                   End Sub)
        Assert.True(Restarted)
        ' Each stored value differs from the default given to registryRead, so no read can pass on
        ' a default: 250 against 0, False against True, True against False, and the path against
        ' empty.
        Assert.Equal({"250", "False", "True", logFolder & "/"}, {CStr(registryRead("UsbPort", "DataCollect", 0)), CStr(registryRead("UsbPort", "AutoConnect", True)), CStr(registryRead("Main", "EnableDebugLog", False)), CStr(registryRead("Main", "DebugLogPath", ""))})
        OnUiThread(Sub()
                       InSetUp(StartProgram(), Sub(s)
                                                   s.tcSetUp.SelectedTab = s.tbpDebug
                                                   ' Default asks for confirmation, removes the
                                                   ' settings and restarts; registryRead gives its
                                                   ' default Nothing only when the value or section is
                                                   ' gone.
                                                   s.btnDefault.PerformClick()
                                               End Sub)
                   End Sub)
        Assert.True(Restarted)
        Assert.Contains("Default values will be restored and application restarted." & vbCr & "Please confirm.", Boxes)
        Assert.Null(registryRead("Main", "Debug", Nothing))
        Assert.Null(registryRead("UsbPort", "DataCollect", Nothing))
    End Sub

    <Fact>
    Public Sub SetUpWithCtrl_TurnsDebugModeOn_AndExitSavesNothing()
        WithProgram(Nothing, Sub(main)
                                 registryWrite("Main", "EnableDebugLog", True)
                                 ' xdotool holds Ctrl down on the window titled Frequency Counter,
                                 ' and the wait makes sure Control.ModifierKeys sees it before the
                                 ' menu is used.
                                 Process.Start("xdotool", "search --name ""Frequency Counter"" windowfocus --sync keydown ctrl").WaitForExit()
                                 Try
                                     Assert.True(WaitFor(Function() Control.ModifierKeys = Keys.Control, 5000))
                                     InSetUp(main, Sub(s)
                                                       ' Ctrl is released once SetUp is open, and again in
                                                       ' Finally so a failure does not leave it held.
                                                       Process.Start("xdotool", "keyup ctrl").WaitForExit()
                                                       s.tcSetUp.SelectedTab = s.tbpDebug
                                                       s.nudDataCollect.Value = 300
                                                       s.btnExit.PerformClick()
                                                   End Sub)
                                 Finally
                                     Process.Start("xdotool", "keyup ctrl").WaitForExit()
                                 End Try
                                 ' Opening SetUp with Ctrl switched debug mode on, stored it and
                                 ' showed frmLog, while Exit left the changed DataCollect
                                 ' unwritten.
                                 Assert.True(Log.flagDebug)
                                 Assert.True(CBool(registryRead("Main", "Debug", False)))
                                 Assert.True(Global.FCx.My.Forms.frmLog.Visible)
                                 Assert.Null(registryRead("UsbPort", "DataCollect", Nothing))
                             End Sub)
    End Sub

End Class
