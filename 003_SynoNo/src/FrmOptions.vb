' Options form for cycle settings. On load it fills the controls from three sources: the one-line
' AC.txt file in MyPath, the values under the QUARAREN registry key, and the shared appearance
' globals. Fixed fallbacks replace any of these that are absent or zero. On close,
' FrmOptions_Closing validates the input and sets myDataIsSaved, and the separately attached
' FrmOptions_Cancel keeps the form open while that flag is False. A close that passes validation
' writes the average to AC.txt and the other settings to the registry and globals, then lists the
' four cycle value names in regsync.txt.
Imports System.IO

Public Class FrmOptions
    'This member will be raised when the form is about to close
    'We can choose there to abort the form
    Private myDataIsSaved As Boolean
    ''' <summary>
    ''' Cycle settings held as text between the reading methods and the Load handler that puts them
    ''' into the controls; AvCycle holds the whole number read from AC.txt, converted to text.
    ''' </summary>
    Dim AvCycle As String
    Dim MinCycle As String
    Dim MaxCycle As String
    Dim Ovulation As String
    Dim Menstruation As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'OtherInitialize code placed after the call to InitializeComponent
        OtherInitialize()
    End Sub

    Private Sub OtherInitialize()
        ' The cancel decision depends on FrmOptions_Closing having already set myDataIsSaved
        ' during the same Closing event, so both handlers must stay attached to this event.
        AddHandler Closing, AddressOf FrmOptions_Cancel

        'Set the data to saved status when forms is loaded
        myDataIsSaved = False
        ' FrmOptions_Cancel refuses to close only while this flag is False. FrmOptions_Closing
        ' leaves it False when its checks reject the input.
        myDataIsSaved = True
    End Sub

    'The Cancel event handler, running each time the form is closed.
    Protected Sub FrmOptions_Cancel(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        'User wants to close the form, check if it is safe
        If myDataIsSaved = False Then
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub

    Private Sub FrmOptions_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CycleFrom As Integer = 0

        'Av Cycle
        Call AverageReading()
        NumAverage.Text = AvCycle

        'MIN Cycle
        For CycleFrom = 18 To 28
            CmbMin.Items.Add(CycleFrom)
        Next

        'MAX Cycle
        For CycleFrom = 28 To 45
            CmbMax.Items.Add(CycleFrom)
        Next
        'MIN/MAX range cycle
        Call MinMaxReading()
        CmbMin.SelectedItem = CType(MinCycle, Integer)
        CmbMax.SelectedItem = CType(MaxCycle, Integer)

        'Lut days
        NumOvulation.Text = Ovulation

        'Menstruation days
        NumMenstruation.Text = Menstruation

        'Background color
        Call Populate_CmbBack()
        'We icons type
        Call Populate_CmbIcons()
        'Load form font
        Call SetChFont()
        Call CheckForAbnormalIntervals()
    End Sub

    Private Sub AverageReading()
        ' The first line is read as a whole number; with no file the average falls back to 28, the
        ' same value the reset menu and the empty-field check use.
        If File.Exists(MyPath & "\AC.txt") Then
            Dim objReader As StreamReader = File.OpenText(MyPath & "\AC.txt")
            AvCycle = CType(objReader.ReadLine(), Integer)
            objReader.Close()
        Else : AvCycle = 28
        End If
    End Sub

    Private Sub MinMaxReading()
        Try
            Dim myKey As OpenNETCF.Win32.RegistryKey
            ' Opened read-only; if the key does not exist, myKey is Nothing and the first GetValue
            ' throws, so the Catch sets all four defaults together.
            myKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\EVRAFEN\QUARAREN", False)
            MinCycle = CType(myKey.GetValue("MinCycle"), String)
            MaxCycle = CType(myKey.GetValue("MaxCycle"), String)
            Ovulation = CType(myKey.GetValue("Ovulation"), String)
            Menstruation = CType(myKey.GetValue("Menstruation"), String)

            myKey.Dispose()
        Catch ex As Exception
            MinCycle = "22"
            MaxCycle = "35"
            Ovulation = "14"
            Menstruation = "5"
        End Try

        ' A value missing from an existing key comes back as Nothing, which converts to 0 here, so
        ' it takes the default just as a stored 0 does; for example, no MaxCycle value gives 35.
        If CType(MinCycle, Double) = 0 Then MinCycle = "22"
        If CType(MaxCycle, Double) = 0 Then MaxCycle = "35"
        If CType(Ovulation, Double) = 0 Then Ovulation = "14"
        If CType(Menstruation, Double) = 0 Then Menstruation = "5"
    End Sub

    ''' <summary>
    ''' Checks run in the order average, ovulation, menstruation, then range, and the first failure
    ''' shows a message and exits with the flag still False; only full success persists the form's
    ''' settings.
    ''' </summary>
    Private Sub FrmOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim MinC As Integer
        Dim MaxC As Integer
        Dim Ovul As String
        Dim Menstr As String

        'Average Cycle
        Dim AC As String = NumAverage.Text
        'OVulation Value
        Ovul = NumOvulation.Text
        'Menstruation Days
        Menstr = NumMenstruation.Text

        ' Set again only once every check has passed.
        myDataIsSaved = False
        Try
            If AC = "" Then
                MessageBox.Show("The average cycle can't contain an empty value.", "Girl's best friend", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Error, _
                          MessageBoxDefaultButton.Button1)
                ' The emptied field is refilled with its default, so the user sees a usable value
                ' on the next close attempt.
                NumAverage.Text = 28
                myDataIsSaved = False
                Exit Sub
            ElseIf Ovul = "" Then
                MessageBox.Show("The period between the ovulation and the end of cycle can't contain an empty value.", "Girl's best friend", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Error, _
                          MessageBoxDefaultButton.Button1)
                NumOvulation.Text = 14
                myDataIsSaved = False
                Exit Sub
            ElseIf Menstr = "" Then
                MessageBox.Show("The menstruation period can't contain an empty value.", "Girl's best friend", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Error, _
                          MessageBoxDefaultButton.Button1)
                NumMenstruation.Text = 5
                myDataIsSaved = False
                Exit Sub

            ElseIf AC > CmbMax.SelectedItem Or AC < CmbMin.SelectedItem Then
                MessageBox.Show("The average cycle value be between the max and the min values.", "Girl's best friend", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Error, _
                          MessageBoxDefaultButton.Button1)
                myDataIsSaved = False
                Exit Sub
            Else
                myDataIsSaved = True
                'NEW Average to text file
                If File.Exists(MyPath & "\AC.txt") Then
                    ' The file is deleted before AppendText so that it holds a single line.
                    ' AverageReading reads only the first line.
                    File.Delete(MyPath & "\AC.txt")
                End If
                Dim Stream As StreamWriter = File.AppendText(MyPath & "\AC.txt")
                ' Converting to Integer rounds a fractional entry, so 30.6 is stored as 31, and
                ' dividing by 1 leaves that whole number unchanged.
                Stream.WriteLine(CType(AC, Integer) \ 1)
                Stream.Close()
            End If

        Catch ex As Exception
            ' An error raised after the flag became True, such as a failed file write, is shown
            ' but does not stop the registry and appearance saves below.
            MessageBox.Show(ex.Message)
            ' An average that is not a number fails its range check here, before the flag is set.
            If Not myDataIsSaved Then Exit Sub
        End Try

        MinC = CmbMin.SelectedItem
        MaxC = CmbMax.SelectedItem

        Try
            Dim MyKey As OpenNETCF.Win32.RegistryKey
            ' CreateSubKey opens the key or creates it, so saving works even when MinMaxReading
            ' found no key; ovulation and menstruation are stored as the text typed, checked only
            ' for being empty.
            MyKey = OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\EVRAFEN\QUARAREN")
            MyKey.SetValue("MinCycle", CType(MinC, String))
            MyKey.SetValue("MaxCycle", CType(MaxC, String))
            MyKey.SetValue("Ovulation", Ovul)
            MyKey.SetValue("Menstruation", Menstr)
            MyKey.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        'SAVE SETTINGS
        'Background color
        Dim BackGroundStyle As ListItem = CmbBack.SelectedItem
        ' List IDs 1 to 3 map to BackgroundType values here and back to SelectedIndex (ID minus
        ' one) in Populate_CmbBack, so the two mappings must change together.
        RegistryModule.SetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "BackColor", CType(BackGroundStyle.ID, String), REG_SZ)
        Select Case BackGroundStyle.ID
            Case 1
                BackGroundColor = BackgroundType.None
            Case 2
                BackGroundColor = BackgroundType.Blue
            Case 3
                BackGroundColor = BackgroundType.Green
        End Select

        'We icons type
        Dim IconsStyle As ListItem = CmbIcons.SelectedItem
        ' Same ID scheme as the background: 1 is Classic, 2 is Careful, 3 is Butterfly.
        RegistryModule.SetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "IconsSet", CType(IconsStyle.ID, String), REG_SZ)
        Select Case IconsStyle.ID
            Case 1
                IconsSet = IconsSetType.Classic
            Case 2
                IconsSet = IconsSetType.Careful
            Case 3
                IconsSet = IconsSetType.Butterfly
        End Select

        'Set Font
        If ChFont.Checked = True Then
            ' The registry FontStyle value is 1 for bold and 2 for regular; SetChFont reads the
            ' wFont global, not this value.
            RegistryModule.SetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "FontStyle", "1", REG_SZ)
            wFont = FontStyle.Bold
        Else
            wFont = FontStyle.Regular
            RegistryModule.SetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\EVRAFEN\QUARAREN", "FontStyle", "2", REG_SZ)
        End If

        ' Reached only after validation passed, since every rejection above exits earlier.
        Call SaveRegValuesToSyncFile()
        Call CopyFilesToHomeDir()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim RST As Integer
        RST = _
        MessageBox.Show("Are you sure you want to reset settings to defaults?", "Girl's best friend", _
                          MessageBoxButtons.YesNo, _
                          MessageBoxIcon.Question, _
                          MessageBoxDefaultButton.Button2)
        ' The default button is No. Only the cycle controls are reset, to the same values used as
        ' fallbacks on load, and nothing is stored until the form next closes with valid input.
        If RST = DialogResult.Yes Then
            CmbMin.SelectedItem = 22
            CmbMax.SelectedItem = 35
            NumOvulation.Text = "14"
            NumMenstruation.Text = "5"
            NumAverage.Text = "28"
        End If

    End Sub

    Private Sub Populate_CmbBack()
        CmbBack.Items.Clear()
        ' Items are added in ID order so that SelectedIndex always equals ID minus one.
        Dim NoneSetList As New ListItem("None", 1)
        CmbBack.Items.Add(NoneSetList)
        Dim BlueSetList As New ListItem("Gradient blue", 2)
        CmbBack.Items.Add(BlueSetList)
        Dim GreenSetList As New ListItem("Gradient green", 3)
        CmbBack.Items.Add(GreenSetList)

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
        Dim ClassicSetList As New ListItem("Classic", 1)
        CmbIcons.Items.Add(ClassicSetList)
        ' The display names Flowers and Sky stand for the Careful and Butterfly sets used in the
        ' Select Case blocks.
        Dim CarefulSetList As New ListItem("Flowers", 2)
        CmbIcons.Items.Add(CarefulSetList)
        Dim BfSetList As New ListItem("Sky", 3)
        CmbIcons.Items.Add(BfSetList)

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
        ' The checkbox reflects the wFont global, which FrmOptions_Closing sets alongside the
        ' registry FontStyle value.
        If wFont = FontStyle.Bold Then
            ChFont.Checked = True
        Else
            ChFont.Checked = False
        End If
    End Sub

    Private Sub SaveRegValuesToSyncFile()
        Dim MyRegString As RegistrySyncro.RegKey
        Dim SyncFile As String = MyPath & "\regsync.txt"
        Dim ThisRegSync As New RegistrySyncro.RegistrySync(SyncFile)

        ' Only the four cycle value names under this key are listed, not the background, icon or
        ' font values; the same RegKey variable is reused with a new ValueName before each
        ' AddItem.
        MyRegString.Key = "SOFTWARE\EVRAFEN\QUARAREN"
        MyRegString.ValueName = "MinCycle"
        ThisRegSync.AddItem(MyRegString)
        MyRegString.ValueName = "MaxCycle"
        ThisRegSync.AddItem(MyRegString)
        MyRegString.ValueName = "Ovulation"
        ThisRegSync.AddItem(MyRegString)
        MyRegString.ValueName = "Menstruation"
        ThisRegSync.AddItem(MyRegString)

        'Save to file
        ThisRegSync.SaveToFile()
        ThisRegSync = Nothing
    End Sub
End Class
