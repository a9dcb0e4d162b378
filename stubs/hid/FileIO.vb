' Stand-in for the Windows HID API, which this platform lacks (here its file part, kernel32
' CreateFile on a device path): see README. A device path is opened as a FileStream, whose handle
' is handed on.
Imports Microsoft.Win32.SafeHandles

Public NotInheritable Class FileIO

    Public Const GENERIC_READ As UInteger = &H80000000UI
    Public Const GENERIC_WRITE As UInteger = &H40000000UI

    Public Enum FileShare
        Read = 1
        Write = 2
    End Enum

    Public Enum OpeningFlags
        OPEN_EXISTING = 3
    End Enum

    ''' <summary>
    ''' The streams behind the handles handed on, kept referenced so that they are not finalized.
    ''' </summary>
    Private Shared ReadOnly streams As New Dictionary(Of SafeFileHandle, IO.FileStream)

    ''' <summary>
    ''' Access 0 opens the device for query only. A path that cannot be opened gives an invalid
    ''' handle.
    ''' </summary>
    Public Shared Function CreateFile(ByVal fileName As String, ByVal desiredAccess As UInteger, ByVal shareMode As FileShare, ByVal securityAttributes As IntPtr, ByVal creationDisposition As OpeningFlags, ByVal flagsAndAttributes As Integer, ByVal templateFile As Integer) As SafeFileHandle
        Dim access As IO.FileAccess = If(desiredAccess = 0, IO.FileAccess.Read, IO.FileAccess.ReadWrite)
        SyncLock streams
            For Each closed As SafeFileHandle In streams.Keys.Where(Function(h) h.IsClosed).ToList()
                streams.Remove(closed)
            Next
            Try
                Dim stream As New IO.FileStream(fileName, IO.FileMode.Open, access, IO.FileShare.ReadWrite, 1)
                streams(stream.SafeFileHandle) = stream
                Return stream.SafeFileHandle
            Catch ex As Exception
                Return New SafeFileHandle(New IntPtr(-1), True)
            End Try
        End SyncLock
    End Function

    Friend Shared Function StreamOf(ByVal handle As SafeFileHandle) As IO.FileStream
        Dim stream As IO.FileStream = Nothing
        SyncLock streams
            streams.TryGetValue(handle, stream)
        End SyncLock
        Return stream
    End Function

End Class
