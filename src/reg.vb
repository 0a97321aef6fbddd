''' <summary>
''' The program's settings, kept in the current user's registry under registryKeyValue followed
''' by the section.
''' </summary>
Module reg

    Public registryKeyValue As String

    ''' <summary>
    ''' Returns defaultValue when the section or the key is missing.
    ''' </summary>
    Public Function registryRead(ByVal section As String, ByVal key As String, ByVal defaultValue As Object) As Object
        Using regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(registryKeyValue & section)
            If regKey Is Nothing Then Return defaultValue
            Return regKey.GetValue(key, defaultValue)
        End Using
    End Function

    Public Sub registryWrite(ByVal section As String, ByVal key As String, ByVal value As Object)
        Using regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(registryKeyValue & section)
            regKey.SetValue(key, value)
        End Using
    End Sub

    ''' <summary>
    ''' A key of Nothing removes the whole section; a section of Nothing too removes every setting
    ''' of the program.
    ''' </summary>
    Public Sub registryDelete(ByVal section As String, ByVal key As String)
        If key Is Nothing Then
            My.Computer.Registry.CurrentUser.DeleteSubKeyTree((registryKeyValue & section).TrimEnd("\"c), False)
            Return
        End If
        Using regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(registryKeyValue & section, True)
            If regKey IsNot Nothing Then regKey.DeleteValue(key, False)
        End Using
    End Sub

End Module
