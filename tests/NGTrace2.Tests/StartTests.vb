Imports NGTrace2

''' <summary>
''' Starts the main form in stand-alone and in add-on mode and checks its title, status text, edit
''' button, log and saved window size. Making frmControl writes the log and the base settings file,
''' so both can be checked before the form is shown. The add-on test sets IsPG5AddOn and a license
''' key and creates project and device files around the settings folder, then undoes all of it in
''' Finally.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StandAloneStartShowsMainWindowAndKeepsItsPosition()
        Dim frm As New frmControl
        Dim sDataDir As String = Path.GetDirectoryName(BaseSettingsFileName)
        Assert.Contains("Starting application", File.ReadAllText(Path.Combine(sDataDir, "NGTrace2.log")))
        Assert.True(File.Exists(BaseSettingsFileName))
        Dim cfg As New NGTraceConfig
        ' The settings file is given its default content after the form has chosen it and before
        ' the form is shown.
        cfg.initConfigFile(BufferTypes.User, SettingFileName, False, New PCDMedia)

        frm.Show()
        Application.DoEvents()
        Assert.StartsWith("Standalone", frm.Text)
        Assert.Equal("Ready to connect", frm.tssApplication.Text)
        Assert.False(frm.btnEditBufferConfig.Visible)
        frm.Close()
        ' Closing the form writes its width to the Window section of the base settings file.
        Assert.Equal(CStr(frm.Width), ReadIniFile(BaseSettingsFileName, "Window", "SizeX"))
    End Sub

    <Fact>
    Public Sub AddOnStartShowsProjectAndDeviceAndKeepsTheLicenceLevel()
        IsPG5AddOn = True
        Dim sProject As String = "", sDevice As String = ""
        Try
            Dim frm As New frmControl
            Dim sDataDir As String = Path.GetDirectoryName(SettingFileName)
            sDevice = Path.Combine(sDataDir, "Device1.5hw")
            sProject = Path.Combine(Path.GetDirectoryName(sDataDir), "Project1.saia5pj")
            File.WriteAllText(sDevice, "")
            File.WriteAllText(sProject, "")
            WriteIniFile(BaseSettingsFileName, "General", "LicenseKey", "NGTR-1000-2000-3000-4000")
            Dim cfg As New NGTraceConfig
            cfg.initConfigFile(BufferTypes.User, SettingFileName, False, New PCDMedia)

            frm = New frmControl
            frm.Show()
            Application.DoEvents()
            ' The title joins the project and device file names without their extensions, then the
            ' settings file name, display name and version.
            Assert.Equal("Project1 [Device1] Settings.ngtr - " & DisplayName & " " & DisplayVersion, frm.Text)
            Assert.True(frm.btnEditBufferConfig.Visible)
            ' A license key is stored, yet the user level stays 0.
            Assert.Equal(0, UserLevel)
            frm.Close()
        Finally
            IsPG5AddOn = False
            WriteIniFile(BaseSettingsFileName, "General", "LicenseKey", "")
            File.Delete(sDevice)
            File.Delete(sProject)
        End Try
    End Sub

End Class
