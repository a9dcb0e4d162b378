''' <summary>
''' Appends timestamped lines to a debug log file and raises logMsgEvt so listeners can show them.
''' Both writers hold lockFile while opening, writing and closing the file, so concurrent callers
''' never interleave lines. When flagDebug is false, only Error and FatalError messages reach the
''' file, and titles are skipped.
''' </summary>
Module Log

    Public flagDebug As Boolean = False
    Public debugLogFileName As String = "C:\FCxDebug.log"
    Public lockFile As New Object
    Public Event logMsgEvt(ByVal msg As String, ByVal msgType As Integer)

    Enum MessageType
        Normal = 0
        Incoming = 1
        Outgoing = 2
        Warning = 3
        [Error] = 4
        FatalError = 5
        Title = 9
    End Enum

    Public Sub logMsg(ByVal msgType As Integer, ByVal msg As String)

        If msgType = MessageType.Error Or msgType = MessageType.FatalError Then ' Errors and fatals are always logged even in normal mode (flagdebug=false)
            'Nothing to do
        Else
            If Not flagDebug Then Exit Sub ' If in normal mode don't log unless it's an error or fatal
        End If

        SyncLock lockFile
            ' msgType is an Integer, so the line shows the numeric code, for example "4:" for
            ' Error.
            msg = DateTime.Now & " " & msgType.ToString & ": " & msg
            Try
                Dim fw As New System.IO.StreamWriter(debugLogFileName, True)
                fw.Write(msg & vbNewLine)
                fw.Close()
                fw.Dispose()
            Catch ex As Exception
                ' A failed write is reported in a message box, and the event below still fires.
                MsgBox("frmLog(Log.vb): " & ex.Message)
            End Try
        End SyncLock

        If FCx.Log.flagDebug Then
            RaiseEvent logMsgEvt(msg, msgType)
        End If

    End Sub

    Public Sub logTitle(ByVal title As String)
        Dim i As Integer, dash As String
        If Not FCx.Log.flagDebug Then Exit Sub

        SyncLock lockFile
            dash = ""
            ' Centers titles: a 10-character title gets (50-10)/2 = 20 dashes per side, and titles
            ' of 50 or more characters get none.
            For i = 1 To CInt((50 - title.Length) / 2)
                dash = "-" & dash
            Next
            ' Centro el texto
            title = DateTime.Now & " 9: " & dash & title & dash
            Try
                Dim fw As New System.IO.StreamWriter(debugLogFileName, True)
                fw.Write(title & vbNewLine)
                fw.Close()
            Catch ex As Exception
            End Try
        End SyncLock

        ' Listeners receive titles as Normal, although the file line is marked 9.
        RaiseEvent logMsgEvt(title, MessageType.Normal)
    End Sub

End Module
