Namespace RegistrySyncro
    ''' <summary>
    ''' One registry value to exchange through the sync file: the key path under HKEY_LOCAL_MACHINE
    ''' and the name of the value in it.
    ''' </summary>
    Public Structure RegKey
        Public Key As String
        Public ValueName As String
    End Structure
End Namespace
