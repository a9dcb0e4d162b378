' Stand-in for the Windows HID API (hid.dll), which this platform lacks: see README.
' A device is an entry of the folder that HidDeviceManagement reads, named by its vendor and
' product id in hex (for example 04d8-fe0f), and its reports are read and written through the
' stream that FileIO.CreateFile opened on it.
Imports Microsoft.Win32.SafeHandles

Public Class Hid

    Public Structure HIDD_ATTRIBUTES
        Public Size As Integer
        Public VendorID As Integer
        Public ProductID As Integer
        Public VersionNumber As Integer
    End Structure

    Public Structure HIDP_CAPS
        Public Usage As Short
        Public UsagePage As Short
        Public InputReportByteLength As Short
        Public OutputReportByteLength As Short
    End Structure

    ''' <summary>
    ''' The report ID byte and 64 data bytes.
    ''' </summary>
    Private Const REPORT_LENGTH As Short = 65

    Public DeviceAttributes As HIDD_ATTRIBUTES
    Public Capabilities As HIDP_CAPS

    Public Shared Sub HidD_GetHidGuid(ByRef hidGuid As Guid)
        hidGuid = New Guid("4d1e55b2-f16f-11cf-88cb-001111000030")
    End Sub

    ''' <summary>
    ''' Reads the vendor and product id from the name of the entry the handle was opened on.
    ''' </summary>
    Public Shared Function HidD_GetAttributes(ByVal hidDeviceObject As SafeFileHandle, ByRef attributes As HIDD_ATTRIBUTES) As Boolean
        Dim stream As IO.FileStream = FileIO.StreamOf(hidDeviceObject)
        If stream Is Nothing Then Return False
        Dim ids() As String = IO.Path.GetFileName(stream.Name).Split("-"c)
        Try
            attributes.VendorID = Convert.ToInt32(ids(0), 16)
            attributes.ProductID = Convert.ToInt32(ids(1), 16)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function GetDeviceCapabilities(ByVal hidHandle As SafeFileHandle) As HIDP_CAPS
        Dim caps As HIDP_CAPS
        caps.InputReportByteLength = REPORT_LENGTH
        caps.OutputReportByteLength = REPORT_LENGTH
        Return caps
    End Function

    Public Function GetHidUsage(ByVal caps As HIDP_CAPS) As String
        Return "usage page " & Hex(caps.UsagePage) & " usage " & Hex(caps.Usage)
    End Function

    Public Function GetNumberOfInputBuffers(ByVal hidHandle As SafeFileHandle, ByRef numberOfInputBuffers As Integer) As Boolean
        numberOfInputBuffers = 1
        Return True
    End Function

    ''' <summary>
    ''' Nothing waits: a device answers only what it is asked.
    ''' </summary>
    Public Function FlushQueue(ByVal hidHandle As SafeFileHandle) As Boolean
        Return True
    End Function

    Public Function SendOutputReportViaControlTransfer(ByVal hidHandle As SafeFileHandle, ByVal outputReportBuffer() As Byte) As Boolean
        FileIO.StreamOf(hidHandle).Write(outputReportBuffer, 0, outputReportBuffer.Length)
        Return True
    End Function

    Public Function GetInputReportViaControlTransfer(ByVal hidHandle As SafeFileHandle, ByRef inputReportBuffer() As Byte) As Boolean
        Return FileIO.StreamOf(hidHandle).Read(inputReportBuffer, 0, inputReportBuffer.Length) > 0
    End Function

End Class
