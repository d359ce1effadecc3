Partial Public Class frmControl
    'Used to write text to the GUI without cross-threading violations
    Delegate Sub SetStatusCallback(ByVal type As MessageTypes, ByVal text As String)
    'Color codes for the messages
    Dim MessageColor() As Color = New Color() {Color.Blue, Color.Green, Color.Blue, Color.Red, Color.Red}

    Private _ContainerList As List(Of frmContainer)
    Friend NGT_ChannelInfo As NGTraceConfig

    Private pg5Gate As PG5Gateway

    Friend ActiveContainer As frmContainer
    Friend Cryptology As ClassCrypto

    Private _ConnOpeningOrClosing As Boolean
    Private _ReadTimerBusy As Boolean
    Private _ReadIndicator As Integer

    Private _TraceStatus As TraceStatuses
    Friend Enum TraceStatuses
        Disconnected = 0
        Initialized
        Stopped
        Running
        Paused
    End Enum

    Friend PublicEventBufferTexts As List(Of ClassApplicationTexts)

    Private About_Box As frmAboutBox
    Private _CryptThisFile As String

    Friend ReadOnly Property CryptThisFile() As String
        Get
            Return _CryptThisFile
        End Get
    End Property

    Friend ReadOnly Property TraceStatus() As TraceStatuses
        Get
            Return _TraceStatus
        End Get
    End Property

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        _CryptThisFile = ""
        _ReadIndicator = 3
        ' Add any initialization after the InitializeComponent() call.
        If My.Application.Info.Version.Revision = 0 Then
            DisplayVersion = String.Format("{0}.{1}.{2:000}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        Else
            DisplayVersion = String.Format("{0}.{1}.{2:000}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        End If
        CompilerVersion = String.Format("{0}{1}{2:000}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

        'Create the global object for the logfile and for the PG5 settings
        glbProp = New globalProperties
        _ContainerList = New List(Of frmContainer)
        PublicEventBufferTexts = New List(Of ClassApplicationTexts)

        If setFiles() Then
            newLogEvent(Now, EventSeverity.SYST, "********************************")
            newLogEvent(Now, EventSeverity.SYST, "Starting application " & Me.ProductName & " version " & DisplayVersion)
        End If

        Cryptology = New ClassCrypto
        Dim sAppTitle As String
        If CryptThisFile.Length > 0 Then
            Dim sOutFile As String = ""
            newLogEvent(Now, EventSeverity.SYST, "Launched with -cpt parameter; encrypt file '" & CryptThisFile & "'")
            If Cryptology.CryptFile(CryptThisFile, sOutFile) Then
                MessageBox.Show(sOutFile, DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(sOutFile, DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            'Read the BaseSettings.ini file for the application icon and license key
            If readBaseSettings() Then
                Me.Icon = DisplayIcon
                newLogEvent(Now, EventSeverity.INFO, "Application display name overridden to '" & DisplayName & "'")
            Else
                DisplayIcon = Me.Icon
            End If

            If IsPG5AddOn Then
                newLogEvent(Now, EventSeverity.INFO, "Application is launched as PG5 Add-On (for '" & PG5User & "')")
                sAppTitle = getPG5ProjDevice(SettingFileName)
                Me.Text = sAppTitle & " " & System.IO.Path.GetFileName(SettingFileName) & " - " & DisplayName & " " & DisplayVersion
            Else
                If setStandAloneConfig() Then
                    newLogEvent(Now, EventSeverity.INFO, "Application is launched stand-alone with config '" & SettingFileName & "'")
                    Me.Text = "Standalone " & System.IO.Path.GetFileName(SettingFileName) & " - " & DisplayName & " " & DisplayVersion
                Else
                    newLogEvent(Now, EventSeverity.INFO, "Application is launched stand-alone without config file")
                    Me.Text = "Standalone" & " - " & DisplayName & " " & DisplayVersion
                End If
            End If

            If PG5Vers.Length > 0 Then
                newLogEvent(Now, EventSeverity.INFO, "PG5 version is PG5 '" & PG5Vers & "'")
            Else
                newLogEvent(Now, EventSeverity.ERRO, "No PG5 found!")
            End If
            If ExcelVersion > 0 Then
                newLogEvent(Now, EventSeverity.INFO, "Excel version is '" & CStr(ExcelVersion) & "'")
            Else
                newLogEvent(Now, EventSeverity.ERRO, "No Excel found!")
            End If

            NGT_ChannelInfo = New NGTraceConfig
            readViewSettings(NGT_ChannelInfo)
            _TraceStatus = TraceStatuses.Disconnected
        End If
    End Sub

    Private Sub frmControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If CryptThisFile.Length > 0 Then
                Me.Close()
                Exit Sub
            End If

            setAppStatus(MessageTypes.Normal, "Loading...")
            _ConnOpeningOrClosing = False

            If SettingFileName.Length > 0 Then
                If Not configIsValid(SettingFileName) Then
                    If Not promtForBufferType(SettingFileName) Then
                        newLogEvent(Now, EventSeverity.WARN, "User did not select buffer type on prompt!")
                        Me.Close()
                        Exit Sub
                    End If
                End If

                NGT_ChannelInfo.ReadConfig(SettingFileName)
            End If

            setGUIStandAlone()
            hideImportButton()

            If getOldWindowPosition() Then
            End If

            Dim newContainer As New frmContainer
            newContainer.Tag = "1000"
            newContainer.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            newContainer.TopLevel = False
            newContainer.Parent = Control.FromHandle(pnlContainers.Handle)
            newContainer.Dock = DockStyle.Fill
            newContainer.Show()
            _ContainerList.Add(newContainer)
            ActiveContainer = _ContainerList(0)

            If NGT_ChannelInfo.setActiveBuffer(NGT_ChannelInfo.Buffer.Type) Then
                setAppStatus(MessageTypes.Normal, "Ready to connect")
            Else
                setAppStatus(MessageTypes.Error, "No Startmedia found")
            End If
            setConnStatus(MessageTypes.Normal, "Offline")
            If IsPG5AddOn = False Then
                If NGT_ChannelInfo.AutoConnect = 1 Then
                    newLogEvent(Now, EventSeverity.INFO, "Try connect PCD (AutoConnect is set)")
                    'Automatically try connect and start
                    callConnect()
                    callStartStop(False)
                Else
                    newLogEvent(Now, EventSeverity.INFO, "Do not yet connect PCD (AutoConnect is not set)")
                End If
            Else
                newLogEvent(Now, EventSeverity.INFO, "Do not yet connect PCD (started as PG5 Add-On)")
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "frmControl_Load error: " & ex.Message)
        End Try
    End Sub


#Region "Initialization: set PG5 settings and load PC settings"
    Private Function setFiles() As Boolean
        Dim sAppPath As String = ""
        Try

            PG5MainVers = ""
            Dim sArg As String = ""
            Dim sPG5 As String = ""
            Dim bCrypt As Boolean = False
            Dim arrFilePaths As String() = Split(Application.CompanyName, " ")
            Dim sBaseDir As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), arrFilePaths(0))
            sBaseDir = IO.Path.Combine(sBaseDir, My.Application.Info.AssemblyName)

            If Not System.IO.Directory.Exists(sBaseDir) Then
                System.IO.Directory.CreateDirectory(sBaseDir)
            End If

            BaseSettingsFileName = IO.Path.Combine(sBaseDir, "BaseSettings." & BaseSettingsExt)

            Dim sLogFileName As String = IO.Path.Combine(sBaseDir, My.Application.Info.AssemblyName & ".log")
            Dim sBackupFileName As String = IO.Path.Combine(sBaseDir, My.Application.Info.AssemblyName & ".bac")
            SettingFileName = IO.Path.Combine(sBaseDir, "Settings.ngtr")
            setLogFile(sLogFileName, sBackupFileName)

            TempDir = IO.Path.Combine(sBaseDir, "Tmp")
            If Not System.IO.Directory.Exists(TempDir) Then
                System.IO.Directory.CreateDirectory(TempDir)
            End If

            'Get command line arguments project .pgZ and PG5_$xxx, if any
            For Each sArg In My.Application.CommandLineArgs
                If bCrypt Then
                    _CryptThisFile = sArg
                ElseIf sArg.EndsWith("." & SettingExt, StringComparison.OrdinalIgnoreCase) Then
                    Dim sLoad As String = sArg
                    If IO.File.Exists(sLoad) Then
                        SettingFileName = sLoad
                        Dim sSettingName As String = IO.Path.GetFileNameWithoutExtension(SettingFileName)
                        Dim sDirectoryName As String = IO.Path.GetDirectoryName(SettingFileName)
                        CompiledFileName = IO.Path.Combine(sDirectoryName, sSettingName & "." & AssembledExt)
                    End If

                ElseIf sArg.StartsWith("PG5=", StringComparison.OrdinalIgnoreCase) Then
                    'Set path ti PG5
                    sPG5 = sArg
                    IsPG5AddOn = True
                ElseIf sArg.StartsWith("-cpt", StringComparison.OrdinalIgnoreCase) Then
                    If sAppPath.Length > 0 Then
                        _CryptThisFile = sAppPath
                    Else
                        bCrypt = True
                    End If

                ElseIf sArg.EndsWith("." & ClearDescriptionFile, StringComparison.OrdinalIgnoreCase) Then
                    'Don't store the text file
                    sAppPath = sArg
                Else
                    newLogEvent(Now, EventSeverity.ERRO, "Unsupported command line argument: " & sArg)
                End If
            Next

            'set the PG5 main version
            setPG5FromPG5GlobalIni(sPG5)
            ExcelVersion = testExcelApplication()
            Return True
        Catch ex As Exception
            MessageBox.Show("setFiles error :   " & ex.Message, "NG-Trace 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Function setPG5FromPG5GlobalIni(ByRef sPG5Vers As String) As Boolean
        'Uses the global PG5 filename if defined in the command line
        'if not defined in the command line uses the last modified PG5.ini version
        Try
            Dim iPG5Vers As Integer = getiPG5Vers(sPG5Vers)
            Dim sPG5GlobalIni As String = getPG5GlobalIni(iPG5Vers)
            Dim sUserKey As String = sPG5GlobalIni.Replace("PG5Global.ini", "User.key")
            Dim sBuffer As String

            If IO.File.Exists(sPG5GlobalIni) Then
                PG5AppsDir = ReadIniFile(sPG5GlobalIni, "Global", "AppsDir")
                PG5LibsDir = ReadIniFile(sPG5GlobalIni, "Global", "LibsDir")
                PG5User = ReadIniFile(sUserKey, "User", "UserName")
            End If

            If iPG5Vers > 21000 Then
                sBuffer = CStr(iPG5Vers)
                PG5MainVers = sBuffer.Substring(0, 2)
                PG5Vers = sBuffer.Substring(0, 1) & "." & sBuffer.Substring(1, 1) & "." & sBuffer.Substring(2, 3)
            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setPG5 error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function setPG5StandAlone(ByRef sPG5Vers As String) As Boolean
        'Uses the global PG5 filename if defined in the command line
        'if not defined in the command line uses the last modified PG5.ini version
        Try
            Dim iPG5Vers As Integer = getiPG5Vers(sPG5Vers)
            Dim sPG5GlobalIni As String = getPG5GlobalIni(iPG5Vers)
            Dim sUserKey As String = sPG5GlobalIni.Replace("PG5Global.ini", "User.key")
            Dim sBuffer As String

            If IO.File.Exists(sPG5GlobalIni) Then
                PG5AppsDir = ReadIniFile(sPG5GlobalIni, "Global", "AppsDir")
                PG5LibsDir = ReadIniFile(sPG5GlobalIni, "Global", "LibsDir")
                PG5User = ReadIniFile(sUserKey, "User", "UserName")
                newLogEvent(Now, EventSeverity.INFO, "setPG5StandAlone based on PG5Global.ini file (" & PG5AppsDir & ")")
            Else
                PG5AppsDir = getPG5ProgramFolder(iPG5Vers)
                PG5LibsDir = ""
                PG5User = "S-Online Tools"
                newLogEvent(Now, EventSeverity.INFO, "setPG5StandAlone based on estimated program folder location (" & PG5AppsDir & ")")
            End If
            If PG5AppsDir.Length > 0 Then
                Dim iPos As Integer = PG5AppsDir.Trim("\"c).LastIndexOfAny("\")
                sBuffer = PG5AppsDir.Trim("\"c).Substring(iPos + 1)
                PG5Vers = sBuffer.Substring(sBuffer.Length - 7)
                PG5MainVers = CStr(CInt(Val(PG5Vers.Replace(".", ""))) \ 1000)
            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setPG5 error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function configIsValid(ByVal sFileName As String) As Boolean
        Try
            If IO.File.Exists(sFileName) Then
                Dim sBufferType As String = ReadIniFile(sFileName, "NGTrace", "Version")
                If Val(sBufferType) > 0 Then Return True
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "configIsValid error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function promtForBufferType(ByVal sFileName As String) As Boolean
        Try
            Dim frmBufferPrompt As New frmBufferTypeSelection(sFileName)
            Dim blDialogResult As MsgBoxResult = CType(frmBufferPrompt.ShowDialog(), MsgBoxResult)

            If blDialogResult = MsgBoxResult.Ok Then
                Return NGT_ChannelInfo.initConfigFile(frmBufferPrompt.SelectedBuffer, sFileName, frmBufferPrompt.UseBufferSymbol, frmBufferPrompt.BufferSymbol)
            Else
                Return False
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "configIsValid error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function readBaseSettings() As Boolean

        Try
            If IO.File.Exists(BaseSettingsFileName) Then
                Dim sKey As String = ReadIniFile(BaseSettingsFileName, "General", "LicenseKey")
                Cryptology.UserKeyTest(sKey, False)

                DisplayName = ReadIniFile(BaseSettingsFileName, "General", "DisplayName", "NG-Trace")
                If DisplayName.IndexOf(" ") > 0 Then
                    DisplayName = DisplayName.Substring(0, DisplayName.IndexOf(" "))
                End If
                Dim arrFilePaths As String() = Split(Application.CompanyName, " ")
                Dim sFullDirName As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), arrFilePaths(0))
                sFullDirName = IO.Path.Combine(sFullDirName, My.Application.Info.AssemblyName)

                sKey = ReadIniFile(BaseSettingsFileName, "General", "BufferText")
                If sKey.Length > 0 Then
                    DisplayBufferText = sKey
                End If

                sKey = ReadIniFile(BaseSettingsFileName, "General", "DisplayIcon")
                If sKey.Length > 0 Then
                    sKey = IO.Path.Combine(sFullDirName, sKey)
                    If IO.File.Exists(sKey) Then
                        DisplayIcon = New Icon(sKey)
                        Return True
                    End If
                End If
            Else
                Dim SwSettings As New System.IO.StreamWriter(BaseSettingsFileName, False, System.Text.Encoding.Default)
                SwSettings.WriteLine(";;NG-Trace 2 basic settings file")
                SwSettings.WriteLine(";;Do not edit this file manually!")
                SwSettings.WriteLine("[General]")
                SwSettings.WriteLine("LicenseKey=")
                SwSettings.WriteLine("DisplayName=" & "NG-Trace 2")
                SwSettings.WriteLine("DisplayIcon=Belrarex.ico")
                SwSettings.WriteLine("BufferText=Buffer")
                SwSettings.Close()
            End If
            Return False

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readBaseSettings error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function readViewSettings(ByRef Channel As NGTraceConfig) As Boolean
        Try
            If IO.File.Exists(SettingFileName) Then
                Dim sVal As String = ReadIniFile(SettingFileName, "View", "DataGridTimeOffset")
                If sVal.Length > 0 Then Channel.ViewSettings.DataGridTimeOffset = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "DataGridTimeOffsetFormat")
                If sVal.Length > 0 Then Channel.ViewSettings.DataGridTimeOffsetFormat = CType(CInt(Val(sVal)), OffsetTimeFormat)
                sVal = ReadIniFile(SettingFileName, "View", "DataGridPCDTime")
                If sVal.Length > 0 Then Channel.ViewSettings.DataGridPCDTime = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "DataGridPCTime")
                If sVal.Length > 0 Then Channel.ViewSettings.DataGridPC_Time = CInt(Val(sVal))

                sVal = ReadIniFile(SettingFileName, "View", "GraphY1Override")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY1Override = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "GraphY1Forced")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY1Forced = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "GraphY1Min")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY1Min = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "GraphY1Max")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY1Max = CInt(Val(sVal))

                sVal = ReadIniFile(SettingFileName, "View", "GraphY2Override")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY2Override = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "GraphY2Forced")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY2Forced = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "GraphY2Min")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY2Min = CInt(Val(sVal))
                sVal = ReadIniFile(SettingFileName, "View", "GraphY2Max")
                If sVal.Length > 0 Then Channel.ViewSettings.GraphY2Max = CInt(Val(sVal))
                newLogEvent(Now, EventSeverity.INFO, "View settings from ngtr file successfully read")
            Else
                newLogEvent(Now, EventSeverity.WARN, "View settings from ngtr not read; file does not exist")
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readViewSettings error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function getOldWindowPosition() As Boolean
        Try
            If IO.File.Exists(BaseSettingsFileName) Then
                Dim iVal As Integer = CInt(ReadIniFile(BaseSettingsFileName, "Window", "PosX", "-1"))
                Dim iPosY As Integer = CInt(ReadIniFile(BaseSettingsFileName, "Window", "PosY", "-1"))
                Dim iSizeX As Integer = CInt(ReadIniFile(BaseSettingsFileName, "Window", "SizeX", "-1"))
                Dim iSizeY As Integer = CInt(ReadIniFile(BaseSettingsFileName, "Window", "SizeY", "-1"))
                Me.Visible = True

                Dim iWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
                Dim iHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height

                If iVal >= 0 And iPosY >= 0 And iSizeX >= 0 And iSizeY >= 0 Then
                    If iVal + iSizeX < iWidth And iPosY + iSizeY < iHeight Then
                        Me.Location = New Point(iVal, iPosY)
                        Me.Width = iSizeX
                        Me.Height = iSizeY
                        newLogEvent(Now, EventSeverity.INFO, "Window position initialized from last shutdown")
                    End If
                End If
            Else
                newLogEvent(Now, EventSeverity.WARN, "Window position settings from Basesettings not read; file does not exist")
            End If
            Return False

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readOldWindowPos error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function writeKeyToBaseSettings() As Boolean
        Try
            If IO.File.Exists(BaseSettingsFileName) Then
                Dim sRead As String = ReadIniFile(BaseSettingsFileName, "General", "LicenseKey")
                If String.Compare(sRead, CStr(UserKey)) <> 0 Then
                    WriteIniFile(BaseSettingsFileName, "General", "LicenseKey", CStr(UserKey))
                    newLogEvent(Now, EventSeverity.INFO, "New user key written to BaseSettings file")
                End If
            Else
                newLogEvent(Now, EventSeverity.ERRO, "writeKeyToBaseSettings error: Cannot find BaseSettings file '" & BaseSettingsFileName & "'")
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeKeyToBaseSettings error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function writePositionToBaseSettings() As Boolean
        Try
            If IO.File.Exists(BaseSettingsFileName) Then
                With Me
                    WriteIniFile(BaseSettingsFileName, "Window", "PosX", CStr(.Location.X))
                    WriteIniFile(BaseSettingsFileName, "Window", "PosY", CStr(.Location.Y))
                    WriteIniFile(BaseSettingsFileName, "Window", "SizeX", CStr(.Width))
                    WriteIniFile(BaseSettingsFileName, "Window", "SizeY", CStr(.Height))
                End With
            Else
                newLogEvent(Now, EventSeverity.ERRO, "writePositionToBaseSettings error: Cannot find BaseSettings file '" & BaseSettingsFileName & "'")
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writePositionToBaseSettings error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function writeViewSettings(ByRef Channel As NGTraceConfig) As Boolean
        Try
            If IO.File.Exists(SettingFileName) Then
                WriteIniFile(SettingFileName, "View", "DataGridTimeOffset", CStr(Channel.ViewSettings.DataGridTimeOffset))
                WriteIniFile(SettingFileName, "View", "DataGridTimeOffsetFormat", CStr(CInt(Channel.ViewSettings.DataGridTimeOffsetFormat)))
                WriteIniFile(SettingFileName, "View", "DataGridPCDTime", CStr(Channel.ViewSettings.DataGridPCDTime))
                WriteIniFile(SettingFileName, "View", "DataGridPCTime", CStr(Channel.ViewSettings.DataGridPC_Time))

                WriteIniFile(SettingFileName, "View", "GraphY1Override", CStr(Channel.ViewSettings.GraphY1Override))
                WriteIniFile(SettingFileName, "View", "GraphY1Forced", CStr(Channel.ViewSettings.GraphY1Forced))
                WriteIniFile(SettingFileName, "View", "GraphY1Min", CStr(Channel.ViewSettings.GraphY1Min))
                WriteIniFile(SettingFileName, "View", "GraphY1Max", CStr(Channel.ViewSettings.GraphY1Max))

                WriteIniFile(SettingFileName, "View", "GraphY2Override", CStr(Channel.ViewSettings.GraphY2Override))
                WriteIniFile(SettingFileName, "View", "GraphY2Forced", CStr(Channel.ViewSettings.GraphY2Forced))
                WriteIniFile(SettingFileName, "View", "GraphY2Min", CStr(Channel.ViewSettings.GraphY2Min))
                WriteIniFile(SettingFileName, "View", "GraphY2Max", CStr(Channel.ViewSettings.GraphY2Max))
                newLogEvent(Now, EventSeverity.INFO, "View Settings written to ngtr file.")
                Return True
            Else
                newLogEvent(Now, EventSeverity.ERRO, "writeViewSettings error: Cannot find Settings file '" & BaseSettingsFileName & "'")
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeViewSettings error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function setStandAloneConfig() As Boolean
        Dim sSettingFile As String
        Dim sPath As String
        Dim arrFilePaths() As String
        Dim sStandAloneFile As String = ""
        Try
            If IO.File.Exists(BaseSettingsFileName) Then
                arrFilePaths = Split(Application.CompanyName, " ")
                sPath = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), arrFilePaths(0))
                sPath = IO.Path.Combine(sPath, My.Application.Info.AssemblyName)
                sStandAloneFile = ReadIniFile(BaseSettingsFileName, "StandAlone", "PG5")

                setPG5StandAlone(sStandAloneFile)

                sSettingFile = ReadIniFile(BaseSettingsFileName, "StandAlone", "ConfigFile")

                If sSettingFile.Length > 0 Then
                    If IO.Path.IsPathRooted(sSettingFile) Then
                        sStandAloneFile = sSettingFile
                    Else
                        sStandAloneFile = IO.Path.Combine(sPath, sSettingFile)
                    End If
                    If IO.File.Exists(sStandAloneFile) Then
                        SettingFileName = sStandAloneFile
                        Return True
                    End If
                Else
                    sStandAloneFile = IO.Path.Combine(sPath, "UserBuffer.ngtr")
                    If IO.File.Exists(sStandAloneFile) Then
                        SettingFileName = sStandAloneFile
                        Return True
                    End If
                End If
            End If

            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setStandAloneConfig error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function writeStandAloneConfigFile(ByRef sNewFile As String) As Boolean
        Try
            If IO.File.Exists(BaseSettingsFileName) Then
                newLogEvent(Now, EventSeverity.INFO, "Updating BaseSettings: Setting StandAlone ConfigFile to  '" & sNewFile & "'")
                WriteIniFile(BaseSettingsFileName, "StandAlone", "ConfigFile", sNewFile)
                Return True
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeStandAloneConfigFile error: " & ex.Message)
            Return False
        End Try
    End Function


    Private Function getPG5ProjDevice(ByVal sSettingsFile As String) As String
        Try
            Dim sDeviceLatest As String = ""
            Dim sDeviceFolder As String
            Dim arrDevicePath As String()
            Dim sProjLatest As String = ""
            Dim sProjectFolder As String
            Dim arrProjPath As String()

            If IO.File.Exists(sSettingsFile) Then
                'Especially after Project / Device copy from other PG5 versions
                'the order that the system.IO.Directory.GetFiles delivers is not the File_Date!
                sDeviceFolder = IO.Path.GetDirectoryName(sSettingsFile)
                arrDevicePath = System.IO.Directory.GetFiles(sDeviceFolder, "*.5hw")
                If arrDevicePath.Length > 0 Then sDeviceLatest = IO.Path.GetFileNameWithoutExtension(arrDevicePath(0))

                sProjectFolder = IO.Path.GetDirectoryName(sDeviceFolder)
                arrProjPath = System.IO.Directory.GetFiles(sProjectFolder, "*.saia5pj")
                If arrProjPath.Length > 0 Then sProjLatest = IO.Path.GetFileNameWithoutExtension(arrProjPath(0))
            End If

            Return sProjLatest & " [" & sDeviceLatest & "]"
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getPG5ProjDevice error: " & ex.Message)
            Return "[]"
        End Try
    End Function

    Private Function getPG5Folder(ByVal sInput As String) As String
        Try
            Dim sOutput As String = "PG5_21"
            Dim sBuffer As String = ""

            If sInput.Length >= 9 Then
                sBuffer = sInput.Substring(4)
            Else
                If sInput.Length = 5 Then
                    sBuffer = sInput
                End If
            End If
            If IsNumeric(sBuffer) Then
                Dim VersionNumber As Integer = CInt(sBuffer)
                If VersionNumber < 22000 Then
                    If sBuffer.Length < 2 Then
                        sOutput = "PG5_20"
                    Else
                        sOutput = "PG5_" & sBuffer.Substring(0, 2)
                    End If
                Else
                    If sBuffer.Length < 3 Then
                        sOutput = "PG5 V2.2.1xx"
                    Else
                        sOutput = "PG5 V" & sBuffer.Substring(0, 1) & "." & sBuffer.Substring(1, 1) & "." & sBuffer.Substring(2, 1) & "xx"
                    End If
                End If
            End If
            Return sOutput
        Catch
            Return "PG5_21"
        End Try
    End Function

    Friend Function SearchNGTFile(ByVal NGTFile As String) As String
        Try
            Dim txtFiles As String()
            Dim sInput As String = ""

            'Get all the directories
            If PG5LibsDir.Length > 0 Then
                Dim directories As String() = IO.Directory.GetDirectories(PG5LibsDir)
                For Each dir As String In directories
                    Dim dirInfo As New IO.DirectoryInfo(dir)
                    sInput = NGTFile & "*.ngtd"
                    txtFiles = IO.Directory.GetFiles(dir, sInput)
                    For Each foundFile As String In txtFiles
                        Return foundFile
                    Next
                    sInput = NGTFile & "*.ngt"
                    txtFiles = IO.Directory.GetFiles(dir, sInput)
                    For Each foundFile As String In txtFiles
                        Return foundFile
                    Next
                Next
            End If
            Return ""
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "SearchNGTFile error: " & ex.Message)
            Return ""
        End Try
    End Function

    Friend Function parseSymbolFile(ByVal sDirectory As String) As Boolean
        'Parse the _Global.sy5 file in the given directory to look for symbols and their defined register addresses
        Try
            Dim sSymbolFile As String = IO.Path.Combine(sDirectory, "_Global.sy5")
            If IO.File.Exists(sSymbolFile) Then
                newLogEvent(Now, EventSeverity.INFO, "Getting symbol definitions from file: '_Global.sy5'")
                If pg5Gate.GetSymbolNamesFromSy5(sSymbolFile, NGT_ChannelInfo.PG5Symbols) Then
                    Return True
                Else
                    newLogEvent(Now, EventSeverity.WARN, "Failed to extract symbol names from PCD file '" & sSymbolFile & "'")
                End If
            Else
                newLogEvent(Now, EventSeverity.WARN, "Could not find _Global.sy5 file in '" & sDirectory & "' for extration of symbol names")
            End If

            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "parseMapFile error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function SearchTextFiles(ByVal sDir1 As String) As Boolean
        Try
            If IO.Directory.Exists(sDir1) Then
                Dim dir1 As New IO.DirectoryInfo(sDir1)
                Dim txtFiles() As IO.FileInfo = dir1.GetFiles("*." & PubEventTextFileExt)
                For Each foundFile As IO.FileInfo In txtFiles
                    ReadTextFile(foundFile.FullName)
                Next
            End If

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "SearchTexteFile error: " & ex.Message)
            Return False
        End Try
    End Function

    Public Function ReadTextFile(ByVal sFile As String) As Boolean
        Dim bOutput As Boolean
        Dim oStream As System.IO.StreamReader = Nothing
        Try
            Dim sLine As String
            Dim sListOfTemplates() As String
            Dim sSection As String
            Dim sKey As String

            If IO.File.Exists(sFile) Then
                newLogEvent(Now, EventSeverity.INFO, "ReadTextFile reads file '" & sFile & "'")

                oStream = New System.IO.StreamReader(sFile)
                Dim iIDnumb As Integer
                Dim objTemplate As ClassApplicationTexts = Nothing
                sSection = ""
                bOutput = False

                While Not oStream.EndOfStream
                    sLine = oStream.ReadLine.Replace(vbTab, " ").Trim
                    If sLine.Length > 0 Then
                        If sLine.StartsWith("[") Then
                            sSection = ""
                            If sLine.Contains("]") Then
                                sSection = sLine.Substring(1, sLine.IndexOf("]") - 1)
                            End If
                        ElseIf sLine.StartsWith(";") Then
                            'ignore comment lines
                        Else
                            If bOutput = False Then
                                If String.Compare(sSection, "NGTrace", True) = 0 Then
                                    'Search in [NGTrace] if there is a key for this Public Event Buffer
                                    If sLine.ToLower.StartsWith("key") Then
                                        sListOfTemplates = sLine.Split("="c)
                                        If sListOfTemplates.Length > 1 Then
                                            sKey = sListOfTemplates(1).Trim
                                            If String.Compare(sKey, NGT_ChannelInfo.DataBlock.ApplicationKey, True) = 0 Then
                                                bOutput = True
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                If String.Compare(sSection, "NGTrace", True) = 0 Then
                                    'Ignore, the section was created for adding the key
                                ElseIf String.Compare(sSection, "Application", True) = 0 Then
                                    'Add the Public Event Buffer (application name and comment text) texts to the list
                                    sListOfTemplates = sLine.Split("="c)
                                    If sListOfTemplates.Count > 1 Then
                                        If IsNumeric(sListOfTemplates(0).Trim) Then
                                            Dim arrTxtCmnt As String() = sListOfTemplates(1).Split(";"c)
                                            If arrTxtCmnt.Length > 1 Then
                                                sKey = arrTxtCmnt(0).Trim
                                                sLine = arrTxtCmnt(1).Trim
                                            Else
                                                sKey = sListOfTemplates(1).Trim
                                                sLine = ""
                                            End If
                                            iIDnumb = CInt(sListOfTemplates(0).Trim)
                                            objTemplate = New ClassApplicationTexts(iIDnumb, sKey)
                                            objTemplate.setComment(sLine)
                                        End If
                                    End If
                                Else
                                    'Add the text template to the list
                                    sListOfTemplates = sLine.Split("="c)
                                    If sListOfTemplates.Count > 1 Then
                                        If IsNumeric(sListOfTemplates(0).Trim) Then
                                            iIDnumb = CInt(sListOfTemplates(0).Trim)
                                            Dim arrTxtCmnt As String() = sListOfTemplates(1).Split(";"c)
                                            If arrTxtCmnt.Length > 1 Then
                                                sKey = arrTxtCmnt(0).Trim
                                            Else
                                                sKey = sListOfTemplates(1).Trim
                                            End If
                                            ' Texts before the Application section have no application to go to.
                                            If objTemplate IsNot Nothing Then objTemplate.addSectionText(sSection, iIDnumb, sKey)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End While
                oStream.Close()
                If Not IsNothing(objTemplate) Then
                    PublicEventBufferTexts.Add(objTemplate)
                    newLogEvent(Now, EventSeverity.INFO, "ReadTextFile found texts for PUEB " & objTemplate.Name & " (" & objTemplate.Sections.Count & " sections)")
                End If
            End If

            If bOutput = False Then
                newLogEvent(Now, EventSeverity.WARN, "ReadTextFile could not find required key (expected: " & NGT_ChannelInfo.DataBlock.ApplicationKey & ")")
            End If
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "ReadTextFile error: " & ex.Message)
            If oStream IsNot Nothing Then oStream.Close()
            Return False
        End Try
    End Function


    Friend Function DefinePubEventConfig(ByRef Config As NGTraceConfig) As Boolean
        Try
            newLogEvent(Now, EventSeverity.INFO, "DefinePubEventConfig for Application Key '" & NGT_ChannelInfo.DataBlock.ApplicationKey & "'")
            Config.DataBlock.HeaderLength = 8
            Config.DataBlock.RecordIndex = 8
            Config.Buffer.RecordLength = 3
            Config.Buffer.Title = "Public Event Buffer"
            If UserLevel < 3 Then
                newLogEvent(Now, EventSeverity.ERRO, "DefinePubEventConfig error: Insufficient user level: " & UserLevel & " < 3")
                Return False
            End If

            Config.Buffer.Info = "Public Event Buffer Info"

            Config.Buffer.Columns = New List(Of BufferColumnConfig)
            Dim bufCol As New BufferColumnConfig(0)
            If Config.readColumn(0, "0,Long,0,,130,Time,%t,0,0,0", bufCol) Then Config.Buffer.Columns.Add(bufCol)
            bufCol = New BufferColumnConfig(1)
            If Config.readColumn(1, "1,Byte,3,,80,Application,%s,0,0,0", bufCol) Then Config.Buffer.Columns.Add(bufCol)
            bufCol = New BufferColumnConfig(2)
            If Config.readColumn(2, "1,Byte,2,,80,Instance,%s,0,0,0", bufCol) Then Config.Buffer.Columns.Add(bufCol)
            bufCol = New BufferColumnConfig(3)
            If Config.readColumn(3, "1,Byte,1,,80,Function,%s,0,0,0", bufCol) Then Config.Buffer.Columns.Add(bufCol)
            If Config.readColumn(4, "1,Byte,0,,80,Error,%s,0,0,0", bufCol) Then Config.Buffer.Columns.Add(bufCol)
            If Config.readColumn(4, "2,Long,0,,80,Parameter,%d,0,0,0", bufCol) Then Config.Buffer.Columns.Add(bufCol)
            newLogEvent(Now, EventSeverity.INFO, "DefinePubEventConfig: Defined Public Event buffer buffer '" & Config.Buffer.Title & "' with " & Config.Buffer.Columns.Count & " columns")

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "DefinePubEventConfig error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function getiPG5Vers(ByVal sInput As String) As Integer
        Dim sOutput As Integer = 0
        Dim sBuffer As String
        Try
            If sInput.Length >= 9 Then
                sBuffer = sInput.Substring(4)
                If IsNumeric(sBuffer) Then sOutput = CInt(sBuffer)
            Else
                If sInput.Length = 5 Then
                    If IsNumeric(sInput) Then sOutput = CInt(sInput)
                End If
            End If
            Return sOutput
        Catch
            Return 0
        End Try
    End Function

    Private Function getPG5GlobalIni(ByVal iPG5Vers As Integer) As String
        Try
            Dim iVers As Integer
            Dim iSubVers As Integer
            Dim sPublic As String
            Dim sGlobalLocation As String

            iVers = iPG5Vers \ 1000
            iSubVers = (iPG5Vers Mod 1000) \ 100
            sGlobalLocation = ""

            Select Case iVers
                Case 21
                    sPublic = Environment.GetEnvironmentVariable("PUBLIC")
                    sGlobalLocation = IO.Path.Combine(sPublic, "SBC", "PG5_21", "LocalDir", "PG5Global.ini")
                    If Not IO.File.Exists(sGlobalLocation) Then
                        'Added to enable Starterkit Dongle 
                        sGlobalLocation = IO.Path.Combine(sPublic, "SBC", "PG5_$21", "LocalDir", "PG5Global.ini")
                    End If
                Case 22
                    sPublic = Environment.GetEnvironmentVariable("PUBLIC")
                    sGlobalLocation = IO.Path.Combine(sPublic, "SBC", "PG5 V2.2." & CStr(iSubVers) & "xx", "LocalDir", "PG5Global.ini")
                    If Not IO.File.Exists(sGlobalLocation) Then
                        'Added to enable noCommPro Dongle (have changed the characters "V2." in "$2." for all PG5_2.30 folders)
                        sGlobalLocation = IO.Path.Combine(sPublic, "SBC", "PG5 $2.2." & CStr(iSubVers) & "xx", "LocalDir", "PG5Global.ini")
                    End If
                Case 23
                    sPublic = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                    sGlobalLocation = IO.Path.Combine(sPublic, "SBC", "PG5 V2.3." & CStr(iSubVers) & "xx", "LocalDir", "PG5Global.ini")
                    If Not IO.File.Exists(sGlobalLocation) Then
                        sGlobalLocation = IO.Path.Combine(sPublic, "SBC", "PG5 $2.3." & CStr(iSubVers) & "xx", "LocalDir", "PG5Global.ini")
                    End If
            End Select
            If IO.File.Exists(sGlobalLocation) Then
                Return sGlobalLocation
            End If
            Return ""
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getPG5GlobalIni error: " & ex.Message)
            Return ""
        End Try
    End Function

    Private Function getPG5ProgramFolder(ByVal iPG5Vers As Integer) As String
        Dim sProgramFolder As String = ""
        Try
            sProgramFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
            sProgramFolder = IO.Path.Combine(sProgramFolder, "SBC")
            Dim file As String
            Dim sBuffer As String
            Dim listOfVersions As New List(Of String)
            For Each dir As String In System.IO.Directory.GetDirectories(sProgramFolder)
                file = IO.Path.Combine(dir, "SCommDrv52.exe")
                If IO.File.Exists(file) Then
                    Dim iPos As Integer = dir.Trim("\"c).LastIndexOfAny("\")
                    listOfVersions.Add(dir.Substring(iPos + 1))
                End If
            Next

            If listOfVersions.Count = 1 Then
                Return IO.Path.Combine(sProgramFolder, listOfVersions(0))
            Else
                For Each sPG5Inst As String In listOfVersions
                    sBuffer = sPG5Inst.Substring(sPG5Inst.Length - 7)
                    sBuffer = sBuffer.Replace(".", "")
                    If Val(sBuffer) \ 1000 = iPG5Vers \ 1000 Then
                        Return IO.Path.Combine(sProgramFolder, sPG5Inst)
                    End If
                Next
            End If
            Return IO.Path.Combine(sProgramFolder, listOfVersions(listOfVersions.Count - 1))
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getPG5GlobalIni error: " & ex.Message)
            Return ""
        End Try
    End Function
#End Region


#Region "General buttons on top"
    Private Sub TabControl1_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs)
        e.UseDefaultCursors = False
    End Sub

    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Try
            callConnect()
            If _TraceStatus = TraceStatuses.Initialized Then
                callStartStop(False)
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnConnect_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub callConnect()
        Try
            If _ConnOpeningOrClosing Then Exit Sub
            If NGT_ChannelInfo.Buffer.StartMedia.Media <> PCDMediaType.Undefined Or NGT_ChannelInfo.Buffer.BufferAddressInConfig Then
                If IsNothing(pg5Gate) Then
                    newLogEvent(Now, EventSeverity.INFO, "Connect command received from User Interface")
                    If setPG5Port() Then
                        _TraceStatus = TraceStatuses.Initialized
                    Else
                        _TraceStatus = TraceStatuses.Disconnected
                        Beep()
                        ' The gateway is still Nothing when making it failed.
                        MsgBox("PCD connection aborted !" & vbCrLf & If(pg5Gate Is Nothing, "", pg5Gate.Conn.ErrMsg))
                    End If
                ElseIf pg5Gate.Conn.Connected Then
                    newLogEvent(Now, EventSeverity.INFO, "Disconnect command received from User Interface")
                    pg5Gate.ClosePG5()
                    pg5Gate = Nothing
                    _TraceStatus = TraceStatuses.Disconnected
                    setConnStatus(MessageTypes.Normal, "Closed")
                    setAppStatus(MessageTypes.Normal, "Ready to connect")
                Else
                    newLogEvent(Now, EventSeverity.INFO, "Reconnect command received from User Interface")
                    If setPG5Port() Then
                        _TraceStatus = TraceStatuses.Initialized
                    Else
                        _TraceStatus = TraceStatuses.Disconnected
                        Beep()
                        MsgBox("PCD connection aborted !" & vbCrLf & pg5Gate.Conn.ErrMsg)
                    End If
                End If
                setGUIControlButtons()
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "callConnect error: " & ex.Message)
        End Try
    End Sub

    Private Sub setGUIControlButtons()
        Try
            Select Case _TraceStatus
                Case TraceStatuses.Disconnected
                    btnConnect.Text = "Connect"
                    'First button is Connect
                    btnStart.Enabled = False
                    btnStart.Text = "Start"
                    btnRunPause.Enabled = False
                    btnRunPause.Text = "Run"
                    btnStop.Enabled = False
                    btnStop.Text = "Stop"
                    btnClear.Enabled = True
                    btnLoad.Enabled = True
                    btnClear.Enabled = True
                    btnExport.Enabled = True
                    btnEditOnline.Enabled = False
                    'Second button is Settings
                    btnEditSettings.Enabled = True
                    btnEditViewConfig.Enabled = True
                    btnEditBufferConfig.Enabled = True
                Case TraceStatuses.Initialized
                    btnConnect.Text = "Disconnect"
                    'First button is Connect
                    btnStart.Enabled = True
                    btnStart.Text = "Start"
                    btnRunPause.Enabled = False
                    btnRunPause.Text = "Run"
                    btnStop.Enabled = False
                    btnStop.Text = "Stop"
                    btnClear.Enabled = True
                    btnLoad.Enabled = True
                    btnClear.Enabled = True
                    btnExport.Enabled = True
                    btnEditOnline.Enabled = False
                    'Second button is Settings
                    btnEditSettings.Enabled = True
                    btnEditViewConfig.Enabled = True
                    btnEditBufferConfig.Enabled = True
                Case TraceStatuses.Stopped
                    btnConnect.Text = "Disconnect"
                    'First button is Connect
                    btnStart.Enabled = True
                    btnStart.Text = "Start"
                    btnRunPause.Enabled = False
                    btnRunPause.Text = "Pause"
                    btnStop.Enabled = False
                    btnStop.Text = "Stop"
                    btnClear.Enabled = True
                    btnLoad.Enabled = True
                    btnClear.Enabled = True
                    btnExport.Enabled = True
                    btnEditOnline.Enabled = True
                    'Second button is Settings
                    btnEditSettings.Enabled = True
                    btnEditViewConfig.Enabled = True
                    btnEditBufferConfig.Enabled = True
                Case TraceStatuses.Running
                    btnConnect.Text = "Disconnect"
                    'First button is Connect
                    btnStart.Enabled = True
                    btnStart.Text = "Restart"
                    btnRunPause.Enabled = True
                    btnRunPause.Text = "Pause"
                    btnStop.Enabled = True
                    btnStop.Text = "Stop"
                    btnLoad.Enabled = False
                    btnClear.Enabled = False
                    btnExport.Enabled = False
                    btnEditOnline.Enabled = True
                    'Second button is Settings
                    btnEditSettings.Enabled = False
                    btnEditViewConfig.Enabled = False
                    btnEditBufferConfig.Enabled = False
                Case TraceStatuses.Paused
                    btnConnect.Text = "Disconnect"
                    'First button is Connect
                    btnStart.Enabled = True
                    btnStart.Text = "Restart"
                    btnRunPause.Enabled = True
                    btnRunPause.Text = "Run"
                    btnStop.Enabled = True
                    btnStop.Text = "Stop"
                    btnClear.Enabled = False
                    btnLoad.Enabled = False
                    btnClear.Enabled = False
                    btnExport.Enabled = True
                    btnEditOnline.Enabled = True
                    'Second button is Settings
                    btnEditSettings.Enabled = False
                    btnEditViewConfig.Enabled = False
                    btnEditBufferConfig.Enabled = False
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Private Sub setGUIStandAlone()
        Try
            If IsPG5AddOn Then
                btnEditBufferConfig.Enabled = True
                btnEditBufferConfig.Visible = True
                gpbSettings.Width = btnEditSettings.Width + btnEditViewConfig.Width + 8 + btnEditBufferConfig.Width + 18
            Else
                btnEditBufferConfig.Enabled = False
                btnEditBufferConfig.Visible = False
                gpbSettings.Width = btnEditSettings.Width + btnEditViewConfig.Width + 18
            End If

            'Edit Online is only possible if an Edit Data Register is define for the Buffer on file
            If NGT_ChannelInfo.Buffer.AddrEditDataReg.Media = PCDMediaType.R Then
                btnEditOnline.Visible = True
            Else
                btnEditOnline.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub hideImportButton()
        Try
            If NGT_ChannelInfo.Buffer.Type = BufferTypes.User Then
                btnLoad.Visible = True
            Else
                btnLoad.Visible = False
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "hideImportButton error: " & ex.Message)
        End Try
    End Sub


    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            callStartStop(True)
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnStart_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnRunPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunPause.Click
        Try
            Select Case _TraceStatus
                Case TraceStatuses.Running
                    newLogEvent(Now, EventSeverity.INFO, "Pause command received from User Interface")
                    ReadTimer.Enabled = False
                    ActiveContainer.newMessage(NGT_ChannelInfo, "Paused by user")
                    _TraceStatus = TraceStatuses.Paused
                    setAppStatus(MessageTypes.Normal, "Reading PCD buffer paused")
                Case TraceStatuses.Paused
                    newLogEvent(Now, EventSeverity.INFO, "Continue command received from User Interface")
                    ActiveContainer.newMessage(NGT_ChannelInfo, "Continued by user")
                    ReadTimer.Enabled = True
                    _TraceStatus = TraceStatuses.Running
                    setAppStatus(MessageTypes.Normal, "Reading PCD buffer...")
                    ActiveContainer.selectLastBuffer()
                Case Else
                    newLogEvent(Now, EventSeverity.ERRO, "Pause command received from User Interface without connection")
                    MessageBox.Show("Please first start the Trace before pausing it.", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
            setGUIControlButtons()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnRunPause_Click error: " & ex.Message)
        End Try
    End Sub

    Friend Sub callStartStop(ByVal bRestart As Boolean)
        Try
            Select Case _TraceStatus
                Case TraceStatuses.Disconnected
                    newLogEvent(Now, EventSeverity.WARN, "Start command received from User Interface without connection")
                    MessageBox.Show("Please first connect to the PCD before starting the trace.", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case TraceStatuses.Initialized
                    If ActiveContainer.addBuffer("started by user") Then
                        newLogEvent(Now, EventSeverity.INFO, "Start command received from User Interface: Added new buffer")
                        ActiveContainer.newMessage(NGT_ChannelInfo, "Started by user")
                        ReadTimer.Interval = 200
                        ReadTimer.Enabled = True
                        _TraceStatus = TraceStatuses.Running
                        setAppStatus(MessageTypes.Normal, "Reading PCD Buffer...")
                    Else
                        newLogEvent(Now, EventSeverity.ERRO, "Start command received from User Interface: Failed to add new buffer")
                        setAppStatus(MessageTypes.Error, "Failed to add new buffer")
                    End If
                Case TraceStatuses.Stopped
                    If ActiveContainer.addBuffer("started by user") Then
                        If bRestart Then
                            newLogEvent(Now, EventSeverity.INFO, "Retart command received from User Interface: Added new buffer")
                        Else
                            newLogEvent(Now, EventSeverity.INFO, "Start command received from User Interface: Added new buffer")
                        End If
                        ActiveContainer.newMessage(NGT_ChannelInfo, "Started by user")
                        ReadTimer.Interval = 200
                        ReadTimer.Enabled = True
                        _TraceStatus = TraceStatuses.Running
                        setAppStatus(MessageTypes.Normal, "Reading PCD Buffer...")
                    Else
                        newLogEvent(Now, EventSeverity.ERRO, "Restart command received from User Interface: Failed to add new buffer")
                        setAppStatus(MessageTypes.Error, "Failed to add new buffer")
                    End If

                Case TraceStatuses.Running, TraceStatuses.Paused
                    If bRestart Then
                        If ActiveContainer.addBuffer("started by user") Then
                            newLogEvent(Now, EventSeverity.INFO, "Restart command received from User Interface: Added new buffer")
                            ActiveContainer.newMessage(NGT_ChannelInfo, "Started by user")
                            ReadTimer.Interval = 200
                            ReadTimer.Enabled = True
                            _TraceStatus = TraceStatuses.Running
                            setAppStatus(MessageTypes.Normal, "Reading PCD Buffer...")
                        End If
                    Else
                        newLogEvent(Now, EventSeverity.INFO, "Stop command received from User Interface")
                        ReadTimer.Enabled = False
                        ActiveContainer.newMessage(NGT_ChannelInfo, "Stopped by user")
                        _TraceStatus = TraceStatuses.Stopped
                        setAppStatus(MessageTypes.Normal, "Reading PCD Buffer stopped")
                    End If
            End Select
            setGUIControlButtons()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "callStartStop error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            callStartStop(False)
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnStop_Click error: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "2. Data Control"

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Try
            If ActiveContainer.importBuffersFromExcel("") Then
                If NGT_ChannelInfo.Enabled Then
                    'show the buffer data (first container, first channel)
                    ActiveContainer.setConfig(NGT_ChannelInfo)
                End If
            End If
            setGUIControlButtons()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnLoad_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            If ActiveContainer.BufferNumber <= 1 Then
                newLogEvent(Now, EventSeverity.INFO, "User command: Clear buffer (only one present)")
                clearBuffer(-2)
            Else
                Dim PromptForm As New frmClearPrompt(ActiveContainer.BufferNumber)
                PromptForm.StartPosition = FormStartPosition.CenterScreen
                Dim UserResult As DialogResult = PromptForm.ShowDialog()
                If UserResult = Windows.Forms.DialogResult.OK Then
                    If PromptForm.KeepThis >= 0 Then
                        newLogEvent(Now, EventSeverity.INFO, "User command: Clear buffers (keep buffer " & PromptForm.KeepThis & ")")
                    Else
                        newLogEvent(Now, EventSeverity.INFO, "User command: Clear buffers (all)")
                    End If
                    clearBuffer(PromptForm.KeepThis)
                End If
            End If
            ActiveContainer.fillCmbBuffer()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnClear_Click error:  " & ex.Message)
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            If ActiveContainer.BufferNumber > 0 Then
                If NGT_ChannelInfo.ExportAuto = 1 Then
                    Dim sFileName As String = NGT_ChannelInfo.getExportFileName()
                    newLogEvent(Now, EventSeverity.INFO, "Quick export: Export all buffers to file '" & sFileName & "'")
                    ActiveContainer.exportBuffers(-1, sFileName)
                Else
                    If ActiveContainer.BufferNumber = 1 Then
                        newLogEvent(Now, EventSeverity.INFO, "User command: Export buffers 0 (the only present buffer)")
                        ActiveContainer.exportBuffers(0, "")
                    Else
                        Dim PromptForm As New frmExportPrompt(ActiveContainer.BufferNumber)
                        PromptForm.StartPosition = FormStartPosition.CenterScreen
                        Dim UserResult As DialogResult = PromptForm.ShowDialog()
                        If UserResult = Windows.Forms.DialogResult.OK Then
                            If PromptForm.ExportThis >= 0 Then
                                newLogEvent(Now, EventSeverity.INFO, "User command: Export buffer buffer '" & PromptForm.ExportThis & "'")
                            Else
                                newLogEvent(Now, EventSeverity.INFO, "User command: Export buffers (all)")
                            End If
                            ActiveContainer.exportBuffers(PromptForm.ExportThis, "")
                        End If
                    End If
                End If
            Else
                newLogEvent(Now, EventSeverity.WARN, "User commanded export failed: Nothing to export")
            End If
            setGUIControlButtons()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnExport_Click error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnEditOnline_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditOnline.Click
        Try
            If NGT_ChannelInfo.Buffer.AddrEditDataReg.Media = PCDMediaType.R Then
                Dim EditOnline As New frmEditOnline(NGT_ChannelInfo.Buffer.AddrEditDataReg)
                EditOnline.StartPosition = FormStartPosition.CenterParent
                EditOnline.ShowDialog()
            Else
                MessageBox.Show("No valid PCD media is defined as Edit Data Register.", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnExport_Click error: " & ex.Message)
        End Try
    End Sub

    Friend Sub clearBuffer(ByVal iKeepThis As Integer)
        Try
            ActiveContainer.clearBuffers(iKeepThis)
            setGUIControlButtons()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnExport_Click error: " & ex.Message)
        End Try
    End Sub

#End Region


#Region "Communication with PG5"

    'Open port to PG5
    Private Function setPG5Port() As Boolean
        Dim bOperate As Boolean = False
        Try
            _ConnOpeningOrClosing = True
            Cursor = Cursors.WaitCursor
            'if port does not exist, create it
            If IsNothing(pg5Gate) Then
                pg5Gate = New PG5Gateway(NGT_ChannelInfo)
                bOperate = True
            End If
            'set parameters
            setTimeoutAndRepet()
            If pg5Gate.OpenPG5 Then
                Dim bOK As Boolean = ActiveContainer.setConfig(NGT_ChannelInfo)
                pg5Gate.UpdateRecorLenght(NGT_ChannelInfo.Buffer.RecordLength)
                Return bOK
            Else
                Return False
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setPG5Port error: " & ex.Message)
            Return False
        Finally
            Cursor = Cursors.Default
            _ConnOpeningOrClosing = False
        End Try
    End Function

    Private Sub setTimeoutAndRepet()
        Try
            pg5Gate.Repetitions = 2
            pg5Gate.DriverTimeout = 1500
            pg5Gate.GatewayTimeout = 3000
        Catch
        End Try
    End Sub

    Friend Sub setConnStatus(ByVal type As MessageTypes, ByVal text As String)
        If Me.InvokeRequired Then
            ' It's on a different thread, so use Invoke            
            Dim d As New SetStatusCallback(AddressOf setConnStatus)
            Me.Invoke(d, New Object() {type, text})
        Else
            ' this is running from correct thread already
            tssConnection.Text = text
            tssConnection.ForeColor = MessageColor(type)
        End If
    End Sub

    Friend Sub setAppStatus(ByVal type As MessageTypes, ByVal text As String)
        If Me.InvokeRequired Then
            Dim d As New SetStatusCallback(AddressOf setAppStatus)
            Me.Invoke(d, New Object() {type, text})
        Else
            ' this is running from correct thread already
            If type = MessageTypes.Warning Then
                tssApplication.Text = "Warning: " & text
            ElseIf type = MessageTypes.Error Then
                tssApplication.Text = "Error: " & text
            Else
                tssApplication.Text = text
            End If
            tssApplication.ForeColor = MessageColor(type)
        End If
    End Sub
#End Region

#Region "Read timer: write cyclic to PG5"
    Private Sub ReadTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadTimer.Tick
        If _ReadTimerBusy Then
            Exit Sub
        End If

        Const sBuff As String = "ReadTimer_Tick"
        Dim iTotal As Integer
        Dim arrValues() As Integer
        Dim bStatus As Boolean
        Dim rStat As PCD_Status
        Dim iLostRecords As Integer

        Try
            _ReadTimerBusy = True
            If NGT_ChannelInfo.ChannelReady Then
                setAppStatus(MessageTypes.Normal, "Reading PCD buffer" & New String("."c, _ReadIndicator))
                _ReadIndicator += 1
                If _ReadIndicator > 9 Then
                    _ReadIndicator = 1
                End If
                rStat = CType(pg5Gate.ReadPCDStatus(bStatus), PCD_Status)
                If bStatus Then
                    If rStat = PCD_Status.PCD_RUN Then
                        If ActiveContainer.BufferType = BufferTypes.User Then
                            'Add new buffer page if the statistics buffer (BufferType = user) in container and
                            'if PCD did a Restart i.e. if PCD comes back to RUN after a period of STOP (STOP_C, STOP_S, STOP_B, STOP_E etc)
                            If ActiveContainer.addBuffer("started because of PCD Restart") Then
                                newLogEvent(Now, EventSeverity.INFO, "Add new NG-Trace buffer (PCD Restart)")
                            Else
                                newLogEvent(Now, EventSeverity.ERRO, "Failed to add new NG-Trace buffer (PCD Restart)")
                            End If
                            'Do not add a new buffer if the circular buffer (BufferType = Events) has been defined
                        Else
                            newLogEvent(Now, EventSeverity.INFO, "PCD Restart: No new buffer (buffer type is: " & ActiveContainer.BufferType.ToString & ")")
                        End If
                    End If

                    If ActiveContainer.newMessage(NGT_ChannelInfo, "New PCD status: " & rStat.ToString) = False Then
                        newLogEvent(Now, EventSeverity.WARN, "Failed to add new message to ActiveContainer")
                    End If
                End If

                'Read the buffer pointers (in NGT_ChannelInfo.DataSet) if in RUN or HALT
                If pg5Gate.ReadDBHeader Then

                    If NGT_ChannelInfo.PCDCommand > 0 Then
                        'Execute the PCD command
                        executePCDCommand(NGT_ChannelInfo.PCDCommand)
                    End If

                    iTotal = pg5Gate.getPtrDelta(NGT_ChannelInfo.DataBlock.RecordPointer)
                    If NGT_ChannelInfo.DataBlock.LastTotalRecords > 0 And NGT_ChannelInfo.DataBlock.TotalRecords > (NGT_ChannelInfo.DataBlock.LastTotalRecords + iTotal) Then
                        iLostRecords = NGT_ChannelInfo.DataBlock.TotalRecords - (NGT_ChannelInfo.DataBlock.LastTotalRecords + iTotal)
                        newLogEvent(Now, EventSeverity.WARN, iLostRecords & " records were lost (buffer filling too fast)")
                        ActiveContainer.newMessage(NGT_ChannelInfo, iLostRecords & " records were lost (buffer filling too fast)")
                    End If

                    If iTotal > 0 Then
                        ReDim arrValues(0)
                        'If there are new values,
                        'fill them into the buffers (the number NGT_ChannelInfo.DataBlock.DeltaRecords gives the amount of records to read)
                        If pg5Gate.ReadDBData(iTotal, arrValues) Then

                            'Pass the new values to the Buffer page in the active container; the pages take the records they require
                            Dim objValues As New List(Of Integer)
                            Dim iVal As Integer
                            For iVal = 0 To arrValues.Count - 1
                                objValues.Add(arrValues(iVal))
                            Next
                            If ActiveContainer.newData(NGT_ChannelInfo, objValues) = False Then
                                newLogEvent(Now, EventSeverity.WARN, "Failed to add new data to ActiveContainer: Disable the buffer")
                                callStartStop(False)
                                setAppStatus(MessageTypes.Warning, "Reading PCD Buffer stopped (buffer full)")
                            End If
                        End If
                    End If
                    'Save the pointer values for next read event
                    updateLastPointers()

                    If NGT_ChannelInfo.PCDCommand > 0 Then
                        resetPCDCommand()
                    End If

                Else
                    If rStat = PCD_Status.PCD_RUN Then
                        newLogEvent(Now, EventSeverity.ERRO, sBuff & " error: " & pg5Gate.ErrorText)
                    Else
                        newLogEvent(Now, EventSeverity.TRCE, sBuff & ": Ignoring failed ReadDBHeader (PCD not in RUN)")
                    End If
                End If
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, sBuff & " error: " & ex.Message)
        Finally
            _ReadTimerBusy = False
        End Try

    End Sub

    Friend Function readDataRegister(ByVal register As PCDMedia) As String
        Try
            Dim present As String = ""
            Dim result As Integer
            If NGT_ChannelInfo.ChannelReady Then
                If pg5Gate.readRegister(register, result) Then
                    present = result.ToString
                End If
            End If
            Return present
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readDataRegister error: " & ex.Message)
            Return ""

        End Try
    End Function

    Friend Function writeDataRegister(ByVal register As PCDMedia, ByVal iNewValue As Integer) As Boolean
        Try
            'Protection, should be checked on GUI; only integer and only register type is accepted
            If IsNumeric(iNewValue) = False Then Return False
            If register.Media <> PCDMediaType.R Then Return False

            If NGT_ChannelInfo.ChannelReady Then
                If pg5Gate.writeRegister(register, iNewValue) Then
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeDataRegister error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub updateLastPointers()
        Try
            NGT_ChannelInfo.DataBlock.LastRecordPointer = NGT_ChannelInfo.DataBlock.RecordPointer
            NGT_ChannelInfo.DataBlock.LastTotalRecords = NGT_ChannelInfo.DataBlock.TotalRecords
        Catch
        End Try
    End Sub

#End Region

#Region "Settings and Configuration"

    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditSettings.Click
        Try
            Dim NewForm As New frmConfiguration(NGT_ChannelInfo)
            NewForm.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub btnEditViewConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditViewConfig.Click
        Try
            Dim NewForm As New frmViewConfiguration(NGT_ChannelInfo)
            NewForm.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub executePCDCommand(ByVal iCmd As Integer)
        Try
            Select Case iCmd
                Case 1
                    newLogEvent(Now, EventSeverity.INFO, "executePCDCommand: Clear all NG-Trace buffers (" & iCmd & ")")
                    clearBuffer(-2)
                    ActiveContainer.addBuffer("start command from PCD (" & iCmd & ")")
                Case 2
                    newLogEvent(Now, EventSeverity.INFO, "executePCDCommand: Add new NG-Trace buffer (" & iCmd & ")")
                    ActiveContainer.addBuffer("start command from PCD (" & iCmd & ")")
                Case 3
                    newLogEvent(Now, EventSeverity.INFO, "executePCDCommand: Clear NG-Trace buffer except the remanent (first) (" & iCmd & ")")
                    clearBuffer(-1)
                    ActiveContainer.addBuffer("start command from PCD (" & iCmd & ")")
                Case 8
                    Dim sExportFileName As String = NGT_ChannelInfo.getExportFileName()
                    newLogEvent(Now, EventSeverity.INFO, "executePCDCommand: Export buffers to file '" & sExportFileName & "' (" & iCmd & ")")
                    ActiveContainer.exportBuffers(-1, sExportFileName)
                Case 9
                    newLogEvent(Now, EventSeverity.INFO, "executePCDCommand: Close application (" & iCmd & ")")
                    Me.Close()
            End Select
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "executePCDCommand error: " & ex.Message)
        End Try
    End Sub

    Private Sub resetPCDCommand()
        Try
            If pg5Gate.resetPCDCommand Then
                newLogEvent(Now, EventSeverity.INFO, "Successfully reset PCD command to 0")
            Else
                newLogEvent(Now, EventSeverity.WARN, "Failed to reset PCD command to 0")
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "resetPCDCommand error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnEditConfig_Click(sender As Object, e As System.EventArgs) Handles btnEditBufferConfig.Click
        Try
            Dim NewForm As New frmBufferConfiguration(NGT_ChannelInfo)
            NewForm.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Help.ShowHelp(Me, "NGTrace2.chm")
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnHelp_Click error: " & ex.Message)
        End Try
    End Sub


#End Region


#Region "Utilities"
    Friend Function testExcelApplication() As Integer
        Dim Excelx As Object = Nothing
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            Excelx = CreateObject("Excel.application", "")
            Return CInt(Val(Excelx.Version))
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "testExcelApplication error (no Excel found): " & ex.Message)
            Return 0
        Finally
            If Excelx IsNot Nothing Then
                Excelx.Quit()
                releaseObject(Excelx)
            End If
        End Try
    End Function

    Private Sub releaseObject(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

#End Region

#Region "Close app"
    Private Sub frmControl_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing
        Try
            writePositionToBaseSettings()

            newLogEvent(Now, EventSeverity.SYST, "Closing application")
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "frmControl_Closing error: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "About button"
    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click

        If IsNothing(About_Box) Then
            About_Box = New frmAboutBox
        ElseIf About_Box.IsDisposed Then
            About_Box = New frmAboutBox
        End If
        About_Box.Show()
        About_Box.TopLevel = True
        About_Box.Activate()

    End Sub

#End Region

End Class
