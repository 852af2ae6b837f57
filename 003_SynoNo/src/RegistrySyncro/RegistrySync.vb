Imports System.IO
Imports OpenNETCF.Win32

Namespace RegistrySyncro

Public Class RegistrySync

  Dim Registry As OpenNETCF.Win32.Registry
  Dim MainKey As OpenNETCF.Win32.RegistryKey
  Dim wFile As String

  Public Items As New ArrayList

  Public Sub New(ByVal SyncFilePath As String)
    wFile = SyncFilePath
  End Sub

  Public Sub AddItem(ByVal KeyPath As RegKey)
    Items.Add(KeyPath)
  End Sub

  Public Sub SaveToFile()
    Dim Item As RegKey
    If System.IO.File.Exists(wFile) = True Then
      System.IO.File.Delete(wFile)
    End If
    Dim dspFile As StreamWriter = File.AppendText(wFile)

    For i As Integer = 0 To Items.Count - 1
      Item = CType(Items(i), RegKey)
      Try

        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(Item.Key, False)
        dspFile.WriteLine((Item.Key & ";" & Item.ValueName & ":") + MainKey.GetValue(Item.ValueName))
        MainKey.Dispose()
      Catch ex As Exception

      End Try

    Next
    dspFile.Close()
  End Sub

  Public Sub SaveToRegistry()
    Dim OpenDspFile As StreamReader
    Dim NoviuStroq As String
    Dim Kluch As String
    Dim Ime As String
    Dim Syrinqva As String
    If File.Exists(wFile) = True Then
      OpenDspFile = File.OpenText(wFile)
    Else
      Exit Sub
    End If

    Do While (OpenDspFile.Peek <> -1)
      NoviuStroq = OpenDspFile.ReadLine
      Kluch = NoviuStroq.Substring(0, InStr(NoviuStroq, ";") - 1)
      Ime = NoviuStroq.Substring(InStr(NoviuStroq, ";"))

      Ime = Ime.Substring(0, InStr(Ime, ":") - 1)
      Syrinqva = NoviuStroq.Substring(InStr(NoviuStroq, ":"))
      Try
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey(Kluch)
        MainKey.SetValue(Ime, Syrinqva)
        MainKey.Dispose()
      Catch ex As Exception

      End Try
    Loop
    OpenDspFile.Close()

  End Sub
End Class
End Namespace
