Imports System.IO
Imports Microsoft.Win32

Namespace RegistrySyncro
''' <summary>
''' Copies the listed HKLM values to a text file and back, one "key;name:value" line per value.
''' </summary>
Public Class RegistrySync
    Dim wFile As String, Registry As Registry, MainKey As RegistryKey
    Public Items As New ArrayList

    Public Sub New(ByVal SyncFilePath As String)
        wFile = SyncFilePath
    End Sub

    Public Sub AddItem(ByVal RegistryItem As RegKey)
        Items.Add(RegistryItem)
    End Sub

    ''' <summary>
    ''' Rebuilds the file from scratch. Values whose key or value can't be read are skipped
    ''' silently.
    ''' </summary>
    Public Sub SaveToFile()
        If File.Exists(wFile) Then
            File.Delete(wFile)
        End If
        Dim RegistryItem As RegKey
        Dim txt As StreamWriter = File.AppendText(wFile)
        For i As Integer = 0 To Items.Count - 1
            RegistryItem = CType(Items.Item(i), RegKey)
            Try
                MainKey = Registry.LocalMachine.OpenSubKey(RegistryItem.Key, False)
                txt.WriteLine(RegistryItem.Key + ";" + RegistryItem.ValueName + ":" + MainKey.GetValue(RegistryItem.ValueName))
                MainKey.Close()
            Catch exc As Exception
            End Try
        Next
        txt.Close()
    End Sub

    ''' <summary>
    ''' Example: for "A\B;Name:7", the key path is the text before the ";" ("A\B"), the name runs up
    ''' to the next ":" ("Name"), and the value is everything after the first ":" in the line ("7").
    ''' </summary>
    Public Sub SaveToRegistry()
        If File.Exists(wFile) Then
            Dim KeyPath As String, ValueName As String, Value As String, MyRecord As String
            Dim txt As StreamReader = File.OpenText(wFile)
            While txt.Peek <> -1
                MyRecord = txt.ReadLine()
                KeyPath = MyRecord.Substring(0, InStr(MyRecord, ";") - 1)
                ValueName = MyRecord.Substring(InStr(MyRecord, ";"))
                ValueName = ValueName.Substring(0, InStr(ValueName, ":") - 1)
                Value = MyRecord.Substring(InStr(MyRecord, ":"))
                Try
                    ' CreateSubKey creates the path if it is absent, and each value is written
                    ' back as a string. Lines that fail are skipped.
                    MainKey = Registry.LocalMachine.CreateSubKey(KeyPath)
                    MainKey.SetValue(ValueName, Value)
                    MainKey.Close()
                Catch exc As Exception
                End Try
            End While
            txt.Close()
        End If
    End Sub
End Class
End Namespace
