''' <summary>
''' Defines the abstract contract for a serial or HID link: subclasses supply the line settings,
''' port selection, opening, testing and closing, plus the send and receive operations that return
''' strings, success flags or arrays. Data from continuous reception reaches listeners through four
''' events rather than return values, split into analyzer, generator, frequency and connection-lost
''' channels. Each event has a protected overridable raiser, which is how a subclass fires it.
''' </summary>
Public MustInherit Class SerialBaseClass

    ''' <summary>
    ''' These settings are write-only strings, so this type gives no way to read them back, and
    ''' turning the text into real values is left to each subclass.
    ''' </summary>
    Public MustOverride WriteOnly Property BaudRate() As String
    Public MustOverride WriteOnly Property Parity() As String
    Public MustOverride WriteOnly Property StopBits() As String
    Public MustOverride WriteOnly Property DataBits() As String
    Public MustOverride WriteOnly Property NewLine() As String

    Public MustOverride Property PortName() As String
    Public MustOverride Sub SetPortNameValues(ByVal obj As System.Collections.ArrayList)

    Public MustOverride Function comFindTheHid() As Boolean

    'Com/Hid Methods
    Public MustOverride Function comSendAck(ByVal msg As String) As Boolean
    Public MustOverride Function comSendAndReceive(ByVal msg As String) As String
    Public MustOverride Function comSendCMD(ByVal msg As String) As Boolean

    Public MustOverride Function comSendBuffer(ByVal cmd As String, ByVal buffer() As Byte) As Boolean
    Public MustOverride Function comSendAndReceiveBuffer(ByVal msg As String, ByVal bytesNr As Integer) As Array
    Public MustOverride Function comReceive() As String
    Public MustOverride Function comReceiveBuffer(ByVal bytesNr As Integer) As Array
    Public MustOverride Sub comStartContinuosRxData(ByVal stepTime As Integer)
    Public MustOverride Sub comStopContinuosRxData()
    Public MustOverride Function comTestPort(ByVal portName As String) As Boolean
    Public MustOverride Sub comCloseCommunications()
    ''' <summary>
    ''' ByRef lets an implementation change the caller's port name variable, unlike comTestPort,
    ''' which takes it ByVal.
    ''' </summary>
    Public MustOverride Function comOpenPort(ByRef portName As String) As Boolean
    Public MustOverride Sub ProcessingConnectionLost(ByVal sender As Object, ByVal status As String)

    Public Event ThreadDataAnalyzer(ByVal sender As Object, ByVal bufferRX() As Byte)
    ''' <summary>
    ''' Visual Basic does not let a derived class raise a base-class event directly, so subclasses
    ''' call this method, and overriding it lets them intercept or replace the raise.
    ''' </summary>
    Protected Overridable Sub OnProcessingEventDataAnalyzer(ByVal sender As Object, ByVal bufferRX() As Byte)
        RaiseEvent ThreadDataAnalyzer(sender, bufferRX)
    End Sub

    Public Event ThreadDataGenerator(ByVal sender As Object, ByVal bufferRX() As Byte)
    Protected Overridable Sub OnProcessingEventDataGenerator(ByVal sender As Object, ByVal bufferRX() As Byte)
        RaiseEvent ThreadDataGenerator(sender, bufferRX)
    End Sub

    Public Event ThreadDataFrequency(ByVal sender As Object, ByVal bufferRX() As Byte)
    Protected Overridable Sub OnProcessingEventDataFrequency(ByVal sender As Object, ByVal bufferRX() As Byte)
        RaiseEvent ThreadDataFrequency(sender, bufferRX)
    End Sub

    ''' <summary>
    ''' This event carries a status text instead of a byte buffer.
    ''' </summary>
    Public Event ThreadConnectionLost(ByVal sender As Object, ByVal status As String)
    Protected Overridable Sub OnProcessingConnectionLost(ByVal sender As Object, ByVal status As String)
        RaiseEvent ThreadConnectionLost(sender, status)
    End Sub

End Class
