Imports NGTrace2

''' <summary>
''' Covers what a frmContainer does with several buffers: clearing, the ten-buffer limit, filtering,
''' the image view, string and imported columns, public event texts and commands read from PCD
''' memory.
''' </summary>
Public Class BufferJobTests

    ''' <summary>
    ''' Buffer i receives one record whose first value is i, so after a clear the grid's first row
    ''' shows which buffer was kept: buffer 1 shows "1", buffer 2 shows "2".
    ''' </summary>
    Private Function ContainerWithBuffers(ByVal cfg As NGTraceConfig, ByVal iBuffers As Integer) As frmContainer
        Dim container As New frmContainer
        container.Show()
        container.setConfig(cfg)
        For i As Integer = 1 To iBuffers
            Assert.True(container.addBuffer("buffer " & i))
            ' One record per buffer, its number in the first column.
            container.newData(cfg, New List(Of Integer) From {i, 0})
        Next
        Return container
    End Function

    ''' <summary>
    ''' The data grid tab holds a frmDataGrid as its first control, and its dgvValues shows the
    ''' buffer the container currently displays.
    ''' </summary>
    Private Function GridOf(ByVal container As frmContainer) As DataGridView
        Return CType(container.TabDataGrid.Controls(0), frmDataGrid).dgvValues
    End Function

    <Fact>
    Public Sub ClearKeepsTheChosenBufferTheRemanentOneOrNone()
        ' Buffers 1 to 3 hold the numbers 1 to 3, and each clear below rebuilds the container;
        ' clearBuffers(1) keeps the buffer at index 1, whose first row reads "2", -1 keeps the one
        ' reading "1", and -2 keeps none and empties the grid.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Number,%d,0,0,0", "1,Word,0,,80,Other,%d,0,0,0")
        Dim container As NGTrace2.frmContainer = ContainerWithBuffers(cfg, 3)
        Assert.True(container.clearBuffers(1))
        Assert.Equal(1, container.BufferNumber)
        Assert.Equal("2", GridOf(container).Rows(0).Cells("Number").Value)

        container = ContainerWithBuffers(cfg, 3)
        Assert.True(container.clearBuffers(-1))
        Assert.Equal(1, container.BufferNumber)
        Assert.Equal("1", GridOf(container).Rows(0).Cells("Number").Value)

        container.clearBuffers(-2)
        Assert.Equal(0, container.BufferNumber)
        Assert.Equal(0, GridOf(container).Rows.Count)
    End Sub

    <Fact>
    Public Sub ClearRedrawsTheKeptBufferPassingOverItsMessageRow()
        ' Temp on Y1 and image X, Time on X and image Y, Valve on Y2 and image hue.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Temp,%d,0,1,1", "1,Long,0,,80,Time,%d,0,3,2", "2,Long,0,,80,Valve,%d,0,2,3")
        ' The first buffer gets a message row before its two records, Temp 125 and 131, Time 4 and
        ' 5, Valve 0 and 20, and a second buffer is added so that clearing has something to drop.
        Dim container As NGTrace2.frmContainer = ContainerWithBuffers(cfg, 0)
        container.addBuffer("first")
        container.newMessage(cfg, "Started by user")
        container.newData(cfg, New List(Of Integer) From {125, 4, 0, 131, 5, 20})
        container.addBuffer("second")
        ' Keeping buffer 0 must redraw it: Y1 and Y2 hold two points each, so the message row adds
        ' none, and the record with Temp 125 and Time 4 paints red at X 125 over rows 250 and 251,
        ' as 255 - 4 = 251.
        Assert.True(container.clearBuffers(0))

        Dim chart = CType(container.TabXYGraph.Controls(0), frmXYChart).XYChart
        Assert.Equal({2, 2}, {"Temp_0", "Valve_0"}.Select(Function(s) chart.Series(s).Points.Count))
        Dim view As frmImage = CType(container.TabCtrlGraphs.TabPages("TabImage").Controls(0), frmImage)
        Assert.Equal(Drawing.Color.Red.ToArgb, CType(view.pbxImage.Image, Drawing.Bitmap).GetPixel(125, 250).ToArgb)
    End Sub

    <Fact>
    Public Sub EleventhBufferIsRefusedAndTheCountTurnsRed()
        ' Nine buffers keep the count label blue; the tenth still succeeds but turns it red, and
        ' the eleventh is refused, leaving the count at 10.
        Dim container As NGTrace2.frmContainer = ContainerWithBuffers(NewUserConfig("0,Long,0,,80,Number,%d,0,0,0"), 9)
        Assert.Equal(Drawing.Color.Blue, container.lblBufferNbr.ForeColor)
        Assert.True(container.addBuffer("tenth"))
        Assert.Equal(Drawing.Color.Red, container.lblBufferNbr.ForeColor)
        Assert.False(container.addBuffer("eleventh"))
        Assert.Equal(10, container.BufferNumber)
    End Sub

    <Fact>
    Public Sub FilterHidesTheRowsThatDoNotMatch()
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Number,%d,0,0,0", "1,Long,0,,80,State,%d,0,0,0")
        Dim container As New NGTrace2.frmContainer
        container.Show()
        container.setConfig(cfg)
        container.addBuffer("filter")
        container.newMessage(cfg, "Started")
        ' The six values form three records, (1,5), (2,7) and (3,5), shown in grid rows 1 to 3
        ' below the message row; filtering State on "5" hides only row 2.
        container.newData(cfg, New List(Of Integer) From {1, 5, 2, 7, 3, 5})
        Dim dataGrid As frmDataGrid = CType(container.TabDataGrid.Controls(0), frmDataGrid)
        dataGrid.cmbFilterCol.SelectedItem = "State"
        dataGrid.txbFilterText.Text = "5"

        dataGrid.btnFilterApply.PerformClick()
        Assert.True(dataGrid.FilterActive)
        Assert.Equal("Hiding 1 rows", dataGrid.lblFilterState.Text)
        Assert.Equal({True, False, True}, {1, 2, 3}.Select(Function(i) dataGrid.dgvValues.Rows(i).Visible))

        ' A second click on Apply switches the filter off, and the hidden row becomes visible
        ' again.
        dataGrid.btnFilterApply.PerformClick()
        Assert.False(dataGrid.FilterActive)
        Assert.True(dataGrid.dgvValues.Rows(2).Visible)
    End Sub

    <Fact>
    Public Sub CellInformationUsesTheSizeOfTheFirstColumn()
        Dim cfg As NGTraceConfig = NewUserConfig("0,Word,0,,80,Level,%d,0,0,0", "1,Long,0,,80,Count,%d,0,0,0")
        Dim buffer As New DataBuffer(2, Now, "test")
        buffer.SetConfig(cfg)
        ' Table column 3 is the first value column.
        Assert.Equal(ValueSizes.Word, buffer.getValueSize(3))
        ' The Long column reports DWord, so the size a column is declared with and the size
        ' getValueSize returns are named differently.
        Assert.Equal(ValueSizes.DWord, buffer.getValueSize(4))
    End Sub

    <Fact>
    Public Sub ImageDrawsTheRecordsShowsThePixelAndSavesAPng()
        ' X, Y and Hue carry the image roles 1, 2 and 3 in their last field and no graph axis, so
        ' only the image view draws them.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,X,%d,0,0,1", "1,Long,0,,80,Y,%d,0,0,2", "2,Long,0,,80,Hue,%d,0,0,3")
        Dim container As NGTrace2.frmContainer = ContainerWithBuffers(cfg, 0)
        container.addBuffer("image")
        ' With X 10, Y 20 and hue 0, the square ends at row 255 - 20 = 235 and also covers row
        ' 234, which is the pixel checked below.
        container.newData(cfg, New List(Of Integer) From {10, 20, 0})
        Dim view As frmImage = CType(container.TabCtrlGraphs.TabPages("TabImage").Controls(0), frmImage)
        ' Hue 0 is red; the bitmap's rows count down from the top, a 2-pixel square ending at row
        ' 255 - Y.
        Assert.Equal(Drawing.Color.Red.ToArgb, CType(view.pbxImage.Image, Drawing.Bitmap).GetPixel(10, 234).ToArgb)
        ' A point at Y = 0 fills the last rows; the image shown before it is released.
        Dim previous As Drawing.Image = view.pbxImage.Image
        ' With Y 0 the square ends at row 255 and covers rows 254 and 255.
        container.newData(cfg, New List(Of Integer) From {40, 0, 0})
        Assert.Equal(Drawing.Color.Red.ToArgb, CType(view.pbxImage.Image, Drawing.Bitmap).GetPixel(40, 254).ToArgb)
        Assert.Throws(Of ArgumentException)(Function() previous.Width)

        ' A click on the picture, on the image tab, shows the pixel's position.
        container.TabCtrlGraphs.SelectTab("TabImage")
        ' Control.InvokeOnClick is not public, so reflection is used to raise the picture box's
        ' Click through the view with the mouse at 10, 235, and that position must come back in
        ' the tool tip.
        GetType(Control).GetMethod("InvokeOnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {view.pbxImage, New MouseEventArgs(MouseButtons.Left, 1, 10, 235, 0)})
        Assert.Equal("X: 10 Y: 235Color: RGB", view.pbxToolTip.GetToolTip(view.pbxImage))

        view.SaveFileDialogImage.FileName = Path.Combine(NewTempDir(), "image.png")
        ' The save opens only the Save As dialog and writes to the name set beforehand in
        ' SaveFileDialogImage; the file's first four bytes are then checked.
        Assert.Equal({"Save As"}, CloseDialogsDuring(Sub() view.btnSaveImage.PerformClick(), True))
        Assert.Equal({137, 80, 78, 71}, File.ReadAllBytes(view.SaveFileDialogImage.FileName).Take(4).Select(Function(b) CInt(b)))

        ' A file that cannot be written is reported.
        view.SaveFileDialogImage.FileName = Path.Combine(NewTempDir(), "missing", "image.png")
        ' The "missing" subfolder is never created, so the write fails and a second dialog,
        ' matched by DisplayName, follows the Save As dialog.
        Assert.Equal({"Save As", DisplayName}, CloseDialogsDuring(Sub() view.btnSaveImage.PerformClick(), True))
    End Sub

    <Fact>
    Public Sub StringColumnTakesItsWordsAndTheNextColumnItsOwn()
        ' Count sits at element position 2, so its value is the third word, after the two words
        ' the eight-character Name takes.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Name,%00a,0,0,0", "2,Long,0,,80,Count,%d,0,0,0")
        ' String 0 is 8 characters long, two words, so a record is three words.
        cfg.DataBlock.StringIndex = 8
        Dim container As NGTrace2.frmContainer = ContainerWithBuffers(cfg, 0)
        container.addBuffer("strings")
        container.newData(cfg, New List(Of Integer) From {&H41424344, &H45460000, 7})
        ' The two string words end up as the single Name cell "ABCD EF" and the third word, 7, as
        ' Count.
        Assert.Equal({"ABCD EF", "7"}, {GridOf(container).Rows(0).Cells("Name").Value, GridOf(container).Rows(0).Cells("Count").Value})
    End Sub

    <Fact>
    Public Sub ImportedRawValuesFillTheirOwnColumns()
        ' The three columns use three display formats, decimal, text list and hex, so one imported
        ' record shows how each converts its value.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Count,%d,0,0,0", "1,Long,0,,80,State,%s,0,0,0", "2,Long,0,,80,Code,%h,0,0,0")
        cfg.Buffer.Columns(1).DisplayTextList.Add(1, "On")
        Dim buffer As New DataBuffer(3, Now, "Imported from Excel")
        buffer.SetConfig(cfg)
        buffer.AddRecordIntString(500, New List(Of String) From {"5", "1", "255"})
        ' Skip(2) passes over the table's first two columns, so 500 comes first, then 5 as a
        ' number, 1 as its text "On", and 255 in hex as 0xFFh.
        Assert.Equal({"500", "5", "On", "0xFFh"}, buffer.Table.Rows(0).ItemArray.Skip(2).Select(Function(v) CStr(v)))
    End Sub

    <Fact>
    Public Sub PublicEventRecordsShowTheTextsOfTheirApplication()
        ' The public event buffer's first columns as DefinePubEventConfig defines them, the
        ' instance as a text list column.
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,130,Time,%t,0,0,0", "1,Byte,3,,80,Application,%s,0,0,0", "1,Byte,2,,80,Instance,%F,0,0,0")
        Dim columns As List(Of BufferColumnConfig) = cfg.Buffer.Columns
        ' The parsed columns are kept, but the buffer type becomes Public, which makes the records
        ' take their texts from frmControl.PublicEventBufferTexts.
        cfg.Buffer = New BufferConfig(BufferTypes.Public) With {.Columns = columns}
        ' Application 1 is named Boiler, and its Instance section maps 2 to Pump, which matches
        ' the values 1 and 2 in both records below.
        Dim texts As New ClassApplicationTexts(1, "Boiler")
        texts.addSectionText("Instance", 2, "Pump")
        ' The default frmControl instance is shared, so the added texts are removed in Finally,
        ' whatever the asserts do.
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        frm.PublicEventBufferTexts.Add(texts)
        Try
            Dim buffer As New DataBuffer(3, Now, "Started by PCD")
            buffer.SetConfig(cfg)
            ' The raw and the string entry points must resolve the same texts: row 0 comes from
            ' AddRecordRaw and row 1 from AddRecordIntString.
            buffer.AddRecordRaw(0, New List(Of Integer) From {0, 1, 2})
            buffer.AddRecordIntString(0, New List(Of String) From {"0", "1", "2"})
            Assert.Equal({"Boiler", "Pump", "Pump"}, {buffer.Table.Rows(0)("Application"), buffer.Table.Rows(0)("Instance"), buffer.Table.Rows(1)("Instance")})
        Finally
            frm.PublicEventBufferTexts.Remove(texts)
        End Try
    End Sub

    <Fact>
    Public Sub PcdCommandsAddAndClearBuffers()
        Dim memory() As String = {"STATUS RUN", StartRegister, "DB 4000 SIZE 36", "DB 4000 = 'NGT2' 'BOIL' 1 36 0 0 0 10 0"}
        ' The memory lines describe a running PCD with a start register and data block 4000, and
        ' connecting creates one buffer.
        Dim frm As frmControl = ConnectMainForm(memory)
        Dim sMemory As String = Environment.GetEnvironmentVariable("NGTRACE_PCD_MEMORY")
        Assert.Equal(1, frm.ActiveContainer.BufferNumber)

        ' 2 adds a buffer, 3 keeps the first and adds one, 1 clears all and adds one.
        For Each command As Integer() In {({2, 2}), ({2, 3}), ({3, 2}), ({1, 1})}
            File.AppendAllText(sMemory, "DB 4000 8 = " & command(0) & vbLf)
            ' The command is appended as a write to element 8 of DB 4000, and the test waits until
            ' the file's last line shows that element back at 0 before it checks the count.
            WaitFor(Function() File.ReadAllLines(sMemory).Last = "DB 4000 8 = 0")
            Assert.Equal(command(1), frm.ActiveContainer.BufferNumber)
        Next
        frm.btnConnect.PerformClick()
        frm.Close()
    End Sub

End Class
