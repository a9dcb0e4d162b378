''' <summary>
''' The program's settings, kept under HKEY_CURRENT_USER in the key registryKeyValue &amp; section.
''' </summary>
Module reg

    Public registryKeyValue As String = "Software\BrareVik\FCx\"

    ''' <summary>
    ''' Gives the stored value, or defaultValue when nothing is stored.
    ''' </summary>
    Public Function registryRead(ByVal section As String, ByVal key As String, ByVal defaultValue As Object) As Object
        Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registryKeyValue & section)
            If regKey Is Nothing Then Return defaultValue
            Return regKey.GetValue(key, defaultValue)
        End Using
    End Function

    Public Sub registryWrite(ByVal section As String, ByVal key As String, ByVal value As Object)
        Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(registryKeyValue & section)
            regKey.SetValue(key, value)
        End Using
    End Sub

    ''' <summary>
    ''' Removes the key's value, or with key Nothing the whole section; with both Nothing, all the
    ''' program's settings.
    ''' </summary>
    Public Sub registryDelete(ByVal section As String, ByVal key As String)
        If key Is Nothing Then
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(registryKeyValue & section, False)
        Else
            Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registryKeyValue & section, True)
                If regKey IsNot Nothing Then regKey.DeleteValue(key, False)
            End Using
        End If
    End Sub

End Module
