' Edits export options and stand-alone online connection settings in a dialog, working on the
' configuration object handed to the constructor. On load the controls are filled from that
' object, and the layout depends on IsPG5AddOn. As an add-on, the communication group is locked
' and license data is shown. Stand-alone, the PG5 versions and the connection settings are read
' from SettingFileName. The connection handlers write into the configuration at once and redraw
' through setConnectionGUI. Save runs checkValues, then applyValues, then writes the settings file
' and closes.
Imports System.IO
Imports System.Text.RegularExpressions
Public Class frmConfiguration
    ''' <summary>
    ''' Holds the caller's configuration object itself, so every write here, including those made
    ''' before Save, is seen by the caller.
    ''' </summary>
    Private _Config As NGTraceConfig

    ''' <summary>
    ''' Filled by fillPG5Versions and sorted by its string key, which sets the order of the combo
    ''' box entries.
    ''' </summary>
    Private PG5Versions As SortedList(Of String, ClassPG5Version)

    Public Sub New(ByRef NGT As NGTraceConfig)
        InitializeComponent()
        ' Only the reference is stored, so the form and its caller share one configuration object.
        _Config = NGT
    End Sub

    Private Sub frmConfiguration_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = DisplayIcon

        ' The flags below are stored as integers; only the value 1 ticks a box, and any other
        ' value leaves it unticked.
        txbExportFile.Text = _Config.ExportFileTemplate

        If _Config.ExportIndexed = 1 Then
            ckbIndexExportFile.Checked = True
        Else
            ckbIndexExportFile.Checked = False
        End If
        If _Config.ExportAuto = 1 Then
            ckbQuickExport.Checked = True
        Else
            ckbQuickExport.Checked = False
        End If
        If _Config.ExportRawData = 1 Then
            ckbExportRaw.Checked = True
        Else
            ckbExportRaw.Checked = False
        End If

        ' Quick export only makes sense for indexed export, so its box is shown only while indexed
        ' export is ticked.
        setExportOptionsVisible(ckbIndexExportFile.Checked)

        If IsPG5AddOn Then
            txbCurrentConfig.Text = "Application launched as PG5 Add-on"
            txbConfigFile.Text = SettingFileName
            txbConfigFile.ReadOnly = True
            btnBrowseConfig.Enabled = False
            ckbAutoConnect.Checked = False
            ckbAutoConnect.Enabled = False

            ' As an add-on the connection is not set here, so the whole communication group is
            ' locked.
            gpbCommunication.Enabled = False

            txbPG5User.Text = PG5User
            txbLicenseLeve.Text = UserLevel
            gpbLicense.Enabled = True
        Else
            gpbCommunication.Enabled = True
            ' The versions are listed before the settings are read, so a PG5MainVers value is
            ' already in place when the match is made.
            fillPG5Versions()
            ' If reading fails, the error is logged and shown, and the connection controls keep
            ' their designer state.
            If _Config.readStandAloneOnlineSettings(SettingFileName) = True Then
                txbCurrentConfig.Text = "Stand-alone"
                txbConfigFile.Text = SettingFileName
                txbConfigFile.ReadOnly = False
                btnBrowseConfig.Enabled = True
                ckbAutoConnect.Enabled = True

                If _Config.AutoConnect = 1 Then
                    ckbAutoConnect.Checked = True
                Else
                    ckbAutoConnect.Checked = False
                End If

                ' Setting the radio buttons and check boxes here raises their CheckedChanged
                ' handlers, which write the same values back and call this method again. The
                ' second pass changes nothing, so the nesting stops.
                setConnectionGUI()
            Else
                Call newLogEvent(Now, EventSeverity.ERRO, "Error while reading online connection parameters for stand-alone setup!")
                MessageBox.Show("Error while reading online connection parameters for stand-alone setup!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            txbPG5User.Text = "Stand-alone"
            txbLicenseLeve.Text = "-"
            gpbLicense.Enabled = False
        End If
    End Sub

    Private Sub fillPG5Versions()
        'Populate PG5 Entries
        Try
            PG5Versions = New SortedList(Of String, ClassPG5Version)
            ' The list is filled in place by the shared routine. An exception anywhere in this
            ' method is swallowed, leaving the combo box empty or partly filled.
            ClassPG5Version.InitPG5Versions(PG5Versions)

            cmbPG5Version.Items.Clear()
            ' The items are the version objects themselves, so SelectedItem in applyValues yields
            ' a version object and its Version member.
            cmbPG5Version.DisplayMember = "Name"
            cmbPG5Version.ValueMember = "Version"
            For Each Version As KeyValuePair(Of String, ClassPG5Version) In PG5Versions
                cmbPG5Version.Items.Add(Version.Value)

                ' The list is walked in key order, so if several entries share PG5MainVers the
                ' last one wins. If none match, nothing is selected. The comparison is of texts,
                ' as PG5MainVers is empty until a PG5 version is set.
                If CStr(Version.Value.MainVers) = PG5MainVers Then
                    cmbPG5Version.SelectedIndex = cmbPG5Version.Items.Count - 1
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub setConnectionGUI()
        Try
            ' Any mode other than Socket is shown as USB. Both branches differ only in the IP
            ' field, which is editable and filled for Socket and blanked for USB.
            If _Config.StandAloneConn.Mode = OnlineModes.Socket Then
                rbtSocket.Checked = True
                txbIPAddress.Enabled = True
                ckbAutoStation.Enabled = True
                ckbAutoConnect.Enabled = True
                ' With automatic station the S-Bus address field is emptied and locked. Otherwise
                ' it shows the stored address.
                If _Config.StandAloneConn.SBusAutoStation = True Then
                    ckbAutoStation.Checked = True
                    txbSBusAddress.Enabled = False
                    txbSBusAddress.Text = ""
                Else
                    ckbAutoStation.Checked = False
                    txbSBusAddress.Enabled = True
                    txbSBusAddress.Text = _Config.StandAloneConn.SBusAddr
                End If
                txbIPAddress.Text = _Config.StandAloneConn.IPAddr
            Else
                rbtUsb.Checked = True
                txbIPAddress.Enabled = False
                ckbAutoStation.Enabled = True
                ckbAutoConnect.Enabled = True
                If _Config.StandAloneConn.SBusAutoStation = True Then
                    ckbAutoStation.Checked = True
                    txbSBusAddress.Enabled = False
                    txbSBusAddress.Text = ""
                Else
                    ckbAutoStation.Checked = False
                    txbSBusAddress.Enabled = True
                    txbSBusAddress.Text = _Config.StandAloneConn.SBusAddr
                End If
                txbIPAddress.Text = ""
            End If

            ' This reapplies the stored AutoConnect value over the box, which is why the handlers
            ' save and restore the user's unsaved choice around this call.
            If _Config.AutoConnect = 1 Then
                ckbAutoConnect.Checked = True
            Else
                ckbAutoConnect.Checked = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' Closing does not undo changes the connection handlers have already written into the
        ' shared configuration.
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        ' Nothing is applied or written unless every check passes. The dialog then stays open so
        ' the input can be corrected.
        If checkValues() Then
            ' The settings are written to the current file unless a different, existing file is
            ' chosen below.
            Dim savedSettingsFile As String = SettingFileName

            ' A failure, e.g. no PG5 version chosen, is shown; the settings applied before it are
            ' still saved.
            If Not applyValues() Then
                MessageBox.Show("Not all settings could be applied: is a PG5 version to use chosen?", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If Not IsPG5AddOn Then
                If txbConfigFile.Text.Length > 0 Then
                    ' The paths are compared without regard to case. After checkValues, a
                    ' non-empty path always names an existing file, so a different path copies the
                    ' stand-alone configuration into it and moves the target there.
                    If String.Compare(SettingFileName, txbConfigFile.Text, True) <> 0 Then 'new setting file
                        If File.Exists(txbConfigFile.Text) Then
                            MessageBox.Show("The setting file for the stand-alone configuration is about to be modified!" & vbCrLf & "Previous file: " & SettingFileName & vbCrLf & "New file: " & txbConfigFile.Text & vbCrLf & vbCrLf & "Please restart the application in order to properly load the new configuration.", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            frmControl.writeStandAloneConfigFile(txbConfigFile.Text)
                            savedSettingsFile = txbConfigFile.Text
                        End If
                    End If
                End If

                ' Online connection settings are written only stand-alone, while the app settings
                ' below are written in both modes.
                _Config.writeStandAloneOnlineSettings(savedSettingsFile)
            End If
            _Config.writeAppSettings(savedSettingsFile)

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' This writes into _Config at once, before Save, and Cancel does not undo it. The unsaved
    ''' connect-on-startup choice and a typed S-Bus address are kept over setConnectionGUI.
    ''' </summary>
    Private Sub ckbAutoStation_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ckbAutoStation.CheckedChanged
        ' The unsaved connect-on-startup choice and the typed address are captured before
        ' setConnectionGUI overwrites them from the configuration.
        Dim bAutoConnect As Boolean = ckbAutoConnect.Checked
        Dim sSBusAddress As String = txbSBusAddress.Text
        _Config.StandAloneConn.SBusAutoStation = ckbAutoStation.Checked
        setConnectionGUI()
        ckbAutoConnect.Checked = bAutoConnect
        ' The typed address is put back only if the field stays editable and was not empty. When
        ' automatic station is on, the field stays blank.
        If txbSBusAddress.Enabled And sSBusAddress.Length > 0 Then txbSBusAddress.Text = sSBusAddress
    End Sub

    ''' <summary>
    ''' Both radio buttons are handled here, so switching modes raises this twice, once for the
    ''' button losing its check and once for the one gaining it. Each pass reads rbtSocket.Checked,
    ''' so both set the same mode.
    ''' </summary>
    Private Sub rbtSocket_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtUsb.CheckedChanged, rbtSocket.CheckedChanged
        Dim bAutoConnect As Boolean = ckbAutoConnect.Checked
        Dim sSBusAddress As String = txbSBusAddress.Text
        If rbtSocket.Checked Then
            _Config.StandAloneConn.Mode = OnlineModes.Socket
        Else
            _Config.StandAloneConn.Mode = OnlineModes.USB
        End If
        setConnectionGUI()
        ckbAutoConnect.Checked = bAutoConnect
        If txbSBusAddress.Enabled And sSBusAddress.Length > 0 Then txbSBusAddress.Text = sSBusAddress
    End Sub

    ''' <summary>
    ''' Returns False at the first failing check after showing the reason, and also returns False
    ''' when an exception is thrown. The connection checks run only stand-alone, while the export
    ''' check runs in both modes.
    ''' </summary>
    Private Function checkValues() As Boolean
        Try
            'check that a setting file is defined for stand-alone setup with an expected extension
            If Not IsPG5AddOn Then
                ' An empty path passes and means the current settings file is kept.
                If txbConfigFile.Text.Length > 0 Then
                    If Not File.Exists(txbConfigFile.Text) Then
                        MessageBox.Show("The configuration file '" & txbConfigFile.Text & "' does not exist!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    Else
                        Dim ext As String = Path.GetExtension(txbConfigFile.Text)
                        ext = ext.Trim("."c)
                        ' The comparison ignores case, so the extension matches SettingExt in any
                        ' capitalisation.
                        If String.Compare(ext, SettingExt, True) <> 0 Then
                            'extension not as expected!
                            MessageBox.Show("The configuration file extension '" & txbConfigFile.Text & "' does not match the required extension '" & SettingExt & "'!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    End If
                End If

                'check stand-alone connection
                If rbtSocket.Checked Then
                    If Not isValidIP(txbIPAddress.Text) Then
                        Call newLogEvent(Now, EventSeverity.ERRO, "frmConfiguration.checkValues error: The IP address '" & txbIPAddress.Text & "' is not a valid IP!")
                        MessageBox.Show("The IP address '" & txbIPAddress.Text & "' is not a valid IP!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                ElseIf rbtUsb.Checked Then

                Else
                    Call newLogEvent(Now, EventSeverity.ERRO, "frmConfiguration.checkValues error: A communication mode must be defined when running Stand-Alone!")
                    MessageBox.Show("A communication mode must be defined when running Stand-Alone!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                If Not ckbAutoStation.Checked Then
                    ' Val reads only the leading number, so an empty field gives 0 and passes. For
                    ' example, "300" fails, while "12a" passes as 12.
                    If Val(txbSBusAddress.Text) < 0 Or Val(txbSBusAddress.Text) > 254 Then
                        Call newLogEvent(Now, EventSeverity.ERRO, "frmConfiguration.checkValues error: The S-Bus address '" & txbSBusAddress.Text & "' is not a valid address (0..254)!")
                        MessageBox.Show("The S-Bus address '" & txbSBusAddress.Text & "' is not a valid address (0..254)!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If
            End If

            'Check that an export filename with proper format exists
            Dim str = Path.GetExtension(txbExportFile.Text)
            ' The dot is stripped before comparing, so "report.XLSX" gives "XLSX", which passes
            ' because case is ignored.
            str = str.Trim(".")
            If String.Compare(str, "xlsx", True) <> 0 Then
                'extension not as expected!
                MessageBox.Show("The export file extension '" & txbExportFile.Text & "' does not match the required extension 'xlsx'!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Return True
        Catch ex As Exception
            Call newLogEvent(Now, EventSeverity.ERRO, "frmConfiguration.checkValues error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function isValidIP(ByVal sInput As String) As Boolean
        Try
            Dim Expression As String = "^(([1-9]?\d|1\d\d|2[0-4]\d|25[0-5])\.){3}([1-9]?\d|1\d\d|2[0-4]\d|25[0-5])$"

            If Regex.IsMatch(sInput, Expression) Then  'Expression Match
                Return True
            Else                                      'Expression Doesn't Match
                Return False
            End If
        Catch ex As Exception
            Call newLogEvent(Now, EventSeverity.ERRO, "isValidIP error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the controls into the shared configuration and returns False if an exception stops it
    ''' part way. Values already set before the exception stay set.
    ''' </summary>
    Private Function applyValues() As Boolean
        Try
            If Me.ckbAutoConnect.Checked Then
                _Config.AutoConnect = 1
            Else
                _Config.AutoConnect = 0
            End If

            If Me.ckbIndexExportFile.Checked Then
                _Config.ExportIndexed = 1
                ' Quick export is kept only together with indexed export and is otherwise forced
                ' to 0, in line with the box being hidden.
                If Me.ckbQuickExport.Checked Then
                    _Config.ExportAuto = 1
                Else
                    _Config.ExportAuto = 0
                End If
            Else
                _Config.ExportIndexed = 0
                _Config.ExportAuto = 0
            End If

            If Me.ckbExportRaw.Checked Then
                _Config.ExportRawData = 1
            Else
                _Config.ExportRawData = 0
            End If

            _Config.ExportFileTemplate = Me.txbExportFile.Text

            If Not IsPG5AddOn Then
                If rbtSocket.Checked Then
                    _Config.StandAloneConn.Mode = OnlineModes.Socket
                    _Config.StandAloneConn.IPAddr = txbIPAddress.Text
                Else
                    _Config.StandAloneConn.Mode = OnlineModes.USB
                    _Config.StandAloneConn.IPAddr = ""
                End If

                If ckbAutoStation.Checked Then
                    _Config.StandAloneConn.SBusAutoStation = True
                Else
                    _Config.StandAloneConn.SBusAutoStation = False
                    ' The stored S-Bus address is left unchanged when automatic station is on.
                    _Config.StandAloneConn.SBusAddr = Val(txbSBusAddress.Text)
                End If

                ' With nothing selected, SelectedItem is Nothing and this line throws. The
                ' connection values above are already applied, and the version step is skipped.
                Dim version As String = cmbPG5Version.SelectedItem.Version.ToString
                ' Dots are removed, so a version text "2.3" becomes "23". It is written to the
                ' base settings file only when setPG5StandAlone reports success.
                version = version.Replace(".", "")
                If frmControl.setPG5StandAlone(version) Then
                    WriteIniFile(BaseSettingsFileName, "StandAlone", "PG5", version)
                End If
            End If

            Return True
        Catch ex As Exception
            Call newLogEvent(Now, EventSeverity.ERRO, "frmConfiguration.applyValues error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub btnBrowseConfig_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseConfig.Click
        Try
            Me.OpenConfigFileDialog.FileName = txbConfigFile.Text
            Dim res As DialogResult = OpenConfigFileDialog.ShowDialog
            If res = DialogResult.OK Then
                Dim sFile As String = OpenConfigFileDialog.FileName
                ' The extension is lowered and stripped of its dot, then compared case-sensitively
                ' with SettingExt. A rejected file leaves the text box unchanged.
                Dim ext As String = Path.GetExtension(sFile).ToLower
                ext = ext.Trim(".")

                If String.Compare(ext, SettingExt) <> 0 Then
                    MessageBox.Show("File extension '" & ext & "' is not supported for configuration files", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                txbConfigFile.Text = sFile
            Else
                Return
            End If
        Catch ex As Exception
            Call newLogEvent(Now, EventSeverity.ERRO, "btnBrowseExport_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnBrowseExport_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseExport.Click
        Try
            Me.SaveExportFileDialog.FileName = txbExportFile.Text
            Dim res As DialogResult = SaveExportFileDialog.ShowDialog
            If res = DialogResult.OK Then
                Dim sFile As String = SaveExportFileDialog.FileName
                Dim ext As String = Path.GetExtension(sFile).ToLower
                ' The extension keeps its dot here and is lowered first, so "Data.XLSX" gives
                ' ".xlsx" and is accepted.
                If String.Compare(ext, ".xlsx") <> 0 Then
                    MessageBox.Show("File extension '" & ext & "' is not supported for export", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                txbExportFile.Text = sFile
            Else
                Return
            End If
        Catch ex As Exception
            Call newLogEvent(Now, EventSeverity.ERRO, "btnBrowseExport_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnRegister_Click(sender As System.Object, e As System.EventArgs) Handles btnRegister.Click
        Try
            ' After registration, the user and level fields are refreshed from the shared values
            ' that registration may have changed.
            frmControl.Cryptology.RegisterNow()

            txbPG5User.Text = PG5User
            txbLicenseLeve.Text = UserLevel
        Catch ex As Exception
            Call newLogEvent(Now, EventSeverity.ERRO, "btnRegister_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub ckbIndexExportFile_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ckbIndexExportFile.CheckedChanged
        setExportOptionsVisible(ckbIndexExportFile.Checked)
    End Sub

    Private Sub setExportOptionsVisible(bVisible As Boolean)
        Try
            ' Only visibility changes here. applyValues clears ExportAuto itself when indexed
            ' export is off.
            ckbQuickExport.Visible = bVisible
        Catch ex As Exception
        End Try
    End Sub

End Class
