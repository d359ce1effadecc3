Imports NGTrace2

''' <summary>
''' Checks how settings files and single column lines are written and read back.
''' </summary>
Public Class ConfigFileTests

    <Fact>
    Public Sub NewUserBufferFileIsReadBack()
        Dim sFile As String = Path.Combine(NewTempDir(), "Settings.ngtr")
        Dim cfg As New NGTraceConfig
        ' A new user buffer file must read back with the defaults that initConfigFile writes for
        ' that type, and with no columns yet.
        Assert.True(cfg.initConfigFile(BufferTypes.User, sFile, False, New PCDMedia))

        Dim readBack As New NGTraceConfig
        Assert.True(readBack.ReadConfig(sFile))
        Assert.Equal(2, readBack.ConfigVersion)
        Assert.Equal(BufferTypes.User, readBack.Buffer.Type)
        Assert.Equal("User buffer", readBack.Buffer.Title)
        Assert.Equal("DEFA", readBack.Buffer.HeaderKey)
        Assert.True(readBack.Buffer.BufferAddressInConfig)
        Assert.Equal("s.ngtr.buffer.Configurator", readBack.Buffer.BufferDBSymbol)
        Assert.Equal(100, readBack.Buffer.RecordNumber)
        Assert.Empty(readBack.Buffer.Columns)
    End Sub

    <Fact>
    Public Sub ColumnLineIsReadAndWrittenInTheSameForm()
        Dim cfg As New NGTraceConfig
        Dim col As New BufferColumnConfig(0)
        ' Fields map in order: 3 to ElementPos, Word to ValueSize, 1 to DataPos, %2d to Dec_2, the
        ' ninth field 2 to Y2 and the tenth 1 to image role X, and createColumn must write the
        ' same line back.
        Assert.True(cfg.readColumn(0, "3,Word,1,MySym,90,Temp,%2d,5,2,1", col))
        Assert.Equal(3, col.ElementPos)
        Assert.Equal(ValueSizes.Word, col.ValueSize)
        Assert.Equal(1, col.DataPos)
        Assert.Equal(DisplayFormat.Dec_2, col.DisplayFormat)
        Assert.Equal(GraphAxises.Y2, col.GraphAxis)
        Assert.Equal(ImageRoles.X, col.ImageRole)
        Assert.Equal("3,Word,1,MySym,90,Temp,%2d,5,2,1", cfg.createColumn(col))

        ' Without axis and image role a decimal column goes on Y1; fewer than eight fields are refused.
        Assert.True(cfg.readColumn(1, "0,Long,0,,80,Count,%d,0", col))
        Assert.Equal(GraphAxises.Y1, col.GraphAxis)
        Assert.False(cfg.readColumn(2, "0,Long,0,,80,Count,%d", col))
    End Sub

    <Fact>
    Public Sub DescriptionSectionBecomesColumns()
        Dim sFile As String = Path.Combine(NewTempDir(), "clear.ini")
        ' Only REGISTER_1 is passed to readColumnSection, so the Long0 entry of REGISTER_2 must
        ' not become a column.
        File.WriteAllLines(sFile, {"[REGISTER_1]", "Word0=2,300,Level,%d", "Byte1=0,80,State,%F \1)On\2)Off", "[REGISTER_2]", "Long0=0,50,Other,%h"})

        Dim cfg As New NGTraceConfig
        Dim columns As New List(Of BufferColumnConfig)
        Assert.True(cfg.readColumnSection(1, ReadIniSection(sFile, "REGISTER_1"), columns))

        ' Word0=2,300,Level,%d gives Index 2, ElementPos 1 and a display width of 30 from 300, and
        ' the %F line splits its \n) entries into a text list in which 2 maps to Off.
        Assert.Equal(2, columns.Count)
        Assert.Equal("Level", columns(0).Name)
        Assert.Equal(ValueSizes.Word, columns(0).ValueSize)
        Assert.Equal(2, columns(0).Index)
        Assert.Equal(1, columns(0).ElementPos)
        Assert.Equal(30, columns(0).DisplayColWith)
        Assert.Equal(DisplayFormat.TextList, columns(1).DisplayFormat)
        Assert.Equal(ValueSizes.Byte_, columns(1).ValueSize)
        Assert.Equal("Off", columns(1).DisplayTextList(2))
    End Sub

End Class
