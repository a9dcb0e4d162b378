' Stand-in for the Windows HID API, which this platform lacks (here its device management part,
' setupapi.dll and the device notices): see README. The HID devices are the entries of one folder,
' FCX_HID_DIR, else fcx-hid in the temp folder.
Public Class HidDeviceManagement

    Public Shared ReadOnly Property DeviceFolder() As String
        Get
            Dim folder As String = Environment.GetEnvironmentVariable("FCX_HID_DIR")
            If String.IsNullOrEmpty(folder) Then folder = IO.Path.Combine(IO.Path.GetTempPath(), "fcx-hid")
            Return folder
        End Get
    End Property

    ''' <summary>
    ''' Fills devicePathName with the folder's entries; True when there is at least one.
    ''' </summary>
    Public Function FindDeviceFromGuid(ByVal myGuid As Guid, ByRef devicePathName() As String) As Boolean
        If Not IO.Directory.Exists(DeviceFolder) Then Return False
        Dim entries() As String = IO.Directory.GetFileSystemEntries(DeviceFolder)
        Array.Sort(entries)
        For i As Integer = 0 To Math.Min(entries.Length, devicePathName.Length) - 1
            devicePathName(i) = entries(i)
        Next
        Return entries.Length > 0
    End Function

    ''' <summary>
    ''' This platform sends no device notices, so there is nothing to register.
    ''' </summary>
    Public Function RegisterForDeviceNotifications(ByVal devicePathName As String, ByVal formHandle As IntPtr, ByVal classGuid As Guid, ByRef deviceNotificationHandle As IntPtr) As Boolean
        Return True
    End Function

End Class
