Imports NGTrace2

Public Class IniAndLogTests

    <Fact>
    Public Sub IniFileWriteThenRead()
        ' A new GUID in the name makes sure the file does not exist before the first write.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "ngt_ini_" & Guid.NewGuid.ToString & ".ini")
        WriteIniFile(sFile, "General", "DisplayName", "First")
        WriteIniFile(sFile, "Window", "PosX", "12")
        ' Section and key names match without regard to case, so this replaces First and adds no
        ' key; the file then has two headers and three keys, the 5 lines checked below.
        WriteIniFile(sFile, "GENERAL", "displayname", "Second")
        WriteIniFile(sFile, "General", "BufferText", "Record")

        Assert.Equal("Second", ReadIniFile(sFile, "general", "DISPLAYNAME"))
        Assert.Equal("12", ReadIniFile(sFile, "Window", "PosX", "-1"))
        ' A missing key returns the given default, and a missing section with no default returns
        ' an empty string.
        Assert.Equal("-1", ReadIniFile(sFile, "Window", "PosY", "-1"))
        Assert.Equal("", ReadIniFile(sFile, "Missing", "PosX"))
        ' The section comes back as its key=value lines joined with vbCr.
        Assert.Equal("DisplayName=Second" & vbCr & "BufferText=Record", ReadIniSection(sFile, "General"))
        Assert.Equal(5, File.ReadAllLines(sFile).Length)
    End Sub

End Class

Public Class LogFileTests

    <Fact>
    Public Sub LogKeepsSeveritiesUpToInfoAndThePreviousLogAsBackup()
        Dim sDir As String = NewTempDir()
        Dim sLog As String = Path.Combine(sDir, "NGTrace2.log")
        Dim sBackup As String = Path.Combine(sDir, "NGTrace2.bac")
        File.WriteAllText(sLog, "previous run" & vbCrLf)

        ' setLogFile moves the previous log into the backup file, and TRCE ranks below INFO, so
        ' only two of the three events are written.
        setLogFile(sLog, sBackup)
        newLogEvent(Now, EventSeverity.ERRO, "an error")
        newLogEvent(Now, EventSeverity.INFO, "an info")
        newLogEvent(Now, EventSeverity.TRCE, "a trace")

        Assert.Equal("previous run" & vbCrLf, File.ReadAllText(sBackup))
        Dim lines() As String = File.ReadAllLines(sLog)
        Assert.Equal(2, lines.Length)
        Assert.EndsWith("ERRO an error", lines(0))
        Assert.EndsWith("INFO an info", lines(1))
    End Sub

End Class
