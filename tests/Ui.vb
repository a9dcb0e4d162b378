Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program's own forms, as frmMain joins them, on a UI thread of the test's own, and
''' plays the user: answers message boxes, starts and stops the stand-in board.
''' </summary>
Module Ui

    ''' <summary>
    ''' The texts of the message boxes shown, in order; each is answered OK.
    ''' </summary>
    Public Boxes As New List(Of String)
    ''' <summary>
    ''' Set when the program announced its restart: the test stops there, so that nothing restarts.
    ''' </summary>
    Public Restarted As Boolean

    Public ReadOnly Property RepoRoot() As String
        Get
            Dim folder As String = IO.Path.GetDirectoryName(GetType(Ui).Assembly.Location)
            Do Until IO.Directory.Exists(IO.Path.Combine(folder, "stubs"))
                folder = IO.Path.GetDirectoryName(folder)
            Loop
            Return folder
        End Get
    End Property

    ''' <summary>
    ''' Runs body on a new UI thread, whose default forms are the program's, and rethrows what
    ''' failed there.
    ''' </summary>
    Sub OnUiThread(ByVal body As Action)
        Dim failure As Exception = Nothing
        Boxes.Clear()
        Restarted = False
        Dim ui As New Thread(
            Sub()
                Dim onException As ThreadExceptionEventHandler = Sub(s, e) failure = e.Exception
                AddHandler Application.ThreadException, onException
                Dim answering As New Windows.Forms.Timer With {.Interval = 50}
                AddHandler answering.Tick, AddressOf AnswerBoxes
                answering.Start()
                Try
                    body()
                Catch ex As ThreadAbortException
                    Thread.ResetAbort()
                Catch ex As Exception
                    failure = ex
                Finally
                    answering.Stop()
                    CloseProgram()
                    RemoveHandler Application.ThreadException, onException
                End Try
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(180000), "the UI thread did not end")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub AnswerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso Not f.InvokeRequired).ToList()
            Dim text As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box))
            Boxes.Add(text)
            If text.EndsWith(" now restarts.") Then
                Restarted = True
                Thread.CurrentThread.Abort()
            End If
            box.DialogResult = DialogResult.OK
        Next
    End Sub

    ''' <summary>
    ''' Stops the data collection and the link to the board, and closes every form.
    ''' </summary>
    Private Sub CloseProgram()
        Dim connect As frmConnectCounter = Global.FCx.My.Forms.m_frmConnectCounter
        If connect IsNot Nothing AndAlso connect.comm IsNot Nothing Then
            connect.comm.comStopContinuosRxData()
            Thread.Sleep(700)
            connect.comm.comStopContinuosRxData()
            connect.comm.comCloseCommunications()
        End If
        Log.flagDebug = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
            f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Does action in this thread's message loop, a modal one included, once ready holds.
    ''' </summary>
    Sub [When](ByVal ready As Func(Of Boolean), ByVal action As Action)
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If ready() Then
                                       timer.Stop()
                                       action()
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Function WaitFor(ByVal ready As Func(Of Boolean), Optional ByVal ms As Integer = 15000) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until ready()
            If watch.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Clears the stored settings and points the debug log at a new folder, which it gives.
    ''' </summary>
    Function FreshSettings() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        registryKeyValue = "Software\BrareVik\FCx\"
        registryDelete(Nothing, Nothing)
        registryWrite("Main", "DebugLogPath", folder)
        Return folder
    End Function

    ''' <summary>
    ''' Starts the program as a user does, with the settings stored: frmMain loads, the connect
    ''' dialog ends by itself when a board answers, and with Continue when none does.
    ''' </summary>
    Function StartProgram() As frmMain
        Dim connect As frmConnectCounter = Global.FCx.My.Forms.frmConnectCounter
        [When](Function() connect.btnContinue.Visible, Sub() connect.btnContinue.PerformClick())
        Dim main As frmMain = Global.FCx.My.Forms.frmMain
        main.Show()
        Return main
    End Function

    ''' <summary>
    ''' Runs test on a started program, with the board of the given arguments, if any.
    ''' </summary>
    Sub WithProgram(ByVal boardArgs() As String, ByVal test As Action(Of frmMain))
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

    ''' <summary>
    ''' Starts the stand-in board with stubs/board.sh, and waits until its pty is in the folder.
    ''' </summary>
    Function StartBoard(ByVal ParamArray args() As String) As Process
        Dim folder As String = HidDeviceManagement.DeviceFolder
        Dim board As Process = Process.Start(New ProcessStartInfo("bash", """" & IO.Path.Combine(RepoRoot, "stubs", "board.sh") & """ " & String.Join(" ", args)) With {.UseShellExecute = False})
        Assert.True(WaitFor(Function() IO.Directory.Exists(folder) AndAlso IO.Directory.GetFileSystemEntries(folder).Any()), "the board did not start")
        Return board
    End Function

    Sub StopBoard(ByVal board As Process)
        Process.Start("kill", board.Id.ToString()).WaitForExit()
        board.WaitForExit(5000)
        WaitFor(Function() Not IO.Directory.GetFileSystemEntries(HidDeviceManagement.DeviceFolder).Any(), 5000)
    End Sub

End Module
