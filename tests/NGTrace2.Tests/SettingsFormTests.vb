Imports NGTrace2

''' <summary>
''' Drives frmConfiguration and frmViewConfiguration on a fresh settings file and reads back the INI
''' keys that Save writes. NewSettingsFile points the global SettingFileName at a new file in a
''' temporary folder and fills it through initConfigFile, so the forms write there. Dialogs the
''' forms raise are closed by CloseDialogsDuring, whose returned titles also count the error
''' messages a save shows. Tests that change shared state, such as the base settings file, the
''' PUBLIC variable or the PG5 globals, put it back in Finally blocks.
''' </summary>
Public Class SettingsFormTests

    Private Function NewSettingsFile() As String
        ' SettingFileName is the shared global that the forms save to, so each test gets its own
        ' folder through NewTempDir.
        SettingFileName = Path.Combine(NewTempDir(), "Settings.ngtr")
        Dim cfg As New NGTraceConfig
        cfg.initConfigFile(BufferTypes.User, SettingFileName, False, New PCDMedia)
        Return SettingFileName
    End Function

    <Fact>
    Public Sub EditSettingsSavesTheConnectionAndRefusesAnInvalidIpAddress()
        Dim sFile As String = NewSettingsFile()
        Dim cfg As New NGTraceConfig
        cfg.ReadConfig(sFile)
        Dim form As New frmConfiguration(cfg)
        ' Under Mono the lookup of installed PG5 versions reports an error box.
        CloseDialogsDuring(Sub() form.Show())
        ' The first address has an octet above 255 and the second has letters in place of dots;
        ' each save must show exactly one message.
        For Each sAddress As String In {"300.1.1.1", "127a0b0c1"}
            form.txbIPAddress.Text = sAddress
            Assert.Single(CloseDialogsDuring(Sub() form.btnSave.PerformClick()))
        Next
        ' Neither refused save wrote its address, so DeviceName still holds the value the new file
        ' started with.
        Assert.Equal("192.168.1.20", ReadIniFile(sFile, "GoOnline", "DeviceName"))

        form.txbIPAddress.Text = "127.0.0.1"
        form.txbExportFile.Text = "/data/Trace.xlsx"
        ' Where no PG5 version is chosen, a message says so and the other settings are saved.
        CloseDialogsDuring(Sub() form.btnSave.PerformClick())
        Assert.Equal("127.0.0.1", ReadIniFile(sFile, "GoOnline", "DeviceName"))
        ' Saving an IP address also writes SOCKET as the channel.
        Assert.Equal("SOCKET", ReadIniFile(sFile, "GoOnline", "Channel"))
        Assert.Equal("/data/Trace.xlsx", ReadIniFile(sFile, "CONNECTION", "ExportFile"))
    End Sub

    <Fact>
    Public Sub EditSettingsKeepsUnsavedChoicesWhenTheConnectionModeChanges()
        Dim sFile As String = NewSettingsFile()
        Dim cfg As New NGTraceConfig
        cfg.ReadConfig(sFile)
        Dim form As New frmConfiguration(cfg)
        CloseDialogsDuring(Sub() form.Show())
        form.ckbAutoConnect.Checked = True
        form.ckbAutoStation.Checked = False
        form.txbSBusAddress.Text = "7"
        ' USB is chosen after the other fields are set, which checks that changing the mode keeps
        ' them.
        form.rbtUsb.Checked = True
        Assert.Equal({"True", "7"}, {CStr(form.ckbAutoConnect.Checked), form.txbSBusAddress.Text})

        CloseDialogsDuring(Sub() form.btnSave.PerformClick())
        ' AutoStation is 0 because its box was cleared, the station 7 is kept, and USB is written
        ' as S-Bus USB.
        Assert.Equal({"1", "S-Bus USB", "0", "7"}, {ReadIniFile(sFile, "CONNECTION", "AutoConnect"), ReadIniFile(sFile, "GoOnline", "Channel"),
                                                    ReadIniFile(sFile, "GoOnline", "AutoStation"), ReadIniFile(sFile, "GoOnline", "Station")})
    End Sub

    <Fact>
    Public Sub EditSettingsListsAnInstalledPG5AndSavesItsVersion()
        ' A PG5 installation in the user profile: its PG5Global.ini names the folder of Spm52.exe.
        Dim sLocalDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "SBC", "PG5_21", "LocalDir")
        Directory.CreateDirectory(sLocalDir)
        ' AppsDir has to be a full path, so the stub PG5 folder is reached from the test binaries'
        ' folder and resolved by GetFullPath below.
        Dim sAppsDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/PG5/PG5 V2.1.100")
        File.WriteAllLines(Path.Combine(sLocalDir, "PG5Global.ini"), {"[Global]", "AppsDir=" & Path.GetFullPath(sAppsDir)})
        ' A second installation of the same version, as a dongle version's folder holds it.
        Dim sSecondDir As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(sLocalDir)), "PG5_$21", "LocalDir")
        Directory.CreateDirectory(sSecondDir)
        File.Copy(Path.Combine(sLocalDir, "PG5Global.ini"), Path.Combine(sSecondDir, "PG5Global.ini"), True)
        ' The default main form is made first, so it has chosen the base settings file before the
        ' PG5 key is read.
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        Dim sBefore As String = ReadIniFile(BaseSettingsFileName, "StandAlone", "PG5")
        Dim cfg As New NGTraceConfig
        cfg.ReadConfig(NewSettingsFile())
        Dim form As New frmConfiguration(cfg)
        CloseDialogsDuring(Sub() form.Show())
        Try
            ' Both installations are listed, as two entries with the same text.
            Assert.Equal({"PG5 2.1.100", "PG5 2.1.100"}, form.cmbPG5Version.Items.Cast(Of Object).Select(Function(v) form.cmbPG5Version.GetItemText(v)))
            form.cmbPG5Version.SelectedIndex = 0
            form.btnSave.PerformClick()
            ' The chosen version 2.1.100 is stored in the base settings with its dots dropped, as
            ' 21100.
            Assert.Equal("21100", ReadIniFile(BaseSettingsFileName, "StandAlone", "PG5"))
        Finally
            WriteIniFile(BaseSettingsFileName, "StandAlone", "PG5", sBefore)
            ' The parent of sSecondDir is the PG5_$21 folder, which is removed along with its
            ' LocalDir.
            Directory.Delete(Path.GetDirectoryName(sSecondDir), True)
        End Try
    End Sub

    <Fact>
    Public Sub PG5VersionWithABuildAbove500FindsItsOwnGlobalIni()
        ' PG5 2.2.700 keeps its settings in $PUBLIC/SBC/PG5 V2.2.7xx.
        Dim sPublic As String = NewTempDir()
        Dim sLocalDir As String = Path.Combine(sPublic, "SBC", "PG5 V2.2.7xx", "LocalDir")
        Directory.CreateDirectory(sLocalDir)
        File.WriteAllLines(Path.Combine(sLocalDir, "PG5Global.ini"), {"[Global]", "AppsDir=/opt/SBC/PG5 V2.2.700", "LibsDir=/opt/SBC/Libs"})
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        ' The PG5 globals are kept, because setPG5StandAlone overwrites them and other tests read
        ' them.
        Dim sBefore() As String = {PG5AppsDir, PG5LibsDir, PG5User, PG5Vers, PG5MainVers}
        Dim sPublicBefore As String = Environment.GetEnvironmentVariable("PUBLIC")
        Environment.SetEnvironmentVariable("PUBLIC", sPublic)
        Try
            ' The argument 22700 yields PG5Vers 2.2.700 and PG5MainVers 22, and AppsDir is read
            ' from the PG5Global.ini under the PUBLIC folder set above.
            Assert.True(frm.setPG5StandAlone("22700"))
            Assert.Equal({"/opt/SBC/PG5 V2.2.700", "2.2.700", "22"}, {PG5AppsDir, PG5Vers, PG5MainVers})
        Finally
            Environment.SetEnvironmentVariable("PUBLIC", sPublicBefore)
            PG5AppsDir = sBefore(0) : PG5LibsDir = sBefore(1) : PG5User = sBefore(2) : PG5Vers = sBefore(3) : PG5MainVers = sBefore(4)
        End Try
    End Sub

    <Fact>
    Public Sub EditViewWritesTheYAxisLimits()
        ' The main form writes the view settings; it is made before the settings file is chosen,
        ' because it chooses its own at start.
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        Dim sFile As String = NewSettingsFile()
        Dim cfg As New NGTraceConfig
        ' cfg is not read from sFile; the view settings reach sFile because SettingFileName names
        ' it.
        Dim form As New frmViewConfiguration(cfg)
        form.Show()
        form.ckbDefineY1.Checked = True
        form.txbY1Min.Text = "-20"
        ' A thousands separator is read as the check reads it.
        form.txbY1Max.Text = "1,000"
        CloseDialogsDuring(Sub() form.btnSave.PerformClick())

        Assert.Equal("1", ReadIniFile(sFile, "View", "GraphY1Override"))
        Assert.Equal("-20", ReadIniFile(sFile, "View", "GraphY1Min"))
        ' The separator is dropped when saved, so 1,000 becomes 1000.
        Assert.Equal("1000", ReadIniFile(sFile, "View", "GraphY1Max"))
        ' Y2 was never checked, so its override is saved as 0.
        Assert.Equal("0", ReadIniFile(sFile, "View", "GraphY2Override"))
    End Sub

End Class
