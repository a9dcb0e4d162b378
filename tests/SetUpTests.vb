Imports System.Reflection

''' <summary>
''' SetUp, opened from the main window's menu, on the stand-in board.
''' </summary>
Public Class SetUpTests

    ''' <summary>
    ''' Opens SetUp as the menu does and does act in it once its tabs show; act ends the dialog.
    ''' </summary>
    Private Shared Sub InSetUp(ByVal main As frmMain, ByVal act As Action(Of frmSetUp))
        Dim setUp As frmSetUp = Global.FCx.My.Forms.frmSetUp
        [When](Function() setUp.Visible AndAlso setUp.tcSetUp.Visible,
               Sub()
                   Try
                       act(setUp)
                   Finally
                       If Not setUp.IsDisposed AndAlso setUp.Visible Then setUp.Close()
                   End Try
               End Sub)
        main.tsmSetUp.PerformClick()
    End Sub

    ''' <summary>
    ''' Runs test on a started program, with the board of the given arguments, if any.
    ''' </summary>
    Private Shared Sub WithProgram(ByVal boardArgs() As String, ByVal test As Action(Of frmMain))
        Dim board As Process = If(boardArgs Is Nothing, Nothing, StartBoard(boardArgs))
        Try
            OnUiThread(Sub()
                           FreshSettings()
                           test(StartProgram())
                       End Sub)
        Finally
            If board IsNot Nothing Then StopBoard(board)
        End Try
    End Sub

    Private Shared Function Row(ByVal grid As DataGridView, ByVal index As Integer) As String
        Return String.Join("|", grid.Rows(index).Cells.Cast(Of DataGridViewCell)().Skip(1).Select(Function(c) CStr(c.FormattedValue)))
    End Function

    Private Shared Sub ClickReadButton(ByVal grid As DataGridView, ByVal rowIndex As Integer)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellEventArgs(0, rowIndex)})
    End Sub

    ''' <summary>
    ''' Types text into a cell, as a user does, and leaves it.
    ''' </summary>
    Private Shared Function Typed(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String) As String
        grid.CurrentCell = grid(column, 0)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.CurrentCell = grid(column, 1)
        Return CStr(grid(column, 0).Value)
    End Function

    <Fact>
    Public Sub Open_OnLineReadsTheBoard_OffLineDisablesItsControls()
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
                                                   Assert.Equal(16, s.DataGridView1.Rows.Count)
                                                   Assert.Equal("0|0.00| |0.000000|0.0000", Row(s.DataGridView1, 15))
                                                   Assert.Equal(55000D, s.nudHFMax.Value)
                                                   s.btnExit.PerformClick()
                                               End Sub)
                             End Sub)
    End Sub

    <Fact>
    Public Sub UpdateCounter_WritesGateAndOffsets_AndTheMainWindowShowsTheOffset()
        WithProgram({"FC5"}, Sub(main)
                                 InSetUp(main, Sub(s)
                                                   s.tcSetUp.SelectedTab = s.tbpFrequencyCounter
                                                   s.nudTmrAdj1.Value = 3
                                                   s.nudTmrAdj2.Value = -20
                                                   s.nudFreqOffsetA.Value = 1500
                                                   s.nudFreqOffsetB.Value = -250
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
                                                   Assert.Equal({-1D, -20D, 0D, 0D}, {s.nudTmrAdj1.Value, s.nudTmrAdj2.Value, s.nudFreqOffsetA.Value, s.nudFreqOffsetB.Value})
                                                   s.btnExit.PerformClick()
                                               End Sub)
                             End Sub)
    End Sub

    <Fact>
    Public Sub GateTime_IsSentWithItsBias()
        WithProgram({"FC4"}, Sub(main)
                                 InSetUp(main, Sub(s)
                                                   s.tcSetUp.SelectedTab = s.tbpFrequencyCounter
                                                   s.nudTmrAdj1.Value = -5
                                                   s.nudTmrAdj2.Value = 50
                                                   s.btnUpdateLCD_1.PerformClick()
                                                   s.btnExit.PerformClick()
                                               End Sub)
                                 Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                                 connect.stopContinuosRxData()
                                 Threading.Thread.Sleep(600)
                                 connect.stopContinuosRxData()
                                 Dim answer() As Byte = CType(connect.sendAndReceiveBuffer(":30" & vbCr, 7), Byte())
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
                                          s.btnVoltDefault.PerformClick()
                                          Assert.Equal("500|-1.82|default|0.000000|0.0000", Row(grid, 3))
                                          ClickReadButton(grid, 3)
                                          Assert.Equal("14,250|-7.98|read|0.000000|0.0000", Row(grid, 3))
                                          s.btnVoltClear.PerformClick()
                                          Assert.Equal("14,250|0.00|clear|0.000000|0.0000", Row(grid, 3))
                                          s.btnVoltDefault.PerformClick()
                                          ClickReadButton(grid, 3)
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
                                          Assert.Equal("80", Typed(grid, 2, "95.456"))
                                          Assert.Equal("-12.35", Typed(grid, 2, "-12.345"))
                                          Assert.Equal("0", Typed(grid, 2, "abc"))
                                          Assert.Equal("123", Typed(grid, 1, "-123"))
                                          grid(1, 0).Value = 100
                                          grid(2, 0).Value = -4.16
                                          s.btnUpdateLCD_2.PerformClick()
                                          Assert.Equal("100|-4.16| |0.000000|-4.1600", Row(grid, 0))
                                          Assert.Equal("100|-4.16| |0.000000|0.0000", Row(grid, 1))
                                          Assert.Equal("250|-3.28| |0.005867|-4.7467", Row(grid, 2))
                                          s.btnExit.PerformClick()
                                      End Sub)
                    End Sub)
    End Sub

End Class
