''' <summary>
''' Drives the program's forms on a test UI thread through Ui's helpers, covering three cases: start
''' with no board answering, the About box, and File Exit. [When] registers a timer action that runs
''' inside a modal dialog's message loop once its condition holds. The action therefore has to be
''' queued before the call that opens the dialog, because that call blocks. Values are captured
''' inside the action and asserted after the blocking call returns.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub NoBoard_OffersRetryContinueExit_AndContinueLeavesTheMainWindowOffLine()
        OnUiThread(Sub()
                       FreshSettings()
                       Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
                       Dim message As String = Nothing
                       Dim buttons() As Boolean = Nothing
                       ' Showing frmMain at 47 brings up the connect dialog, so this must be
                       ' queued first; Continue then lets Show return.
                       [When](Function() connect.btnContinue.Visible,
                              Sub()
                                  message = connect.lblMessage.Text
                                  ' Reads visibility in Retry, Continue, Exit order, one Boolean
                                  ' per button.
                                  buttons = {"btnRetry", "btnContinue", "btnExit"}.Select(Function(n) connect.Controls(n).Visible).ToArray()
                                  connect.btnContinue.PerformClick()
                              End Sub)
                       Dim main As frmMain = Global.FCx.My.Forms.frmMain
                       main.Show()
                       Assert.Equal("FCx interface not found.", message)
                       Assert.Equal({True, True, True}, buttons)
                       Assert.Equal("Off Line", main.tssOnLine.Text)
                       Assert.False(main.btnPrescaler.Enabled)
                       Assert.False(main.btnChangeVolt.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Public Sub HelpAbout_ShowsTheTitleAndVersion()
        OnUiThread(Sub()
                       FreshSettings()
                       Dim main As frmMain = StartProgram()
                       Dim about As frmAbout = Global.FCx.My.Forms.frmAbout
                       Dim shown As String = Nothing
                       [When](Function() about.Visible, Sub()
                                                           shown = about.lblTitle.Text & " " & about.lblVersion.Text
                                                           about.btnOK.PerformClick()
                                                       End Sub)
                       ' The click opens About modally and only returns after the queued action
                       ' presses OK.
                       main.tsmAbout.PerformClick()
                       Assert.Equal("FCx Version 01.01", shown)
                   End Sub)
    End Sub

    <Fact>
    Public Sub FileExit_StoresTheWindowPlace_ThatTheNextStartUses()
        OnUiThread(Sub()
                       FreshSettings()
                       Dim main As frmMain = StartProgram()
                       main.Location = New Point(40, 50)
                       main.Size = New Size(620, 310)
                       main.tsmExit.PerformClick()
                       Assert.True(main.IsDisposed)
                   End Sub)
        ' This second thread skips FreshSettings, so the place stored by tsmExit survives and the
        ' next start reads it.
        OnUiThread(Sub()
                       Dim main As frmMain = StartProgram()
                       Assert.Equal(New Point(40, 50), main.Location)
                       Assert.Equal(New Size(620, 310), main.Size)
                   End Sub)
    End Sub

End Class
