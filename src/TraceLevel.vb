''' <summary>
''' Levels of the serial layer's log lines, given as Log.MessageType codes: errors are written
''' even in normal mode, the others only in debug mode.
''' </summary>
Enum TraceLevel
    Always = MessageType.Normal
    [Error] = MessageType.Error
    Warning = MessageType.Warning
    Info = MessageType.Normal
    Verbose = MessageType.Normal
End Enum
