' Provides an options dialog that loads cycle settings from AC.txt and a machine-wide registry
' key, shows them in controls, and checks and writes them back when the form closes. On load,
' AverageReading and MinMaxReading fill the cycle fields, putting in defaults where values are
' missing or zero, and the background, icon set and bold-font controls are set from the current
' app-wide values. The closing handler clears myDataIsSaved, validates the entries, rewrites
' AC.txt, stores the registry values, updates BackGroundColor, IconsSet and wFont, and lists the
' cycle value names in regsync.txt. FrmOptions_Cancel, attached to the same Closing event, cancels
' the close whenever the flag is False at the moment it runs.
Imports Microsoft.Win32
Imports QUARAREN.RegistrySyncro

Public Class FrmOptions

   Private MyRegistry As Microsoft.Win32.Registry
   Private MainKey As Microsoft.Win32.RegistryKey
   ''' <summary>
   ''' Read by FrmOptions_Cancel to decide whether the close goes ahead; the closing handler sets it
   ''' True only after every field check passes.
   ''' </summary>
   Private myDataIsSaved As Boolean
   ''' <summary>
   ''' Filled only during load and copied into the controls; closing reads the controls directly,
   ''' not these fields.
   ''' </summary>
   Private AvCycle As String
   Private MinCycle As String
   Private MaxCycle As String
   Private Ovulation As String
   Private Menstruation As String

   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()
      OtherInitialize()
   End Sub

   Private Sub OtherInitialize()
      ' Attached in code on top of the Handles-wired FrmOptions_Closing, so both handlers run on
      ' each Closing event.
      AddHandler Me.Closing, AddressOf Me.FrmOptions_Cancel
      myDataIsSaved = False
      myDataIsSaved = True
   End Sub

   Protected Sub FrmOptions_Cancel(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
      If Not myDataIsSaved Then
         e.Cancel = True
      Else
         e.Cancel = False
      End If
   End Sub

   Private Sub FrmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Dim i As Integer = 0
      AverageReading()
      NumAverage.Text = AvCycle
      ' The min list spans 18 to 28 and the max list spans 28 to 45, so 28 appears in both.
      For i = 18 To 28
         Me.CmbMin.Items.Add(i)
      Next i
      For i = 28 To 45
         Me.CmbMax.Items.Add(i)
      Next i
      MinMaxReading()
      ' The items are boxed Integers, so CInt is needed for an equal match; a stored value outside
      ' the list, such as "50" for MinCycle, matches no item.
      CmbMin.SelectedItem = CInt(MinCycle)
      CmbMax.SelectedItem = CInt(MaxCycle)
      NumOvulation.Text = Ovulation
      NumMenstruation.Text = Menstruation
      Populate_CmbBack()
      Populate_CmbIcons()
      SetChFont()
      CheckForAbnormalIntervals()
   End Sub


   Private Sub AverageReading()
      If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath + "\AC.txt") = True Then
         Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(System.Windows.Forms.Application.StartupPath + "\AC.txt")
         ' Keeps only the first line of AC.txt; the Integer from CInt is stored in the String
         ' field as text, such as "28".
         AvCycle = CInt(objReader.ReadLine())
         objReader.Close()
      Else
         AvCycle = 28
      End If

   End Sub

   Private Sub MinMaxReading()
      Try
         ' Opened read-only; if the key is absent, OpenSubKey returns Nothing, GetValue then
         ' throws, and the Catch supplies all four defaults.
         MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
         MinCycle = MainKey.GetValue("MinCycle")
         MaxCycle = MainKey.GetValue("MaxCycle")
         Ovulation = MainKey.GetValue("Ovulation")
         Menstruation = MainKey.GetValue("Menstruation")
         MainKey.Close()
      Catch ex As Exception
         MinCycle = "22"
         MaxCycle = "35"
         Ovulation = "14"
         Menstruation = "5"
      End Try
      ' A value name missing from an existing key comes back as Nothing, which CDbl turns into 0,
      ' so it is replaced here; a missing MaxCycle, for example, becomes "35".
      If CDbl(MinCycle) = 0 Then MinCycle = "22"
      If CDbl(MaxCycle) = 0 Then MaxCycle = "35"
      If CDbl(Ovulation) = 0 Then Ovulation = "14"
      If CDbl(Menstruation) = 0 Then Menstruation = "5"

   End Sub

   Private Sub FrmOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      Dim AVG As String
      Dim MAX As Integer
      Dim MIN As Integer
      Dim OVL As String
      Dim MEN As String

      AVG = NumAverage.Text
      OVL = NumOvulation.Text
      MEN = NumMenstruation.Text
      ' Set again only once every check has passed.
      myDataIsSaved = False
      Try
         ' An empty field restores its default text and exits with the flag False, so
         ' FrmOptions_Cancel keeps the form open for the user to correct it.
         If AVG = "" Then
            MessageBox.Show("The average cycle can't contain an empty value.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            NumAverage.Text = 28
            myDataIsSaved = False
            Exit Sub
         ElseIf OVL = "" Then
            MessageBox.Show("The period between the ovulation and the end of cycle can't contain an empty value.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            NumOvulation.Text = 14
            myDataIsSaved = False
            Exit Sub
         ElseIf MEN = "" Then
            MessageBox.Show("The menstruation period can't contain an empty value.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            NumMenstruation.Text = 5
            myDataIsSaved = False
            Exit Sub
         ElseIf (AVG > CmbMax.SelectedItem) Or (AVG < CmbMin.SelectedItem) Then
            MessageBox.Show("The average cycle value be between the max and the min values.", "Girl's best friend", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            myDataIsSaved = False
            Exit Sub
         End If

         myDataIsSaved = True

         ' Deleting first leaves the file holding just one line, which AverageReading reads back
         ' with CInt.
         If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath + "\AC.txt") = True Then System.IO.File.Delete(System.Windows.Forms.Application.StartupPath + "\AC.txt")
         Dim objWriter As System.IO.StreamWriter = System.IO.File.AppendText(System.Windows.Forms.Application.StartupPath + "\AC.txt")
         ' CInt rounds a fractional entry, so "28.6" is written as "29"; the \ 1 leaves the
         ' integer as it is.
         objWriter.WriteLine(CStr(CInt(AVG) \ 1))
         objWriter.Close()

      Catch Ex As Exception
         ' A failure while writing AC.txt happens after the flag is True, so in that case
         ' execution continues on to the registry writes.
         MessageBox.Show(Ex.Message)
         ' An average that is not a number fails its range check here, before the flag is set.
         If Not myDataIsSaved Then Exit Sub
      End Try

      MIN = CInt(CmbMin.SelectedItem)
      MAX = CInt(CmbMax.SelectedItem)
      Try
         ' CreateSubKey opens the key for writing, or creates it first if it does not exist yet.
         MainKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN")
         MainKey.SetValue("MinCycle", CStr(MIN))
         MainKey.SetValue("MaxCycle", CStr(MAX))
         MainKey.SetValue("Ovulation", OVL)
         MainKey.SetValue("Menstruation", MEN)
         MainKey.Close()
      Catch ex As Exception
         MsgBox(ex.Message)
         ' Writing the machine-wide key is denied, as it is to a user without administrator
         ' rights; the writes below go to the same key.
         Exit Sub
      End Try

      ' The ID follows the numbers given in Populate_CmbBack (1 None, 2 blue, 3 green); it is
      ' stored as text under BackColor and mapped back to BackGroundColor below.
      Dim selectedItem As ListItem = CType(CmbBack.SelectedItem, ListItem)
      ' Reopened for writing because the earlier handle was closed; if the key is absent, it is
      ' created and opened again.
      MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
      If MainKey Is Nothing Then
         MainKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN")
         MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
      End If
      MainKey.SetValue("BackColor", CStr(selectedItem.ID))
      If Not MainKey Is Nothing Then MainKey.Close()
      Select Case selectedItem.ID
         Case 1
            BackGroundColor = BackgroundType.None
         Case 2
            BackGroundColor = BackgroundType.Blue
         Case 3
            BackGroundColor = BackgroundType.Green
      End Select

      ' Same pattern for icons: "Classic" (ID 1) maps to Classic, "Flowers" (ID 2) to Careful and
      ' "Sky" (ID 3) to Butterfly.
      selectedItem = CType(CmbIcons.SelectedItem, ListItem)
      MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
      If MainKey Is Nothing Then
         MainKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN")
         MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
      End If
      MainKey.SetValue("IconsSet", CStr(selectedItem.ID))
      If Not MainKey Is Nothing Then MainKey.Close()
      Select Case selectedItem.ID
         Case 1
            IconsSet = IconsSetType.Classic
         Case 2
            IconsSet = IconsSetType.Careful
         Case 3
            IconsSet = IconsSetType.Butterfly
      End Select

      ' FontStyle is stored as "1" for bold and "2" for regular, and wFont is updated to match.
      If ChFont.Checked = True Then
         MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
         If MainKey Is Nothing Then
            MainKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN")
            MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
         End If
         MainKey.SetValue("FontStyle", "1")
         If Not MainKey Is Nothing Then MainKey.Close()
         wFont = FontStyle.Bold
      Else
         wFont = FontStyle.Regular
         MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
         If MainKey Is Nothing Then
            MainKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN")
            MainKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", True)
         End If
         MainKey.SetValue("FontStyle", "2")
         If Not MainKey Is Nothing Then MainKey.Close()
      End If

      ' Reached only when the cycle values were written to the registry; the earlier Exit Sub
      ' statements skip it.
      SaveRegValuesToSyncFile()
   End Sub


   Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
      ' Button2 is the default, so pressing Enter answers No and leaves the settings unchanged.
      If System.Windows.Forms.MessageBox.Show("Are you sure you want to reset settings to defaults?", _
      "Girl's best friend", _
      MessageBoxButtons.YesNo, _
      MessageBoxIcon.Question, _
      MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
         ' The same defaults as MinMaxReading and AverageReading. Only the controls change, and
         ' nothing is saved until the form closes.
         CmbMin.SelectedItem = 22
         CmbMax.SelectedItem = 35
         NumOvulation.Text = "14"
         NumMenstruation.Text = "5"
         NumAverage.Text = "28"
      End If
   End Sub

#Region " Background "
   Private Sub Populate_CmbBack()
      CmbBack.Items.Clear()

      Dim NewItem As New ListItem("None", 1)
      CmbBack.Items.Add(NewItem)

      NewItem = New ListItem("Gradient blue", 2)
      CmbBack.Items.Add(NewItem)
      NewItem = New ListItem("Gradient green", 3)
      CmbBack.Items.Add(NewItem)


      ' Each SelectedIndex follows the insertion order above, so index equals ID minus one.
      Select Case BackGroundColor
         Case BackgroundType.Blue
            CmbBack.SelectedIndex = 1
         Case BackgroundType.None
            CmbBack.SelectedIndex = 0
         Case BackgroundType.Green
            CmbBack.SelectedIndex = 2
      End Select
   End Sub

   Private Sub Populate_CmbIcons()
      CmbIcons.Items.Clear()

      Dim NewItem As New ListItem("Classic", 1)
      CmbIcons.Items.Add(NewItem)

      NewItem = New ListItem("Flowers", 2)
      CmbIcons.Items.Add(NewItem)
      NewItem = New ListItem("Sky", 3)
      CmbIcons.Items.Add(NewItem)


      Select Case IconsSet
         Case IconsSetType.Classic
            CmbIcons.SelectedIndex = 0
         Case IconsSetType.Careful
            CmbIcons.SelectedIndex = 1
         Case IconsSetType.Butterfly
            CmbIcons.SelectedIndex = 2
      End Select
   End Sub

   Private Sub SetChFont()
      ' The checkbox mirrors wFont; the closing handler maps its state back to Bold or Regular.
      If wFont = FontStyle.Bold Then ChFont.Checked = True Else ChFont.Checked = False
   End Sub
#End Region

#Region " Sync "
   Private Sub SaveRegValuesToSyncFile()
      Dim regSyncFilePath As String = System.Windows.Forms.Application.StartupPath + "\regsync.txt"
      Dim regSyncFile As New RegistrySync(regSyncFilePath)
      Dim item As RegistrySyncro.RegKey

      ' Key is set once, and only ValueName changes between AddItem calls, so the four entries
      ' share this key path.
      item.Key = "SOFTWARE\EVRAFEN\QUARAREN"

      item.ValueName = "MinCycle"
      regSyncFile.AddItem(item)

      item.ValueName = "MaxCycle"
      regSyncFile.AddItem(item)

      item.ValueName = "Ovulation"
      regSyncFile.AddItem(item)

      item.ValueName = "Menstruation"
      regSyncFile.AddItem(item)

      ' Writes the listed entries to regsync.txt in the application's startup folder.
      regSyncFile.SaveToFile()
      regSyncFile = Nothing
   End Sub
#End Region
End Class
