Imports NGTrace2

''' <summary>
''' Checks the path from the emulated PCD's memory file through PG5Gateway into NGTraceConfig and
''' the ring reader, and through the main form into the data grid and the online editor. Each test
''' first calls UsePcd, directly or through ConnectMainForm. UsePcd writes the memory lines to a
''' fresh file and makes a settings file on R 100 that OpenGateway or the form then reads, so it
''' must come first. The shared Memory array describes an NGT2 header at DB 4000 followed by five
''' records of two items. Two tests append register lines to it. IsPG5AddOn is a global shared with
''' the other test classes, so the add-on test resets it in a Finally block.
''' </summary>
Public Class PcdTests

    ' An NGT2 header: DB length 26 (five records of two items), 7 records written, pointer 2,
    ' command 0, serial number 0x12345678 in items 10 and 11.
    Private ReadOnly Memory() As String = {"STATUS RUN", "SYSTEMNAME PCD3.M5540", "FIRMWARE 1.28.16", StartRegister, "DB 4000 SIZE 26",
                                           "DB 4000 = 'NGT2' 'BOIL' 1 26 7 2 0 5 0 0 305419896 0",
                                           "DB 4000 16 = 10 11 20 21 30 31 40 41 50 51"}

    <Fact>
    Public Sub OpenReadsTheNgt2HeaderAndThePcdInformation()
        ' UsePcd must run before the configuration is read, because it sets SettingFileName, which
        ' OpenGateway passes to ReadConfig.
        UsePcd(Memory)
        Dim cfg As New NGTraceConfig
        OpenGateway(cfg)

        Assert.True(cfg.ChannelReady)
        Assert.Equal(4000, cfg.DataBlock.Address)
        Assert.Equal("NGT2", cfg.DataBlock.TraceVersion)
        Assert.Equal("BOIL", cfg.DataBlock.ApplicationKey)
        ' RecordIndex is where the records begin: the header takes 16 items, and 16 plus five
        ' records of two items gives the DB length 26.
        Assert.Equal(16, cfg.DataBlock.RecordIndex)
        Assert.Equal(7, cfg.DataBlock.TotalRecords)
        ' The serial number comes from item 10 of the header; 305419896 is the decimal form of
        ' 0x12345678.
        Assert.Equal(305419896L, cfg.PCDSerialNumber)
        Assert.Equal("PCD3.M5540", cfg.PCD.SystemName)
        Assert.Equal("1.28.16", cfg.PCD.Firmware)
    End Sub

    <Fact>
    Public Sub OpenReadsTheNgt3HeaderWithItsStringLengthsAndMaxima()
        ' String 3 is 128 characters long; items 19 to 21 hold the maxima of X, Y1 and Y2.
        UsePcd({"STATUS RUN", StartRegister, "DB 4000 SIZE 26",
                "DB 4000 = 'NGT3' 'BOIL' 1 26 0 0 0x80000000 5 0 0 0 0 2 1 0 0 0 0 0 500 600 700 0 0"})
        Dim cfg As New NGTraceConfig
        OpenGateway(cfg)
        Assert.Equal("NGT3", cfg.DataBlock.TraceVersion)
        Assert.Equal(128, cfg.DataBlock.StringLenght3)
        Assert.Equal(2 + 31, cfg.DataBlock.EffRecordLength)
        Assert.Equal({500, 600, 700}, {cfg.DataBlock.MaxValueX, cfg.DataBlock.MaxValueY1, cfg.DataBlock.MaxValueY2})
        ' The buffer learns the string lengths from the configuration passed to SetConfig, so
        ' SetConfig has to come before getStringLen.
        Dim buffer As New DataBuffer(2, Now, "test")
        buffer.SetConfig(cfg)
        Assert.Equal(128, buffer.getStringLen(3))
    End Sub

    <Fact>
    Public Sub SettingsFileWithAnotherExtensionLeavesTheDriverUnset()
        UsePcd(Memory)
        ' Only the extension changes, so the file stays in the temporary folder that UsePcd made.
        SettingFileName = Path.ChangeExtension(SettingFileName, "txt")
        File.WriteAllText(SettingFileName, "")
        ' Making the gateway reads the connection settings of SettingFileName.
        Dim gate As New PG5Gateway(New NGTraceConfig)
        ' The file is still empty after the gateway is made, so its constructor wrote no
        ' connection keys into a settings file with another extension.
        Assert.Equal("", File.ReadAllText(SettingFileName))
    End Sub

    <Fact>
    Public Sub StartRegisterWithoutTheDMarkIsRefused()
        ' The appended line gives R 100 the plain value 4000, without the D mark that
        ' StartRegister carries.
        UsePcd(Memory.Concat({"R 100 = 4000"}).ToArray)
        Dim cfg As New NGTraceConfig
        ' ReadConfig is called here by hand instead of through OpenGateway, because OpenGateway
        ' asserts that OpenPG5 succeeds.
        cfg.ReadConfig(SettingFileName)
        Dim gate As New PG5Gateway(cfg)
        Assert.False(gate.OpenPG5())
        Assert.False(cfg.ChannelReady)
    End Sub

    <Fact>
    Public Sub RingIsReadAcrossItsEndInRecordOrder()
        UsePcd(Memory)
        Dim cfg As New NGTraceConfig
        Dim gate As PG5Gateway = OpenGateway(cfg)
        cfg.DataBlock.LastRecordPointer = 3
        cfg.DataBlock.LastTotalRecords = 4

        ' The delta follows the pointer, not the counter. Going from the last pointer 3 to the
        ' current pointer 2 in a ring of five records gives 2 - 3 + 5 = 4, while the counters
        ' would give 7 - 4 = 3.
        Dim iRecords As Integer = gate.getPtrDelta(cfg.DataBlock.RecordPointer)
        Assert.Equal(4, iRecords)
        Dim data() As Integer = Nothing
        Assert.True(gate.ReadDBData(iRecords, data))
        ' Records 3 and 4 come before records 0 and 1, two items each, so reading across the end
        ' of the ring keeps record order.
        Assert.Equal({40, 41, 50, 51, 10, 11, 20, 21}, data)

        ' A counter that went back (the PCD cleared its buffer) counts from the first record.
        cfg.DataBlock.LastTotalRecords = 9
        ' A last total of 9 is above the current 7, so the count starts again at record 0 and runs
        ' up to the current pointer 2.
        Assert.Equal(2, gate.getPtrDelta(cfg.DataBlock.RecordPointer))
    End Sub

    <Fact>
    Public Sub ConnectAndStartPutTheDecodedRecordsIntoTheBuffer()
        Dim frm As frmControl = ConnectMainForm(Memory)
        Assert.Equal("Disconnect", frm.btnConnect.Text)

        Dim grid As DataGridView = CType(frm.ActiveContainer.TabDataGrid.Controls(0), frmDataGrid).dgvValues
        ' Records reach the grid through the form's timers, so the test pumps messages until three
        ' rows exist, for at most five seconds.
        WaitFor(Function() grid.Rows.Count >= 3)

        ' The message row of the start, then records 0 and 1 of the ring, temperature in tenths.
        Assert.Equal(3, grid.Rows.Count)
        ' Temperature is formatted with %1d, so the first item of record 0, 10, shows as 1.0;
        ' pressure in row 2 is the second item of record 1, 21.
        Assert.Equal("1.0", grid.Rows(1).Cells("Temperature").Value)
        Assert.Equal("21", grid.Rows(2).Cells("Pressure").Value)
        frm.btnConnect.PerformClick()
        Assert.Equal("Connect", frm.btnConnect.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub AddOnConnectTakesTheOnlineSettingsOfTheDevice()
        Try
            ' In add-on mode the settings file's own [GoOnline] keys are not read: the device
            ' folder's <device>.5hw holds the connection.
            Dim frm As frmControl = ConnectMainForm(Memory, Sub()
                                                                Dim sDevice As String = Path.GetDirectoryName(SettingFileName)
                                                                File.WriteAllLines(Path.Combine(sDevice, Path.GetFileName(sDevice) & ".5hw"), {"[GoOnline]", "Channel=SOCKET", "DeviceName=127.0.0.1", "AutoStation=1"})
                                                                ' IsPG5AddOn is set inside prepare, after UsePcd has
                                                                ' set it to False, so the form connects in add-on
                                                                ' mode.
                                                                IsPG5AddOn = True
                                                            End Sub)
            Dim grid As DataGridView = CType(frm.ActiveContainer.TabDataGrid.Controls(0), frmDataGrid).dgvValues
            WaitFor(Function() grid.Rows.Count >= 3)
            Assert.Equal(3, grid.Rows.Count)
            ' The settings read are written back into the device's .5hw.
            Dim sDeviceDir As String = Path.GetDirectoryName(SettingFileName)
            Assert.Equal("0", ReadIniFile(Path.Combine(sDeviceDir, Path.GetFileName(sDeviceDir) & ".5hw"), "GoOnline", "Station"))
            frm.btnConnect.PerformClick()
            Assert.Equal("Connect", frm.btnConnect.Text)
            frm.Close()
        Finally
            ' IsPG5AddOn is shared by every test, and tests that never call UsePcd would otherwise
            ' start in add-on mode.
            IsPG5AddOn = False
        End Try
    End Sub

    <Fact>
    Public Sub PauseRunAndStopChangeTheTraceAsTheButtonsShow()
        Dim frm As frmControl = ConnectMainForm(Memory)
        ' ConnectMainForm presses Connect, which starts the trace, so the form is Running before
        ' any other button is pressed.
        Assert.Equal(frmControl.TraceStatuses.Running, frm.TraceStatus)
        frm.btnRunPause.PerformClick()
        Assert.Equal({"Paused", "Run"}, {frm.TraceStatus.ToString, frm.btnRunPause.Text})
        frm.btnRunPause.PerformClick()
        Assert.Equal({"Running", "Pause"}, {frm.TraceStatus.ToString, frm.btnRunPause.Text})

        frm.btnStop.PerformClick()
        Assert.Equal(frmControl.TraceStatuses.Stopped, frm.TraceStatus)
        ' After Stop, only the Start button is enabled, and its text reads Start.
        Assert.Equal({"Start", "True", "False", "False"}, {frm.btnStart.Text, CStr(frm.btnStart.Enabled), CStr(frm.btnRunPause.Enabled), CStr(frm.btnStop.Enabled)})
        Dim grid As DataGridView = CType(frm.ActiveContainer.TabDataGrid.Controls(0), frmDataGrid).dgvValues
        ' Stopping adds a message row at the end of the grid, and its text appears in the
        ' Temperature cell.
        Assert.Equal("Stopped by user", grid.Rows(grid.Rows.Count - 1).Cells("Temperature").Value)
        frm.btnConnect.PerformClick()
        frm.Close()
    End Sub

    <Fact>
    Public Sub StandardBufferStopsAtTheUserLevelOfItsDescriptionFile()
        Dim sLibrary As String = Path.Combine(NewTempDir(), "NGTrace")
        Dim frm As frmControl = Nothing
        CloseDialogsDuring(
            Sub() frm = ConnectMainForm(Memory, Sub()
                                                    ' The description of the PCD's application key BOIL, encrypted as -cpt does it.
                                                    Directory.CreateDirectory(sLibrary)
                                                    ' PG5LibsDir is set to the parent of sLibrary, the
                                                    ' folder named NGTrace that holds the description
                                                    ' file.
                                                    PG5LibsDir = Path.GetDirectoryName(sLibrary)
                                                    File.WriteAllLines(Path.Combine(sLibrary, "BOIL." & ClearDescriptionFile),
                                                                       {"[NGTRACE]", "App=BOIL", "HeaderLenght=16", "CounterIndex=4", "RecordLenght=2", "[DRIVER]", "Title=Boiler", "Level=1"})
                                                    Assert.True(New ClassCrypto().CryptFile(Path.Combine(sLibrary, "BOIL." & ClearDescriptionFile), ""))
                                                    ' UserBuffer 0 selects the Standard buffer, whose
                                                    ' description file for BOIL asks for Level 1.
                                                    WriteIniFile(SettingFileName, "NGTrace", "UserBuffer", "0")
                                                    WriteIniFile(SettingFileName, "CONNECTION", "StartReg", "100")
                                                End Sub))
        ' The user level stays 0, below the file's Level 1, so the buffer is refused and the
        ' reason goes to the log beside the base settings file.
        Assert.Equal(0, UserLevel)
        Assert.Contains("Insufficient user level for Standard buffer: 0, required by file: 1", File.ReadAllText(Path.Combine(Path.GetDirectoryName(BaseSettingsFileName), "NGTrace2.log")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub EditOnlineReadsAndWritesTheRegister()
        Dim frm As frmControl = ConnectMainForm(Memory.Concat({"R 110 = 7"}).ToArray)
        ' The editor is given only the media R 110; the value 7 it shows comes from the line
        ' appended to the memory file.
        Dim editor As New frmEditOnline(New PCDMedia("R 110"))
        editor.Show()
        WaitFor(Function() editor.txbOnlineValue.Text = "7")
        Assert.Equal("7", editor.txbOnlineValue.Text)

        editor.txbNewValue.Text = "42"
        editor.btnWrite.PerformClick()
        ' The write appends a new line for R 110 to the memory file, so the file's last line
        ' carries the new value.
        Assert.Equal("R 110 = 42", File.ReadAllLines(Environment.GetEnvironmentVariable("NGTRACE_PCD_MEMORY")).Last)
        editor.Close()
        frm.Close()
    End Sub

End Class
