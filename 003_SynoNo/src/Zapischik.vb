Imports Microsoft.VisualBasic.DateAndTime
Imports DateConverter
Imports System.Reflection

Imports Microsoft.WindowsCE.Forms

Friend Module Zapischik


  Private MyRegistry As OpenNETCF.Win32.Registry
  ''' <summary>
  ''' This field is module-level, so iDateIserter and VvodParol share and overwrite the same key
  ''' field.
  ''' </summary>
  Private MainKey As OpenNETCF.Win32.RegistryKey

  ''' <summary>
  ''' Records the first-use date and its check number, the two values Prover later compares. Each
  ''' value is written only when its key cannot be opened, so later runs keep the original values.
  ''' </summary>
  Public Class iDateIserter 'iDte


    'iDte Hide Properties

    Private Trial As Integer
    Private iDte As Date
    Private iStrah As Integer
    Private iDateKeyPath As String
    Private iDateKeyName As String

    Private iStrahKeyPath As String
    Private iStrahKeyName As String

    Sub New(ByVal diDateKeyPath As String, ByVal diDateKeyName As String, ByVal diDte As Date, _
              ByVal diStrahKeyPath As String, ByVal diStrahKeyName As String, ByVal dTrial As Integer)

      iDateKeyPath = diDateKeyPath
      iDateKeyName = diDateKeyName
      iDte = diDte

      iStrahKeyPath = diStrahKeyPath
      iStrahKeyName = diStrahKeyName

      ' This is the same formula Prover evaluates against the stored date. Both places must change
      ' together, or a fresh trial reports 3.
      iStrah = CInt((iDte.Day * 111119 / ((iDte.Month + 11) * 93)) * 891 / 11 + iDte.Year * iDte.Year)
      Trial = dTrial

    End Sub

    ''' <summary>
    ''' Nothing is returned; the method is called only for its registry writes.
    ''' </summary>
    Public Function Insert_iDate() As Object

      Try
        ' Only the failure path writes the date. An existing key leaves things untouched, even if
        ' the value itself is missing.
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iDateKeyPath, False)
        MainKey.Dispose()
      Catch ex As Exception

        MainKey = OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey(iDateKeyPath)

        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iDateKeyPath, True)
        ' The date is stored as CStr text and Prover reads it back by implicit conversion, so both
        ' sides rely on the same date format.
        MainKey.SetValue(iDateKeyName, CStr(iDte))
        MainKey.Dispose()
        ' The notice appears only on the run that first creates the date key.
        MessageBox.Show("This is a shareware program with a trial period of " & CStr(Trial) & " days.", "Trial version", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
      End Try

      Try
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iStrahKeyPath, False)
        MainKey.Dispose()
      Catch ex As Exception
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey(iStrahKeyPath)

        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iStrahKeyPath, True)
        MainKey.SetValue(iStrahKeyName, CStr(iStrah))
        MainKey.Dispose()

      End Try


    End Function

  End Class

  ''' <summary>
  ''' When the two supplied strings match, iPass is stored under the given key and AcceptPass
  ''' returns True. Otherwise nothing is written and it returns False.
  ''' </summary>
  Public Class VvodParol

    Private iPass As String
    Private iPassKeyPath As String
    Private iPassKeyName As String
    Private iParol As String
    Private iSubmParol As String

    Sub New(ByVal diPass As String, ByVal diPassKeyPath As String, ByVal diPassKeyName As String, _
            ByVal diParol As String, ByVal diSubmParol As String)

      iPass = diPass
      iPassKeyPath = diPassKeyPath
      iPassKeyName = diPassKeyName
      iParol = diParol
      iSubmParol = diSubmParol

    End Sub

    Public ReadOnly Property AcceptPass() As Boolean
      Get
        If iParol = iSubmParol Then
          Try
            ' As with the date, the value is written only when the key cannot be opened. An
            ' existing key keeps its old value, yet AcceptPass still returns True.
            MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iPassKeyPath, False)
            MainKey.Dispose()
          Catch ex As Exception
            MainKey = OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey(iPassKeyPath)

            MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iPassKeyPath, True)
            MainKey.SetValue(iPassKeyName, iPass)
            MainKey.Dispose()
          End Try
          AcceptPass = True
        Else
          AcceptPass = False
        End If
      End Get
    End Property
  End Class

End Module
