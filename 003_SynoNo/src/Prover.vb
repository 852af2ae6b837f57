''' <summary>
''' Decides the licensing state from three values under LocalMachine: a registration string, a
''' first-use date, and a check number derived from that date. TsiCupleno reads them in that order.
''' It stops at a registration, then at an expired trial, and otherwise checks the stored number
''' against the stored date. The constructor supplies every key path, value name and the trial
''' length, so it must run before the property is read. MainKey is Shared, so all instances reuse
''' one key field.
''' </summary>
Public Class Prover

  Public iDte As Date
  Public CuplStr As String
  Dim RegisteredKeyPath As String
  Dim RegisteredKeyName As String
  Dim iDateKeyPath As String
  Dim iDateKeyName As String
  Dim iStrah As Integer

  Dim iStrahKeyPath As String
  Dim iStrahKeyName As String

  Private Shared MyRegistry As OpenNETCF.Win32.Registry
  Private Shared MainKey As OpenNETCF.Win32.RegistryKey

  Dim Value As Integer


  Sub New(ByVal dRegisteredKeyPath As String, ByVal dRegisteredKeyName As String, _
            ByVal diDateKeyPath As String, ByVal diDateKeyName As String, ByVal dTrialPeriod As Integer, _
            ByVal diStrahKeyPath As String, ByVal diStrahKeyName As String)

    RegisteredKeyPath = dRegisteredKeyPath
    RegisteredKeyName = dRegisteredKeyName
    iDateKeyPath = diDateKeyPath
    iDateKeyName = diDateKeyName
    TrialPeriod = dTrialPeriod

    iStrahKeyPath = diStrahKeyPath
    iStrahKeyName = diStrahKeyName

  End Sub

  Private TrialPeriod As Integer  ' e.g., 14 days

  Public ReadOnly Property TsiCupleno() As Integer
    ' Returns:
    ' 1 if application is registered
    ' 2 if application is in TRIAL period (has not yet expired)
    ' 3 if BOTH application is not registered AND Trial Period (TrialPeriod = 14 days) has expired
    Get

      Try
        ' Any failure opening the key or reading the value drops into the Catch and counts as
        ' unregistered. Any non-empty string counts as registered, whatever its content.
        MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(RegisteredKeyPath, False)
        CuplStr = MainKey.GetValue(RegisteredKeyName)

        If CuplStr <> "" Then
          Value = 1
        Else
          Value = 2
        End If
        MainKey.Dispose()
      Catch ex As Exception
        Value = 2
      End Try

      If Value = 1 Then
        TsiCupleno = 1
      Else

        Try
          MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iDateKeyPath, False)
          ' The stored text becomes a Date through VB's implicit conversion. A missing key or an
          ' unparsable value throws, and the outer Catch reports 3.
          iDte = MainKey.GetValue(iDateKeyName)
          MainKey.Dispose()

          ' The trial counts the first-use day itself. With first-use day D and a 14-day trial,
          ' D+13 < Today first holds on day D+14, which reports 3.
          If iDte.AddDays(TrialPeriod - 1) < Today Then
            'Trial expired
            TsiCupleno = 3
            Exit Property
          Else
            Try
              MainKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(iStrahKeyPath, False)
              iStrah = MainKey.GetValue(iStrahKeyName)

              ' The stored number must equal this formula applied to the stored date. A date
              ' edited without recomputing the number therefore yields 3. The formula has to stay
              ' identical to the one in iDateIserter's constructor.
              If iStrah = Math.Round((iDte.Day * 111119 / ((iDte.Month + 11) * 93)) * 891 / 11 + iDte.Year * iDte.Year) Then
                TsiCupleno = 2
                Exit Property
              Else
                TsiCupleno = 3
                Exit Property
              End If
            Catch ex As Exception
              Value = 2
            End Try
          End If
        Catch ex As Exception
          TsiCupleno = 3
        End Try
      End If

    End Get
  End Property

End Class
