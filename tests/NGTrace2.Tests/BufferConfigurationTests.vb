Imports NGTrace2

''' <summary>
''' Each test opens frmBufferConfiguration on freshly written settings, drives its text boxes and
''' Save button as a user would, and checks what Save leaves in the setting file and in the compiled
''' file.
''' </summary>
Public Class BufferConfigurationTests

    ''' <summary>
    ''' Points the global SettingFileName and CompiledFileName into a new temporary folder, so no
    ''' file from another test is present; a cfg passed in is the very object the form edits, which
    ''' lets a caller change it after the form exists.
    ''' </summary>
    Private Function OpenEditor(ByVal type As BufferTypes, Optional ByVal cfg As NGTraceConfig = Nothing) As frmBufferConfiguration
        Dim sDir As String = NewTempDir()
        SettingFileName = Path.Combine(sDir, "Buffer.ngtr")
        CompiledFileName = Path.Combine(sDir, "Buffer." & AssembledExt)
        If cfg Is Nothing Then cfg = New NGTraceConfig
        cfg.initConfigFile(type, SettingFileName, False, New PCDMedia)
        cfg.ReadConfig(SettingFileName)
        Dim editor As New frmBufferConfiguration(cfg)
        editor.Show()
        Return editor
    End Function

    <Fact>
    Public Sub SavedColumnsAreWrittenAndCompiled()
        ' The column lines carry the fields in the order readColumn parses them, and after Save
        ' the file must read back with both names, the Word size of the second column and the
        ' record-enable address.
        Dim editor As frmBufferConfiguration = OpenEditor(BufferTypes.User)
        editor.txbRecordEnable.Text = "F 10"
        editor.txbColumns.Lines = {"0,Long,0,Temp.Sym,80,Temperature,%1d,2,1,0", "1,Word,1,Press.Sym,60,Pressure,%d,0,2,0"}
        editor.btnSave.PerformClick()

        Dim readBack As New NGTraceConfig
        readBack.ReadConfig(SettingFileName)
        Assert.Equal({"Temperature", "Pressure"}, readBack.Buffer.Columns.Select(Function(c) c.Name))
        Assert.Equal(ValueSizes.Word, readBack.Buffer.Columns(1).ValueSize)
        Assert.Equal("F 10", readBack.Buffer.AddrRecordEnable.FullAddress)

        Dim compiled() As String = File.ReadAllLines(CompiledFileName)
        ' The record-enable address typed into the form must appear in exactly one NGTR__config4
        ' line of the compiled file.
        Assert.Single(compiled, Function(l) l.StartsWith("NGTR__config4('DEFA',,,,,F 10,"))
        ' One record line per column, in column order, with the size cut to its first letter: Long
        ' gives L and Word gives W.
        Assert.Equal({"NGTR__Record(Temp.Sym, 0,L,0)", "NGTR__Record(Press.Sym, 1,W,1)"}, compiled.Where(Function(l) l.StartsWith("NGTR__Record(")))
    End Sub

    <Fact>
    Public Sub RefusedColumnLineSavesNothingAndAddressesAreTakenAsTheyAre()
        Dim editor As frmBufferConfiguration = OpenEditor(BufferTypes.User)
        Dim before As String = File.ReadAllText(SettingFileName)
        ' The second line has only four fields, fewer than readColumn accepts, so Save must show
        ' exactly one message, leave the setting file byte for byte as before and create no
        ' compiled file.
        editor.txbColumns.Lines = {"0,Long,0,,80,Temperature,%d,0,1,0", "0,Long,0,Temperature"}
        Dim messages As List(Of String) = CloseDialogsDuring(Sub() editor.btnSave.PerformClick())
        Assert.Single(messages)
        Assert.Equal(before, File.ReadAllText(SettingFileName))
        Assert.False(File.Exists(CompiledFileName))

        ' A data block address as the form shows it is saved with no refusal.
        editor.txbColumns.Lines = {"0,Long,0,,80,Temperature,%d,0,1,0"}
        ' With the refused line removed, the address typed in this form is accepted as it stands,
        ' and the compiled file is written.
        editor.txbEditDataReg.Text = "RAM_DB 5"
        Assert.Empty(CloseDialogsDuring(Sub() editor.btnSave.PerformClick()))
        Assert.True(File.Exists(CompiledFileName))
    End Sub

    <Fact>
    Public Sub SaveKeepsTheColumnsOfAStandardBuffer()
        Dim cfg As New NGTraceConfig
        ' The test builds its own cfg so it can swap in a column with a two-entry text list after
        ' the form was created and check that Save on a standard buffer keeps that same object and
        ' its texts.
        Dim editor As frmBufferConfiguration = OpenEditor(BufferTypes.Standard, cfg)
        Dim col As New BufferColumnConfig(0) With {.Name = "State", .DisplayTextList = New Dictionary(Of Integer, String) From {{1, "On"}, {2, "Off"}}}
        cfg.Buffer.Columns = New List(Of BufferColumnConfig) From {col}
        editor.btnSave.PerformClick()

        Assert.Same(col, Assert.Single(cfg.Buffer.Columns))
        Assert.Equal(2, col.DisplayTextList.Count)
    End Sub

    <Fact>
    Public Sub PublicEventBufferIsSavedAsPublic()
        ' A public buffer saved without changes must read back as Public, not as the user type.
        OpenEditor(BufferTypes.Public).btnSave.PerformClick()
        Dim readBack As New NGTraceConfig
        readBack.ReadConfig(SettingFileName)
        Assert.Equal(BufferTypes.Public, readBack.Buffer.Type)
    End Sub

    <Fact>
    Public Sub StandardBufferGetsTheDummyCompileFile()
        Dim editor As frmBufferConfiguration = OpenEditor(BufferTypes.Standard)
        ' The start register is typed with its "R " prefix but stored in the CONNECTION section as
        ' the bare number 2000.
        editor.txbStartReg.Text = "R 2000"
        editor.btnSave.PerformClick()

        Assert.Equal("2000", ReadIniFile(SettingFileName, "CONNECTION", "StartReg"))
        Assert.Contains("$Report Note", File.ReadAllText(CompiledFileName))
    End Sub

End Class
