Imports Microsoft.Win32

''' <summary>
''' MainKey is shared by both classes in this module and is reopened for each registry step.
''' </summary>
Module Zapischik
    Private MyRegistry As Registry
    Private MainKey As RegistryKey
    Public Class iDateIserter

        Private Trial As Integer, iDte As Date, iStrah As Integer, iDateKeyPath As String, iDateKeyName As String, iStrahKeyPath As String, iStrahKeyName As String
        Public Sub New(ByVal diDateKeyPath As String, ByVal diDateKeyName As String, ByVal diDte As Date, ByVal diStrahKeyPath As String, ByVal diStrahKeyName As String, ByVal dTrial As Integer)
            iDateKeyPath = diDateKeyPath
            iDateKeyName = diDateKeyName
            iDte = diDte
            iStrahKeyPath = diStrahKeyPath
            iStrahKeyName = diStrahKeyName
            ' Derives the check value from the date using the same formula Prover recomputes, so
            ' the two must stay identical.
            iStrah = CInt(Math.Round(iDte.Day * 111119 / ((iDte.Month + 11) * 93) * 891 / 11 + iDte.Year * iDte.Year))
            Trial = dTrial
        End Sub

        ''' <summary>
        ''' OpenSubKey returns Nothing for a missing key, so Close throws and the catch creates the
        ''' key and writes the value. Keys that already exist are not touched, so the date is
        ''' recorded and the trial message shown only on the first run.
        ''' </summary>
        Public Function Insert_iDate()
            Try
                MainKey = Registry.LocalMachine.OpenSubKey(iDateKeyPath, False)
                MainKey.Close()
            Catch exp As Exception
                MainKey = Registry.LocalMachine.CreateSubKey(iDateKeyPath)
                MainKey = Registry.LocalMachine.OpenSubKey(iDateKeyPath, True)
                ' CStr formats the date in the current culture, and Prover reads it back with
                ' CDate.
                MainKey.SetValue(iDateKeyName, CStr(iDte))
                MainKey.Close()
                MessageBox.Show("This is a shareware program with a trial period of " & CStr(Trial) & " days.", "Trial version", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Try
                MainKey = Registry.LocalMachine.OpenSubKey(iStrahKeyPath, False)
                MainKey.Close()
            Catch exp As Exception
                MainKey = Registry.LocalMachine.CreateSubKey(iStrahKeyPath)
                MainKey = Registry.LocalMachine.OpenSubKey(iStrahKeyPath, True)
                MainKey.SetValue(iStrahKeyName, CStr(iStrah))
                MainKey.Close()
            End Try
        End Function
    End Class

    Public Class VvodParol
        Private iPass As String, iParol As String, iSubmParol As String, iPassKeyPath As String, iPassKeyName As String
        Public Sub New(ByVal diPass As String, ByVal diPassKeyPath As String, ByVal diPassKeyName As String, ByVal diParol As String, ByVal diSubmParol As String)
            iPass = diPass
            iPassKeyPath = diPassKeyPath
            iPassKeyName = diPassKeyName
            iParol = diParol
            iSubmParol = diSubmParol
        End Sub

        ''' <summary>
        ''' Returns True when the two entered strings are equal. In that case iPass is written to
        ''' the key only if the key doesn't exist yet, and an existing key is kept. If the strings
        ''' differ, it returns False without touching the registry.
        ''' </summary>
        Public ReadOnly Property AcceptPass() As Boolean
            Get
                If iParol = iSubmParol Then
                    Try
                        MainKey = Registry.LocalMachine.OpenSubKey(iPassKeyPath, False)
                        MainKey.Close()
                    Catch exp As Exception
                        MainKey = Registry.LocalMachine.CreateSubKey(iPassKeyPath)
                        MainKey = Registry.LocalMachine.OpenSubKey(iPassKeyPath, True)
                        MainKey.SetValue(iPassKeyName, iPass)
                        MainKey.Close()
                    End Try
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
    End Class
End Module
