Imports Microsoft.Win32

''' <summary>
''' Reports the licence state from three HKLM values named in the constructor: a registration value,
''' a trial start date and a check value.
''' </summary>
Public Class Prover

    Private RegisteredKeyName As String, RegisteredKeyPath As String, iDateKeyPath As String, iDateKeyName As String
    Private iStrahKeyPath As String, iStrahKeyName As String
    Public CuplStr As String
    Private TrialPeriod As Integer, Value As Integer, iStrah As Integer
    Private Shared MyRegistry As Registry, MainKey As RegistryKey
    Public iDte As Date

    Public Sub New(ByVal dRegisteredKeyPath As String, ByVal dRegisteredKeyName As String, ByVal diDateKeyPath As String, ByVal diDateKeyName As String, ByVal dTrialPeriod As Integer, ByVal diStrahKeyPath As String, ByVal diStrahKeyName As String)
        RegisteredKeyPath = dRegisteredKeyPath
        RegisteredKeyName = dRegisteredKeyName
        iDateKeyPath = diDateKeyPath
        iDateKeyName = diDateKeyName
        TrialPeriod = dTrialPeriod
        iStrahKeyPath = diStrahKeyPath
        iStrahKeyName = diStrahKeyName
    End Sub

    ''' <summary>
    ''' Returns 1 if the registration value is non-empty. Otherwise it reads the start date: 3 if
    ''' the date is missing or unreadable, or if the trial has ended, and 2 if the stored check
    ''' value equals the one computed from the date, else 3. It also fills iDte, which ProverkaPrav
    ''' reads.
    ''' </summary>
    Public ReadOnly Property TsiCupleno() As Integer
        Get
            Try
                MainKey = Registry.LocalMachine.OpenSubKey(RegisteredKeyPath, False)
                CuplStr = CStr(MainKey.GetValue(RegisteredKeyName))
                If CuplStr <> "" Then Value = 1 Else Value = 2
                MainKey.Close()
            Catch exp As Exception
                Value = 2
            End Try
            If Value = 1 Then Return 1
            Try
                MainKey = Registry.LocalMachine.OpenSubKey(iDateKeyPath, False)
                iDte = CDate(MainKey.GetValue(iDateKeyName))
                MainKey.Close()
                ' Example: with TrialPeriod 5 and a start on day 1, the last allowed day is day 5,
                ' and 3 is returned from day 6.
                If (iDte.AddDays(TrialPeriod - 1)) < Today Then Return 3
                Try
                    MainKey = Registry.LocalMachine.OpenSubKey(iStrahKeyPath, False)
                    iStrah = CInt(MainKey.GetValue(iStrahKeyName))
                    ' This is the same formula iDateIserter uses when it writes the check value,
                    ' so a stored pair matches only if it was written together.
                    If iStrah = Math.Round(((iDte.Day * 111119) / ((iDte.Month + 11) * 93)) * 891 / 11 + iDte.Year * iDte.Year) Then
                        Return 2
                    Else
                        Return 3
                    End If
                Catch exp As Exception
                    Value = 2
                End Try
            Catch exp As Exception
                Return 3
            End Try
        End Get
    End Property
End Class
