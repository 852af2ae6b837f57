' Stand-in for OpenNETCF.Desktop.Communication, the desktop side of the handheld sync service,
' which no package registry serves. It holds only what QUARAREN calls: the list of programs that
' the sync service starts when a handheld connects. The list is kept as the string values of the
' registry key HKLM\SOFTWARE\Microsoft\Windows CE Services\AutoStartOnConnect: their data is the
' list, so an entry can be seen in the registry and lasts.
Imports Microsoft.Win32

Namespace OpenNETCF.Desktop.Communication

    Public Class RAPI
        Private mActiveSync As New ActiveSync

        Public ReadOnly Property ActiveSync() As ActiveSync
            Get
                Return mActiveSync
            End Get
        End Property
    End Class

    Public Class ActiveSync
        Private mAutoStartOnConnect As New AutoStartList

        Public ReadOnly Property AutoStartOnConnect() As AutoStartList
            Get
                Return mAutoStartOnConnect
            End Get
        End Property
    End Class

    Public Class AutoStartList
        Implements IEnumerable

        Private Const KeyPath As String = "SOFTWARE\Microsoft\Windows CE Services\AutoStartOnConnect"

        ' Enumerates a copy of the entries, so Remove may be called while enumerating.
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim entries As New ArrayList
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath, False)
            If Not key Is Nothing Then
                For Each name As String In key.GetValueNames()
                    entries.Add(CStr(key.GetValue(name)))
                Next
                key.Close()
            End If
            Return entries.GetEnumerator()
        End Function

        ' Writes the program as a new value, under the first free name App1, App2, ...
        Public Sub Add(ByVal program As String)
            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(KeyPath)
            Dim i As Integer = 1
            Do While Not key.GetValue("App" & i) Is Nothing
                i += 1
            Loop
            key.SetValue("App" & i, program)
            key.Close()
        End Sub

        ' Deletes every value whose data is the program.
        Public Sub Remove(ByVal program As String)
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
            If key Is Nothing Then Exit Sub
            For Each name As String In key.GetValueNames()
                If CStr(key.GetValue(name)) = program Then key.DeleteValue(name)
            Next
            key.Close()
        End Sub
    End Class

End Namespace
