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
    ''' Runs the action while a timer closes every modal dialog it opens; returns their titles.
    ''' </summary>
    Friend Function CloseDialogsDuring(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If f.Modal Then
                                            texts.Add(f.Text)
                                            f.Close()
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
    ''' A user buffer on R 100 with the given column lines, enabled as the program enables it.
    ''' </summary>
    Friend Function NewUserConfig(ParamArray columnLines() As String) As NGTraceConfig
        Dim cfg As New NGTraceConfig
        cfg.Buffer = New BufferConfig(BufferTypes.User)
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
