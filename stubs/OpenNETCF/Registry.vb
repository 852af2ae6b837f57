' Stand-in for OpenNETCF.Win32.Registry and RegistryKey, the handheld's registry library, which no
' package registry serves. It holds only the members SynoNo calls. As on the handheld, it works
' through Coredll's registry functions (here the Coredll stand-in), so a value set through it is
' read through SynoNo's RegistryModule, and the other way round.
Namespace OpenNETCF.Win32

    Public Class Registry
        Public Shared ReadOnly LocalMachine As New RegistryKey(&H80000002)
    End Class

    Public Class RegistryKey
        Implements IDisposable

        Private Const REG_SZ As Integer = 1

        Private Declare Function RegCreateKeyEx Lib "Coredll" Alias "RegCreateKeyExW" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As Integer, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByVal lpdwDisposition As Integer) As Integer
        Private Declare Function RegOpenKeyEx Lib "Coredll" Alias "RegOpenKeyExW" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
        Private Declare Function RegQueryValueEx Lib "Coredll" Alias "RegQueryValueExW" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData() As Byte, ByRef lpcbData As Integer) As Integer
        Private Declare Function RegSetValueEx Lib "Coredll" Alias "RegSetValueExW" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData() As Byte, ByVal cbData As Integer) As Integer
        Private Declare Function RegCloseKey Lib "Coredll" (ByVal hKey As Integer) As Integer

        Private mHandle As Integer

        Friend Sub New(ByVal handle As Integer)
            mHandle = handle
        End Sub

        ' Nothing when the key does not exist.
        Public Function OpenSubKey(ByVal name As String, ByVal writable As Boolean) As RegistryKey
            Dim handle As Integer
            If RegOpenKeyEx(mHandle, name, 0, 0, handle) <> 0 Then Return Nothing
            Return New RegistryKey(handle)
        End Function

        Public Function CreateSubKey(ByVal name As String) As RegistryKey
            Dim handle As Integer
            Dim result As Integer = RegCreateKeyEx(mHandle, name, 0, 0, 0, 0, 0, handle, 0)
            If result <> 0 Then Throw New System.ComponentModel.Win32Exception(result)
            Return New RegistryKey(handle)
        End Function

        ' Nothing when the value does not exist.
        Public Function GetValue(ByVal name As String) As Object
            Dim type, size As Integer
            If RegQueryValueEx(mHandle, name, 0, type, Nothing, size) <> 0 Then Return Nothing
            Dim data(size - 1) As Byte
            If RegQueryValueEx(mHandle, name, 0, type, data, size) <> 0 Then Return Nothing
            Return System.Text.Encoding.UTF8.GetString(data, 0, size - 1)
        End Function

        ' Stores the value as text.
        Public Sub SetValue(ByVal name As String, ByVal value As Object)
            Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(CStr(value) & ChrW(0))
            Dim result As Integer = RegSetValueEx(mHandle, name, 0, REG_SZ, data, data.Length)
            If result <> 0 Then Throw New System.ComponentModel.Win32Exception(result)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RegCloseKey(mHandle)
        End Sub
    End Class

End Namespace
