' Stand-in for Windows' WMI registry provider (root\default:StdRegProv), built in only where WMI is missing
' (see src/GWnetUpd.vbproj). It holds only the members that LlicènciaGW calls and reads the registry itself
' through Microsoft.Win32; under Mono that is Mono's own registry in /etc/mono/registry.

Public Module modStdRegProv

    ' Found before Interaction.GetObject by the calls in this namespace.
    Public Function GetObject(PathName As String) As Object
        If PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) AndAlso PathName.EndsWith(":StdRegProv", StringComparison.OrdinalIgnoreCase) Then Return New StdRegProv
        Return Interaction.GetObject(PathName)
    End Function

End Module

Public Class StdRegProv

    Private Const ERROR_FILE_NOT_FOUND As Integer = 2

    Private Function OpenKey(hDefKey As Integer, sSubKeyName As String) As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.RegistryKey.OpenBaseKey(CType(hDefKey, Microsoft.Win32.RegistryHive), Microsoft.Win32.RegistryView.Default).OpenSubKey(sSubKeyName)
    End Function

    Public Function EnumKey(hDefKey As Integer, sSubKeyName As String, ByRef sNames As Object()) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName)
            If key Is Nothing Then Return ERROR_FILE_NOT_FOUND
            sNames = key.GetSubKeyNames()
        End Using
        Return 0
    End Function

    ' Types are the REG_ numbers, which Microsoft.Win32.RegistryValueKind shares (1 REG_SZ, 2 REG_EXPAND_SZ, 3 REG_BINARY, ...).
    Public Function EnumValues(hDefKey As Integer, sSubKeyName As String, ByRef sNames As Object(), ByRef Types As Object()) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName)
            If key Is Nothing Then Return ERROR_FILE_NOT_FOUND
            Dim names = key.GetValueNames()
            sNames = names
            Types = names.Select(Function(name) CObj(CInt(key.GetValueKind(name)))).ToArray()
        End Using
        Return 0
    End Function

    Public Function GetStringValue(hDefKey As Integer, sSubKeyName As String, sValueName As String, ByRef sValue As String) As Integer
        Using key = OpenKey(hDefKey, sSubKeyName)
            If key Is Nothing Then Return ERROR_FILE_NOT_FOUND
            sValue = key.GetValue(sValueName)
        End Using
        Return 0
    End Function

End Class
