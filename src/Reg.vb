''' <summary>
''' Reads one registry value as text from a key under HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER,
''' opened read-only, and returns an empty string on any failure.
''' </summary>
Public Class Reg
    Public Shared Function Read(ByVal Path As String, Optional ByVal Key As String = "", Optional ByVal SubTree As String = "HKEY_LOCAL_MACHINE") As String
        Dim RegValue As String = String.Empty
        Try
            Dim RegKey As Microsoft.Win32.RegistryKey
            ' The match is exact, so any other SubTree, such as "HKCU", reads from LocalMachine.
            Select Case SubTree
                Case "HKEY_LOCAL_MACHINE"
                    RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Path, False)
                Case "HKEY_CURRENT_USER"
                    RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Path, False)
                Case Else
                    RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Path, False)
            End Select
            ' An empty Key reads the key's default value, and a missing key leaves RegKey as
            ' Nothing.
            RegValue = CStr(RegKey.GetValue(Key))
            RegKey.Close()
            Return RegValue
        Catch ex As Exception
            ' Failures such as a missing key or denied access all end here.
            Return ""
        End Try
    End Function
End Class
