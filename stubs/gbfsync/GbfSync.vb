' Stand-in for gbfsync.exe, the desktop-to-handheld sync program that QUARAREN starts from
' Tools > Synchronize now and registers to start when a handheld connects. It is not in this
' repository and no package registry serves it. It copies the data files between its own folder,
' which is QUARAREN's, and the handheld's home folder that SynoNo's CopyFilesFromHomeDir names, each
' file's newer copy over the older. The environment variable GBFSYNC_HOME points it at another home
' folder.
Imports System.IO

Module GbfSync
    Private ReadOnly DataFiles() As String = {"Data.txt", "notes.txt", "AC.txt", "regsync.txt"}

    Sub Main()
        Dim homeDir As String = Environment.GetEnvironmentVariable("GBFSYNC_HOME")
        If homeDir = "" Then homeDir = "\Program Files\Girls Best Friend"
        Dim appDir As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Directory.CreateDirectory(homeDir)
        For Each name As String In DataFiles
            Dim here As String = Path.Combine(appDir, name)
            Dim there As String = Path.Combine(homeDir, name)
            If Newer(here, there) Then
                File.Copy(here, there, True)
            ElseIf Newer(there, here) Then
                File.Copy(there, here, True)
            End If
        Next
    End Sub

    ' True when the first file exists and the second is missing or older.
    Private Function Newer(ByVal first As String, ByVal second As String) As Boolean
        If Not File.Exists(first) Then Return False
        Return Not File.Exists(second) OrElse File.GetLastWriteTimeUtc(first) > File.GetLastWriteTimeUtc(second)
    End Function
End Module
