Imports System.IO
Imports OpenNETCF.Win32

Namespace RegistrySyncro

''' <summary>
''' Copies a chosen list of LocalMachine values to a text file and back, one "key;valueName:value"
''' line per entry. wFile is the only link between SaveToFile and SaveToRegistry.
''' </summary>
Public Class RegistrySync

  Dim Registry As OpenNETCF.Win32.Registry
  Dim MainKey As OpenNETCF.Win32.RegistryKey
  Dim wFile As String

  Public Items As New ArrayList

  Public Sub New(ByVal SyncFilePath As String)
    wFile = SyncFilePath
  End Sub

  Public Sub AddItem(ByVal RegistryItem As RegKey)
    Items.Add(RegistryItem)
  End Sub

  Public Sub SaveToFile()
    Dim Item As RegKey
    If System.IO.File.Exists(wFile) = True Then
      System.IO.File.Delete(wFile)
    End If
    ' The old file was just deleted, so AppendText starts an empty file on every save.
    Dim txt As StreamWriter = File.AppendText(wFile)

    For i As Integer = 0 To Items.Count - 1
      Item = CType(Items(i), RegKey)
      Try

        ' A key or value that cannot be read is skipped silently, and its line is simply absent
        ' from the file.
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(Item.Key, False)
        txt.WriteLine((Item.Key & ";" & Item.ValueName & ":") + MainKey.GetValue(Item.ValueName))
        MainKey.Dispose()
      Catch ex As Exception

      End Try

    Next
    txt.Close()
  End Sub

  Public Sub SaveToRegistry()
    Dim txt As StreamReader
    Dim MyRecord As String
    Dim KeyPath As String
    Dim ValueName As String
    Dim Value As String
    If File.Exists(wFile) = True Then
      txt = File.OpenText(wFile)
    Else
      Exit Sub
    End If

    Do While (txt.Peek <> -1)
      MyRecord = txt.ReadLine
      ' The key ends at the first ';', the name at the next ':', and the value is everything after
      ' the line's first ':'. For example, "Software\A;Name:x:y" gives key "Software\A", name
      ' "Name" and value "x:y".
      KeyPath = MyRecord.Substring(0, InStr(MyRecord, ";") - 1)
      ValueName = MyRecord.Substring(InStr(MyRecord, ";"))

      ValueName = ValueName.Substring(0, InStr(ValueName, ":") - 1)
      Value = MyRecord.Substring(InStr(MyRecord, ":"))
      Try
        ' CreateSubKey opens or creates the key. Every value is written back as a string, whatever
        ' type it had when saved.
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey(KeyPath)
        MainKey.SetValue(ValueName, Value)
        MainKey.Dispose()
      Catch ex As Exception

      End Try
    Loop
    txt.Close()

  End Sub
End Class
End Namespace
