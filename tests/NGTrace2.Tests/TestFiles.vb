Imports NGTrace2

''' <summary>
''' Temporary files and the closing of message boxes that the code under test shows.
''' </summary>
Module TestFiles

    Friend Function NewTempDir() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "ngt_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>
    ''' Runs the action while a timer closes every modal dialog it opens, or presses the dialog's
    ''' accept button when accept is set; returns their titles.
    ''' </summary>
    Friend Function CloseDialogsDuring(ByVal action As Action, Optional ByVal accept As Boolean = False) As List(Of String)
        Dim texts As New List(Of String)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If f.Modal Then
                                            texts.Add(f.Text)
                                            If accept Then f.AcceptButton.PerformClick() Else f.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Try
            action()
        Finally
            closer.Stop()
        End Try
        Return texts
    End Function

    ''' <summary>
    ''' A new user buffer file's configuration on R 100 with the given column lines, enabled as the
    ''' program enables it.
    ''' </summary>
    Friend Function NewUserConfig(ParamArray columnLines() As String) As NGTraceConfig
        Dim cfg As New NGTraceConfig
        Dim sFile As String = Path.Combine(NewTempDir(), "User.ngtr")
        cfg.initConfigFile(BufferTypes.User, sFile, False, New PCDMedia)
        cfg.ReadConfig(sFile)
        cfg.Buffer.BufferAddressInConfig = False
        cfg.Buffer.StartMedia = New PCDMedia("R 100")
        For Each sLine As String In columnLines
            Dim col As New BufferColumnConfig(cfg.Buffer.Columns.Count)
            Assert.True(cfg.readColumn(cfg.Buffer.Columns.Count, sLine, col))
            cfg.Buffer.Columns.Add(col)
        Next
        cfg.Buffer.RecordLength = columnLines.Length
        cfg.DataBlock.RecordLength = columnLines.Length
        cfg.setActiveBuffer(BufferTypes.User)
        Return cfg
    End Function

End Module

''' <summary>
''' The emulated PCD of the PG5 library stand-in: its memory file, the PG5 program folder and a
''' stand-alone settings file that connects to it.
''' </summary>
Module TestPcd

    Friend Const StartRegister As String = "R 100 = 4460448"   ' "D" mark and DB 4000

    Friend Function UsePcd(ParamArray memory() As String) As String
        Dim sDir As String = NewTempDir()
        Dim sMemory As String = Path.Combine(sDir, "pcd.txt")
        File.WriteAllLines(sMemory, memory)
        Environment.SetEnvironmentVariable("NGTRACE_PCD_MEMORY", sMemory)
        IsPG5AddOn = False
        Directory.SetCurrentDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/PG5/PG5 V2.1.100"))
        PG5AppsDir = Directory.GetCurrentDirectory()
        SettingFileName = Path.Combine(sDir, "Trace.ngtr")
        Dim cfg As New NGTraceConfig
        cfg.initConfigFile(BufferTypes.User, SettingFileName, False, New PCDMedia)
        For Each keyValue As String() In {({"CONNECTION", "BufferAddressInConfig", "0"}), ({"USER_BUFFER", "StartReg", "R 100"}),
                                          ({"USER_BUFFER", "RecordLenght", "2"}), ({"USER_BUFFER", "Column", "2"}),
                                          ({"USER_BUFFER", "Column1", "0,Long,0,,80,Temperature,%1d,0,1,0"}),
                                          ({"USER_BUFFER", "Column2", "1,Long,0,,80,Pressure,%d,0,2,0"}),
                                          ({"GoOnline", "Channel", "SOCKET"}), ({"GoOnline", "DeviceName", "127.0.0.1"}), ({"GoOnline", "AutoStation", "1"})}
            WriteIniFile(SettingFileName, keyValue(0), keyValue(1), keyValue(2))
        Next
        Return sMemory
    End Function

    ''' <summary>
    ''' A new main form on the emulated PCD, connected and tracing as the Connect button does it.
    ''' prepare runs after the main form chose its own files, before it is shown.
    ''' </summary>
    Friend Function ConnectMainForm(ByVal memory() As String, Optional ByVal prepare As Action = Nothing) As frmControl
        Global.NGTrace2.My.MyProject.Forms.frmControl = Nothing
        Dim frm As frmControl = Global.NGTrace2.My.MyProject.Forms.frmControl
        UsePcd(memory)
        If prepare IsNot Nothing Then prepare()
        frm.Show()
        frm.btnConnect.PerformClick()
        Return frm
    End Function

    ''' <summary>
    ''' Lets the forms and their timers run until the condition holds, five seconds at the most.
    ''' </summary>
    Friend Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim waited As Integer = 0
        While Not condition() And waited < 5000
            Application.DoEvents()
            Threading.Thread.Sleep(50)
            waited += 50
        End While
    End Sub

    Friend Function OpenGateway(ByVal cfg As NGTraceConfig) As PG5Gateway
        cfg.ReadConfig(SettingFileName)
        cfg.setActiveBuffer(BufferTypes.User)
        Dim gate As New PG5Gateway(cfg)
        Assert.True(gate.OpenPG5())
        gate.UpdateRecorLenght(cfg.Buffer.RecordLength)
        Return gate
    End Function

End Module

Module TestWorkbook

    ''' <summary>
    ''' The cell texts of every sheet of an .xlsx file: sheet name, then cell reference to text.
    ''' </summary>
    Friend Function ReadWorkbook(ByVal sFile As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim book As New Dictionary(Of String, Dictionary(Of String, String))
        Using doc = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(sFile, False)
            Dim bookPart = doc.WorkbookPart
            For Each sheet As DocumentFormat.OpenXml.Spreadsheet.Sheet In bookPart.Workbook.Sheets
                Dim cells As New Dictionary(Of String, String)
                Dim part = CType(bookPart.GetPartById(sheet.Id), DocumentFormat.OpenXml.Packaging.WorksheetPart)
                For Each cell As DocumentFormat.OpenXml.Spreadsheet.Cell In part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()
                    cells(cell.CellReference) = cell.InnerText
                Next
                book.Add(sheet.Name, cells)
            Next
        End Using
        Return book
    End Function

End Module
