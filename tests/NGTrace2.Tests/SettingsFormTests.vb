Imports NGTrace2

Public Class SettingsFormTests

    Private Function NewSettingsFile() As String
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
        form.txbIPAddress.Text = "300.1.1.1"
        Assert.Single(CloseDialogsDuring(Sub() form.btnSave.PerformClick()))
        Assert.Equal("192.168.1.20", ReadIniFile(sFile, "GoOnline", "DeviceName"))

        form.txbIPAddress.Text = "127.0.0.1"
        form.txbExportFile.Text = "/data/Trace.xlsx"
        form.btnSave.PerformClick()
        Assert.Equal("127.0.0.1", ReadIniFile(sFile, "GoOnline", "DeviceName"))
        Assert.Equal("SOCKET", ReadIniFile(sFile, "GoOnline", "Channel"))
        Assert.Equal("/data/Trace.xlsx", ReadIniFile(sFile, "CONNECTION", "ExportFile"))
    End Sub

    <Fact>
    Public Sub EditSettingsListsAnInstalledPG5AndSavesItsVersion()
        ' A PG5 installation in the user profile: its PG5Global.ini names the folder of Spm52.exe.
        Dim sLocalDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "SBC", "PG5_21", "LocalDir")
        Directory.CreateDirectory(sLocalDir)
        Dim sAppsDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/PG5/PG5 V2.1.100")
        File.WriteAllLines(Path.Combine(sLocalDir, "PG5Global.ini"), {"[Global]", "AppsDir=" & Path.GetFullPath(sAppsDir)})
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        Dim sBefore As String = ReadIniFile(BaseSettingsFileName, "StandAlone", "PG5")
        Dim cfg As New NGTraceConfig
        cfg.ReadConfig(NewSettingsFile())
        Dim form As New frmConfiguration(cfg)
        CloseDialogsDuring(Sub() form.Show())
        Try
            Assert.Equal("PG5 2.1.100", form.cmbPG5Version.GetItemText(Assert.Single(form.cmbPG5Version.Items)))
            form.cmbPG5Version.SelectedIndex = 0
            form.btnSave.PerformClick()
            Assert.Equal("21100", ReadIniFile(BaseSettingsFileName, "StandAlone", "PG5"))
        Finally
            WriteIniFile(BaseSettingsFileName, "StandAlone", "PG5", sBefore)
        End Try
    End Sub

    <Fact>
    Public Sub EditViewWritesTheYAxisLimits()
        ' The main form writes the view settings; it is made before the settings file is chosen,
        ' because it chooses its own at start.
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        Dim sFile As String = NewSettingsFile()
        Dim cfg As New NGTraceConfig
        Dim form As New frmViewConfiguration(cfg)
        form.Show()
        form.ckbDefineY1.Checked = True
        form.txbY1Min.Text = "-20"
        form.txbY1Max.Text = "80"
        CloseDialogsDuring(Sub() form.btnSave.PerformClick())

        Assert.Equal("1", ReadIniFile(sFile, "View", "GraphY1Override"))
        Assert.Equal("-20", ReadIniFile(sFile, "View", "GraphY1Min"))
        Assert.Equal("80", ReadIniFile(sFile, "View", "GraphY1Max"))
        Assert.Equal("0", ReadIniFile(sFile, "View", "GraphY2Override"))
    End Sub

End Class
