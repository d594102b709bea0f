' Wraps the Unicode kernel32 profile-string functions so Form1 can read and write single keys of
' an ini file. Read passes a 1024-character buffer and trims it to the character count the call
' returns. The shorter Read overloads pass Nothing for the key or section. With Nothing the call
' returns the key names or section names as a null-separated list instead of a single value. Write
' passes its arguments straight through and ignores the result.
Option Explicit On

Imports System.Runtime.InteropServices

Public Class INI
    Public Declare Unicode Function WritePrivateProfileString _
        Lib "kernel32" _
        Alias "WritePrivateProfileStringW" _
        (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) _
        As Integer

    Public Declare Unicode Function GetPrivateProfileString _
        Lib "kernel32" _
        Alias "GetPrivateProfileStringW" _
        (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) _
        As Integer

    Public Shared Function Read(ByVal Path As String, _
                                ByVal SectionName As String, _
                                ByVal KeyName As String, _
                                ByVal DefaultValue As String) As String
        Dim Count As Integer
        ' The call fills this buffer and returns how many characters it copied, not counting the
        ' terminating null, so longer values are cut to fit.
        Dim temp As String = Space(1024)
        Count = GetPrivateProfileString(SectionName, _
                                        KeyName, _
                                        DefaultValue, _
                                        temp, temp.Length, Path)

        ' For a value "D3D9" Count is 4 and Substring(0, 4) gives "D3D9"; a missing key with an
        ' empty default gives 0 and so "".
        If Count > 0 Then
            Return temp.Substring(0, Count)
        Else
            Return ""
        End If
    End Function
    Public Shared Function Read(ByVal Path As String, _
                                ByVal SectionName As String, _
                                ByVal KeyName As String) As String
        Return Read(Path, SectionName, KeyName, "")
    End Function
    Public Shared Function Read(ByVal Path As String, _
                                ByVal SectionName As String) As String
        ' A Nothing key makes the call return every key name in the section.
        Return Read(Path, SectionName, Nothing, "")
    End Function
    Public Shared Function Read(ByVal Path As String) As String
        Return Read(Path, Nothing, Nothing, "")
    End Function

    Public Shared Sub Write(ByVal Path As String, _
                            ByVal SectionName As String, _
                            ByVal KeyName As String, _
                            ByVal NewValue As String)
        ' Passing Nothing as NewValue makes the call delete the key instead of writing it.
        WritePrivateProfileString(SectionName, KeyName, NewValue, Path)
    End Sub

End Class
