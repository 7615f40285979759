Option Strict On
Imports Microsoft.Win32
Imports System.Array
Imports Microsoft.Office.Interop
''' <summary>
''' Keys sit under HKEY_CURRENT_USER. Path and Name are joined as given, so Path needs its own
''' trailing backslash. Name also names the value: "Software\Tool\" and "Units" store value "Units"
''' in key "Software\Tool\Units".
''' </summary>
Public Class clsRegistry
    Private regKey As RegistryKey

    'Create or open registry key
    Public Function fcnCreatePath(ByVal Path As String, ByVal Name As String) As String
        'If the subkey is present, open it.
        regKey = Registry.CurrentUser.OpenSubKey(Path & Name, True)
        'If the subkey is not present, create it
        If regKey Is Nothing Then
            regKey = Registry.CurrentUser.CreateSubKey(Path & Name)
        End If
    End Function

    'Set a value to a Key
    Public Function fcnSetValue(ByVal Path As String, ByVal Name As String, ByVal Value As String) As String
        fcnCreatePath(Path, Name)
        regKey.SetValue(Name, Value)
        regKey.Close()
    End Function

    'Get a value from a Key
    Public Function fcnGetValue(ByVal Path As String, ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        ' A read also creates the key when it is missing.
        fcnCreatePath(Path, Name)
        'Set a default value if no value is returned
        Dim strValue As String = Convert.ToString(regKey.GetValue(Name, DefaultValue))
        regKey.Close()
        Return strValue
    End Function
End Class
