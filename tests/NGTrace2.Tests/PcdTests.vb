Imports NGTrace2

Public Class PcdTests

    ' An NGT2 header: DB length 26 (five records of two items), 7 records written, pointer 2,
    ' command 0, serial number 0x12345678 in items 10 and 11.
    Private ReadOnly Memory() As String = {"STATUS RUN", "SYSTEMNAME PCD3.M5540", "FIRMWARE 1.28.16", StartRegister, "DB 4000 SIZE 26",
                                           "DB 4000 = 'NGT2' 'BOIL' 1 26 7 2 0 5 0 0 305419896 0",
                                           "DB 4000 16 = 10 11 20 21 30 31 40 41 50 51"}

    <Fact>
    Public Sub OpenReadsTheNgt2HeaderAndThePcdInformation()
        UsePcd(Memory)
        Dim cfg As New NGTraceConfig
        OpenGateway(cfg)

        Assert.True(cfg.ChannelReady)
        Assert.Equal(4000, cfg.DataBlock.Address)
        Assert.Equal("NGT2", cfg.DataBlock.TraceVersion)
        Assert.Equal("BOIL", cfg.DataBlock.ApplicationKey)
        Assert.Equal(16, cfg.DataBlock.RecordIndex)
        Assert.Equal(7, cfg.DataBlock.TotalRecords)
        Assert.Equal(305419896L, cfg.PCDSerialNumber)
        Assert.Equal("PCD3.M5540", cfg.PCD.SystemName)
        Assert.Equal("1.28.16", cfg.PCD.Firmware)
    End Sub

    <Fact>
    Public Sub StartRegisterWithoutTheDMarkIsRefused()
        UsePcd(Memory.Concat({"R 100 = 4000"}).ToArray)
        Dim cfg As New NGTraceConfig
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

        Dim iRecords As Integer = gate.getPtrDelta(cfg.DataBlock.RecordPointer)
        Assert.Equal(4, iRecords)
        Dim data() As Integer = Nothing
        Assert.True(gate.ReadDBData(iRecords, data))
        Assert.Equal({40, 41, 50, 51, 10, 11, 20, 21}, data)

        ' A counter that went back (the PCD cleared its buffer) counts from the first record.
        cfg.DataBlock.LastTotalRecords = 9
        Assert.Equal(2, gate.getPtrDelta(cfg.DataBlock.RecordPointer))
    End Sub

    <Fact>
    Public Sub CommandWordIsResetInThePcd()
        Dim sMemory As String = UsePcd(Memory.Concat({"DB 4000 8 = 2"}).ToArray)
        Dim cfg As New NGTraceConfig
        Dim gate As PG5Gateway = OpenGateway(cfg)
        Assert.Equal(2, cfg.PCDCommand)

        Assert.True(gate.resetPCDCommand())
        Assert.Equal("DB 4000 8 = 0", File.ReadAllLines(sMemory).Last)
        gate.ReadDBHeader()
        Assert.Equal(0, cfg.PCDCommand)
    End Sub

    <Fact>
    Public Sub ConnectAndStartPutTheDecodedRecordsIntoTheBuffer()
        Dim frm As frmControl = ConnectMainForm(Memory)
        Assert.Equal("Disconnect", frm.btnConnect.Text)

        Dim grid As DataGridView = CType(frm.ActiveContainer.TabDataGrid.Controls(0), frmDataGrid).dgvValues
        WaitFor(Function() grid.Rows.Count >= 3)

        ' The message row of the start, then records 0 and 1 of the ring, temperature in tenths.
        Assert.Equal(3, grid.Rows.Count)
        Assert.Equal("1.0", grid.Rows(1).Cells("Temperature").Value)
        Assert.Equal("21", grid.Rows(2).Cells("Pressure").Value)
        frm.btnConnect.PerformClick()
        Assert.Equal("Connect", frm.btnConnect.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub AddOnConnectTakesTheOnlineSettingsOfTheDevice()
        Global.NGTrace2.My.MyProject.Forms.frmControl = Nothing
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        UsePcd(Memory)
        ' In add-on mode the settings file's own [GoOnline] keys are not read: the device folder's
        ' <device>.5hw holds the connection.
        Dim sDevice As String = Path.GetDirectoryName(SettingFileName)
        File.WriteAllLines(Path.Combine(sDevice, Path.GetFileName(sDevice) & ".5hw"), {"[GoOnline]", "Channel=SOCKET", "DeviceName=127.0.0.1", "AutoStation=1"})
        IsPG5AddOn = True
        Try
            frm.Show()
            frm.btnConnect.PerformClick()
            Dim grid As DataGridView = CType(frm.ActiveContainer.TabDataGrid.Controls(0), frmDataGrid).dgvValues
            WaitFor(Function() grid.Rows.Count >= 3)
            Assert.Equal(3, grid.Rows.Count)
            frm.btnConnect.PerformClick()
            Assert.Equal("Connect", frm.btnConnect.Text)
            frm.Close()
        Finally
            IsPG5AddOn = False
        End Try
    End Sub

    <Fact>
    Public Sub EditOnlineReadsAndWritesTheRegister()
        Dim frm As frmControl = ConnectMainForm(Memory.Concat({"R 110 = 7"}).ToArray)
        Dim editor As New frmEditOnline(New PCDMedia("R 110"))
        editor.Show()
        WaitFor(Function() editor.txbOnlineValue.Text = "7")
        Assert.Equal("7", editor.txbOnlineValue.Text)

        editor.txbNewValue.Text = "42"
        editor.btnWrite.PerformClick()
        Assert.Equal("R 110 = 42", File.ReadAllLines(Environment.GetEnvironmentVariable("NGTRACE_PCD_MEMORY")).Last)
        editor.Close()
        frm.Close()
    End Sub

End Class
