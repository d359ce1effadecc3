Imports NGTrace2

''' <summary>
''' Checks the workbook that exportBuffers writes: a configuration sheet and one sheet per buffer.
''' </summary>
Public Class ExportTests

    ''' <summary>
    ''' The first buffer gets the records (215, 12) and (220, 13), and the second buffer gets (300,
    ''' 20).
    ''' </summary>
    Private Function TwoBufferContainer(ByVal cfg As NGTraceConfig) As frmContainer
        Dim container As New frmContainer
        container.Show()
        container.setConfig(cfg)
        container.addBuffer("first")
        container.newData(cfg, New List(Of Integer) From {215, 12, 220, 13})
        container.addBuffer("second")
        container.newData(cfg, New List(Of Integer) From {300, 20})
        Return container
    End Function

    Private Function Config() As NGTraceConfig
        ' Temperature uses %1d, so 215 is shown as 21.5 and 300 as 30.0, while Pressure's %d shows
        ' its values unchanged.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Temperature,%1d,0,1,0", "1,Long,0,,80,Pressure,%d,0,2,0")
        cfg.Buffer.Title = "Boiler"
        Return cfg
    End Function

    <Fact>
    Public Sub AllBuffersAreWrittenWithTheConfiguration()
        Dim sFile As String = Path.Combine(NewTempDir(), "all.xlsx")
        Assert.True(TwoBufferContainer(Config()).exportBuffers(-1, sFile))

        Dim book = ReadWorkbook(sFile)
        ' -1 exports every buffer, and the sheets are numbered from 0 after the configuration
        ' sheet.
        Assert.Equal({"Configuration", "Buffer_0", "Buffer_1"}, book.Keys)
        Dim conf = book("Configuration")
        ' The configuration sheet lists the settings from row 4 on, a section name or key in
        ' column A and its value in column B.
        Assert.Equal({"[NGTrace]", "Version", "4", "UserBuffer", "1", "[USER_BUFFER]", "Title", "Boiler"},
                     {conf("A4"), conf("A5"), conf("B5"), conf("A6"), conf("B6"), conf("A8"), conf("A9"), conf("B9")})
        Assert.Equal({"Column", "2", "Column1", "0,Long,0,,80,Temperature,%1d,0,1,0"}, {conf("A28"), conf("B28"), conf("A29"), conf("B29")})

        Dim first = book("Buffer_0")
        ' A buffer sheet has "---" in row 8, headers in row 9 (the time stamp and offset come
        ' first) and records from row 10.
        Assert.Equal("---", first("A8"))
        Assert.Equal({"PC-TimeStamp", "TimeOffset", "Temperature", "Pressure"}, {first("A9"), first("B9"), first("C9"), first("D9")})
        Assert.Equal({"21.5", "12", "22.0", "13"}, {first("C10"), first("D10"), first("C11"), first("D11")})
        Assert.Equal("30.0", book("Buffer_1")("C10"))
    End Sub

    <Fact>
    Public Sub OneBufferIsWrittenAsBuffer0()
        Dim sFile As String = Path.Combine(NewTempDir(), "one.xlsx")
        ' Exporting buffer 1 alone still names its sheet Buffer_0, and B5 holds the buffer name
        ' "second".
        TwoBufferContainer(Config()).exportBuffers(1, sFile)

        Dim book = ReadWorkbook(sFile)
        Assert.Equal({"Configuration", "Buffer_0"}, book.Keys)
        Assert.Equal("second", book("Buffer_0")("B5"))
        Assert.Equal("30.0", book("Buffer_0")("C10"))
    End Sub

    <Fact>
    Public Sub RawExportWritesTheValuesAsReceived()
        Dim cfg As NGTraceConfig = Config()
        ' With ExportRawData set to 1, the cells hold 215 and 12 as received instead of the
        ' formatted 21.5, and the setting is recorded in B7 of the configuration sheet.
        cfg.ExportRawData = 1
        Dim sFile As String = Path.Combine(NewTempDir(), "raw.xlsx")
        TwoBufferContainer(cfg).exportBuffers(-1, sFile)

        Dim book = ReadWorkbook(sFile)
        Assert.Equal("1", book("Configuration")("B7"))
        Assert.Equal({"215", "12"}, {book("Buffer_0")("C10"), book("Buffer_0")("D10")})
    End Sub

    <Fact>
    Public Sub IndexedExportNameStaysInTheTemplateFolder()
        ' With ExportIndexed set, the file name gets a date and a six-digit time before its
        ' extension, while the folder of the template is kept.
        Dim cfg As New NGTraceConfig With {.ExportFileTemplate = "/data/exports/Trace.xlsx", .ExportIndexed = 1}
        Dim sName As String = cfg.getExportFileName()
        Assert.Equal("/data/exports", Path.GetDirectoryName(sName))
        Assert.Matches("^Trace_\d{4}-\d{2}-\d{2}_\d{6}\.xlsx$", Path.GetFileName(sName))
    End Sub

End Class
