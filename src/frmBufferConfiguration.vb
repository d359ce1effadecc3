''' <summary>
''' Edits the buffer configuration of the add-on's settings file, saves it and compiles it for the
''' PCD program.
''' </summary>
Public Class frmBufferConfiguration
    ''' <summary>
    ''' Reference to the caller's configuration. Load reads its Buffer and save writes the edited
    ''' values back into that Buffer before any file is written, so the new values stay in _Config
    ''' even when writing the files fails.
    ''' </summary>
    Private _Config As NGTraceConfig

    Public Sub New(ByRef NGT As NGTraceConfig)
        InitializeComponent()
        _Config = NGT
    End Sub

    Private Sub frmBufferConfiguration_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = DisplayIcon
            Me.Text = DisplayName & " buffer configuration"

            With _Config.Buffer
                txbTitle.Text = .Title
                txbHeaderKey.Text = .HeaderKey
                ' With BufferAddressInConfig set, the start box holds a DB symbol name instead of
                ' a media address, and its label is changed to say so. btnSave_Click reads the box
                ' back under the same test.
                If .BufferAddressInConfig Then
                    lblStartReg.Text = "Buffer DB symbol"
                    txbStartReg.Text = .BufferDBSymbol
                Else
                    txbStartReg.Text = .StartMedia.FullAddress
                End If
                txbRecordInterval.Text = .RecordIntervalMS
                txbRecordChange.Text = .RecordDelta
                ' RecordMemory is used directly as the list position, and save stores
                ' SelectedIndex back the same way, so the combo's items must stay in the order of
                ' those values.
                cmbRecordMemory.SelectedIndex = .RecordMemory
                txbRecordLength.Text = .RecordLength
                txbRecordNumber.Text = .RecordNumber

                ' getAddress shows an unset address as an empty box. On save, an empty box is
                ' still turned into a PCDMedia built from "", not into Nothing.
                txbRecordEnable.Text = getAddress(.AddrRecordEnable)
                txbRecordCommand.Text = getAddress(.AddrRecordCmd)
                txbClearBuf.Text = getAddress(.AddrClearCommand)
                txbSerialNr.Text = getAddress(.AddrSerialNumer)
                txbCloseNgt.Text = getAddress(.AddrNGTRCommand)
                txbEditDataReg.Text = getAddress(.AddrEditDataReg)

                txbGraphXLabel.Text = .GraphXLabel
                txbGraphY1Label.Text = .GraphY1Label
                txbGraphY1Max.Text = .GraphY1Max
                txbGraphY2Label.Text = .GraphY2Label
                txbGraphY2Max.Text = .GraphY2Max

                ' A standard buffer's columns come from its description file: not shown here.
                If .Type <> BufferTypes.Standard Then
                    ' Each column is turned into one text line by createColumn. btnSave_Click
                    ' parses these lines back with readColumn, so the two must keep the same
                    ' format.
                    Dim lines As New List(Of String)
                    For Each col As BufferColumnConfig In .Columns
                        lines.Add(_Config.createColumn(col))
                    Next
                    txbColumns.Lines = lines.ToArray
                End If
            End With
        Catch ex As Exception
            ' A failure while filling the boxes is only logged, and the dialog still opens with
            ' the boxes filled up to that point.
            newLogEvent(Now, EventSeverity.ERRO, "frmBufferConfiguration_Load error: " & ex.Message)
        End Try
    End Sub

    Private Function getAddress(ByVal media As PCDMedia) As String
        If IsNothing(media) Then Return ""
        Return media.FullAddress
    End Function

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Try
            ' Every column line is checked before anything is changed.
            Dim columns As New List(Of BufferColumnConfig)
            ' Blank lines are skipped and not counted, so the index passed to readColumn and the
            ' number in the message count only non-blank lines. With the lines "a", "", "bad", the
            ' error names column 2.
            For Each sLine As String In txbColumns.Lines
                If sLine.Trim.Length > 0 Then
                    Dim col As New BufferColumnConfig(columns.Count)
                    ' readColumn fills col in place and returns False for a line it rejects.
                    ' Returning here leaves _Config untouched and the dialog open for correction.
                    If Not _Config.readColumn(columns.Count, sLine.Trim, col) Then
                        MessageBox.Show("Column " & columns.Count + 1 & ": '" & sLine & "' is not a valid column definition!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    columns.Add(col)
                End If
            Next

            With _Config.Buffer
                .Title = txbTitle.Text
                .HeaderKey = txbHeaderKey.Text
                If .BufferAddressInConfig Then
                    .BufferDBSymbol = txbStartReg.Text.Trim
                Else
                    .StartMedia = New PCDMedia(txbStartReg.Text.Trim)
                End If
                ' Val reads only the leading number. "250ms" gives 250, and a box with no leading
                ' number gives 0, with no message shown.
                .RecordIntervalMS = Val(txbRecordInterval.Text)
                .RecordDelta = Val(txbRecordChange.Text)
                .RecordMemory = cmbRecordMemory.SelectedIndex
                .RecordLength = Val(txbRecordLength.Text)
                .RecordNumber = Val(txbRecordNumber.Text)
                ' The address boxes are read as the settings file is, with no refusal.
                .AddrRecordEnable = New PCDMedia(txbRecordEnable.Text.Trim)
                .AddrRecordCmd = New PCDMedia(txbRecordCommand.Text.Trim)
                .AddrClearCommand = New PCDMedia(txbClearBuf.Text.Trim)
                .AddrSerialNumer = New PCDMedia(txbSerialNr.Text.Trim)
                .AddrNGTRCommand = New PCDMedia(txbCloseNgt.Text.Trim)
                .AddrEditDataReg = New PCDMedia(txbEditDataReg.Text.Trim)
                .GraphXLabel = txbGraphXLabel.Text
                .GraphY1Label = txbGraphY1Label.Text
                .GraphY1Max = Val(txbGraphY1Max.Text)
                .GraphY2Label = txbGraphY2Label.Text
                .GraphY2Max = Val(txbGraphY2Max.Text)
                ' A standard buffer keeps the columns of its description file.
                If .Type <> BufferTypes.Standard Then .Columns = columns
            End With

            ' writeConfiguration resets the CONNECTION keys, so the application settings are
            ' written again after it.
            If _Config.writeConfiguration(SettingFileName) And _Config.writeAppSettings(SettingFileName) Then
                ' This is reached only when both writes return True. And evaluates both calls, so
                ' writeAppSettings runs even after writeConfiguration has failed.
                If _Config.Buffer.Type = BufferTypes.Standard Then
                    _Config.saveDummyCompileFile(CompiledFileName)
                Else
                    _Config.compileConfiguration(CompiledFileName)
                End If
            End If
            ' OK is returned whenever no exception occurred, including when a write returned
            ' False.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' An exception after the column check can leave _Config.Buffer partly updated, and the
            ' dialog then stays open.
            newLogEvent(Now, EventSeverity.ERRO, "frmBufferConfiguration.btnSave_Click error: " & ex.Message)
        End Try
    End Sub

End Class
