' Connects to a controller through a native connector, validates a trace data block held there,
' and reads its header, its record ring and single registers. It also loads symbol tables from a
' file or from a helper tool's output. OpenPG5 runs the whole start-up chain in order: resolve the
' buffer address, connect, test the start medium, read the controller info, read the DB header,
' then read the status. ReadDBHeader fills the shared NGTraceConfig and sets ChannelReady, which
' ReadDBData and OpenPG5 both require. ReadDBData and getPtrDelta then rely on RecordIndex,
' TotalLength and LastRecordPointer from that config. Failures are reported as a False return plus
' text in _ErrMsg, _ErrorText or _msg, and status changes go to the forms and the event log
' through DisplayStatus.
Imports System.IO.Ports
Imports System.Threading
Imports System.Text
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports System.Threading.Semaphore
Imports System.Diagnostics
Imports System.Runtime.InteropServices.Marshal

#Region "Model (M)"

Public Class PG5Gateway
    Private _displayGrid As DataGridView
    Private _msg As String = String.Empty
    Private _Telegram As String = String.Empty
    Private _TimeStamp As DateTime
    Private _Channel As String
    Private _ErrorText As String
    Private _type As MessageTypes
    Private _driverTimeout As Integer    ' Time-out dans le driver (50ms Unit)
    Private _repetitions As Integer      ' Nombre de répétitions en cas de time-out dans la gateway
    Private _gatewayTimeout As Integer ' Time-out dans la gateway sur la réponse d'un télégramme
    Private _RxBufferStr As String
    Private _Busy As Boolean ' Gateway occupied if true; false if free
    Private _KeepCount As Integer
    ''' <summary>
    ''' Last status seen by ReadPCDStatus, used only to detect changes. It starts as offline, so the
    ''' first read of any other status is reported as a change.
    ''' </summary>
    Private _LastPCDStatus As PCD_STATUS

    Private MessageColor() As Color = {Color.Blue, Color.Green, Color.Black, Color.Orange, Color.Red}
    ''' <summary>
    ''' Created with one free slot and a maximum of one, so at most one holder can own it at a time.
    ''' </summary>
    Private COMSemaphore As Semaphore 'To share data between Slave process and user...
    Private _PG5Connector As NativeMethods
    ''' <summary>
    ''' Failure text for most gateway steps. It is separate from _ErrorText, which is the field the
    ''' ErrorText property exposes.
    ''' </summary>
    Private _ErrMsg As String

    ''' <summary>
    ''' Configuration object shared with the caller by reference. Header fields, record pointers and
    ''' the ChannelReady flag are read from it and written back to it, so other holders see every
    ''' change.
    ''' </summary>
    Private _NGTraceConfig As NGTraceConfig
    Private Tel As NGTraceTelegramm


    Public Property Channel() As String
        Get
            Return _Channel
        End Get
        Set(ByVal value As String)
            _Channel = value
        End Set
    End Property

    Public ReadOnly Property Conn As PcdConnection
        Get
            Return _PG5Connector.Connector
        End Get
    End Property


    ''' <summary>
    ''' Returns an empty string while no error text has been set, so callers never receive Nothing.
    ''' Only showPG5Setup and NGT_TestStartMedium write this text.
    ''' </summary>
    Public ReadOnly Property ErrorText As String
        Get
            If IsNothing(_ErrorText) Then
                Return ""
            Else
                Return _ErrorText
            End If
        End Get
    End Property

    Public ReadOnly Property IsConnected As Integer
        Get
            Return _PG5Connector.Connector.Connected
        End Get
    End Property

    Public Property DisplayTelegrams() As DataGridView
        Get
            Return _displayGrid
        End Get
        Set(ByVal Value As DataGridView)
            _displayGrid = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _msg
        End Get
        Set(ByVal Value As String)
            _msg = Value
        End Set
    End Property


    Public Property DriverTimeout As Integer
        Get
            Return _driverTimeout
        End Get
        Set(value As Integer)
            _driverTimeout = value
        End Set
    End Property

    Public Property Repetitions As Integer
        Get
            Return _repetitions
        End Get
        Set(value As Integer)
            _repetitions = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in units of 100 using integer division, so the value is rounded down on the way in.
    ''' For example, setting 250 stores 2 and reads back as 200, and any value below 100 reads back
    ''' as 0.
    ''' </summary>
    Public Property GatewayTimeout As Integer
        Get
            Return _gatewayTimeout * 100
        End Get
        Set(value As Integer)
            _gatewayTimeout = value \ 100
        End Set
    End Property

    Public ReadOnly Property RxBufferStr As String
        Get
            Return _RxBufferStr
        End Get
    End Property


    ''' <summary>
    ''' True only while ClosePG5 is running; its Finally block resets it even if the close fails.
    ''' </summary>
    Public ReadOnly Property Busy As Boolean
        Get
            Return _Busy
        End Get
    End Property
    Public Property KeepCount As Integer
        Get
            Return _KeepCount
        End Get
        Set(value As Integer)
            _KeepCount = value
        End Set
    End Property


    ''' <summary>
    ''' Starts with the controller assumed offline and the gateway free, then builds the native
    ''' connector from the shared config. The connector must exist before any other member runs,
    ''' because almost every method dereferences it.
    ''' </summary>
    Friend Sub New(ByRef NGTrace_Config As NGTraceConfig)
        Me._NGTraceConfig = NGTrace_Config
        Me._Busy = False
        Me._LastPCDStatus = PCD_STATUS.PCD_OFFLINE
        _PG5Connector = New NativeMethods(Me._NGTraceConfig)

        ' The Boolean result of InitSComm52 is not acted on, since both branches are empty, so
        ' construction goes on whether or not the settings file was read.
        If _PG5Connector.InitSComm52(SettingFileName) Then    ' S-Bus connection details are written to INI file
        Else
        End If

        COMSemaphore = New Semaphore(1, 1)

    End Sub

    Friend Sub showPG5Setup()
        Try
        Catch ex As Exception
            _ErrorText = "showPG5Setup Error : " & ex.Message
        End Try

    End Sub


    ''' <summary>
    ''' Writes each byte as two hex digits followed by one space, then uppercases the whole string.
    ''' For example, the bytes 10 and 255 become "0A FF ", with a trailing space.
    ''' </summary>
    Private Function ByteToHex(ByVal comByte() As Byte) As String
        'create a new StringBuilder object()
        Dim builder As New StringBuilder(comByte.Length * 3)
        'loop through each byte in the array
        For Each data As Byte In comByte
            builder.Append(Convert.ToString(data, 16).PadLeft(2, "0"c).PadRight(3, " "c)) 'convert the byte to a string and add to the stringbuilder
        Next
        Return builder.ToString().ToUpper() 'return the converted value
    End Function


    ''' <summary>
    ''' Sends the text to the application status when bToApp is set, and to the connection status
    ''' otherwise. It always writes a log entry as well, whatever the message type.
    ''' </summary>
    <STAThread()> Private Sub DisplayStatus(ByVal type As MessageTypes, ByVal msg As String, Optional ByRef bToApp As Boolean = False)
        If bToApp Then
            frmControl.setAppStatus(type, msg)
        Else
            frmControl.setConnStatus(type, msg)
        End If

        ' Error and NotAddressed are logged as errors, Warning as a warning, and every other type
        ' as information.
        If type = MessageTypes.Error Or type = MessageTypes.NotAddressed Then
            newLogEvent(Now, EventSeverity.ERRO, "PG5Gateway " & type.ToString & ": " & msg)
        ElseIf type = MessageTypes.Warning Then
            newLogEvent(Now, EventSeverity.WARN, "PG5Gateway " & type.ToString & ": " & msg)
        Else
            newLogEvent(Now, EventSeverity.INFO, "PG5Gateway " & type.ToString & ": " & msg)
        End If
    End Sub

    ''' <summary>
    ''' Parses a tab-separated symbol file into Symbols, keeping only F, I, O and R media. It
    ''' returns True whenever the file exists, even if no line matched. It returns False when the
    ''' file is missing or any read or parse step throws.
    ''' </summary>
    Friend Function GetSymbolNamesFromSy5(ByVal sGlobalSy5File As String, ByRef Symbols As SymbolContainer) As Boolean
        Dim reader As StreamReader
        Dim sLine As String
        Dim feld() As String
        Dim sDataType, sAddress, sName, sComment As String
        Dim bDataLine As Boolean

        Try
            ' Symbols is replaced before any check, so a missing file or an exception still leaves
            ' the caller holding an empty container.
            Symbols = New SymbolContainer

            If File.Exists(sGlobalSy5File) Then

                reader = New StreamReader(sGlobalSy5File, System.Text.Encoding.Default)

                Do While Not reader.EndOfStream
                    sLine = reader.ReadLine.Trim
                    ' One-character lines are skipped, as are lines starting with ";", "_", "$" or
                    ' a digit. Only the remaining lines are split on tabs.
                    If sLine.Length > 1 Then
                        If sLine.StartsWith(";") Then
                            bDataLine = False
                        ElseIf sLine.StartsWith("_") Then
                            'ignore private symbole names, array names starting with "_"
                        ElseIf IsNumeric(sLine.Substring(0, 1)) Then
                        ElseIf sLine.StartsWith("$", StringComparison.OrdinalIgnoreCase) Then
                            'ignore system symbol name starting with "$"
                        Else : feld = sLine.Split(ControlChars.Tab)
                            ' A data line needs at least four fields, with EQU (any case) in the
                            ' second. For example, "Pump\tEQU\tF\t100" gives name Pump, type F and
                            ' address 100.
                            If feld.Length > 3 Then
                                sComment = ""
                                If String.Compare(feld(1), "EQU", True) = 0 Then
                                    sName = feld(0).Trim
                                    sDataType = feld(2).Trim
                                    sAddress = feld(3).Trim
                                    ' Array or range notation is cut at the bracket, so "100[8]"
                                    ' becomes "100" and only the first address is kept.
                                    If sAddress.Contains("[") Then  'range or array range notation
                                        sAddress = sAddress.Substring(0, sAddress.IndexOf("["))
                                    End If
                                    If feld.Count > 4 Then
                                        If feld(4).Trim.StartsWith(";") Then
                                            sComment = feld(4).Trim.Substring(1)
                                        End If
                                    End If

                                    ' The type and address are joined with a space into the text
                                    ' that PCDMedia parses, for example "F 100".
                                    Dim addr As New PCDMedia(sDataType & " " & sAddress)

                                    If addr.Media = PCDMediaType.F OrElse addr.Media = PCDMediaType.I OrElse addr.Media = PCDMediaType.O OrElse addr.Media = PCDMediaType.R Then
                                        addr.SetSymbolName(sName)
                                        addr.SetSymbolComment(sComment)
                                        Symbols.addMedia(addr)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop
                reader.Close()
                Return True
            End If

            Return False

        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Runs SymDisp52.exe from PG5AppsDir on the given file and parses its comma-separated symbol
    ''' table from standard output. It returns True only when both files exist and the tool exits
    ''' with code 0. Symbols is reset first, so on any failure it is empty or partly filled.
    ''' </summary>
    Friend Function GetSymbolNamesFromPCD(ByVal sPCDFile As String, ByRef Symbols As SymbolContainer) As Boolean
        Dim reader As ProcessStartInfo
        Dim process As Process = Nothing
        Dim sDispExe As String

        Dim feld() As String
        Dim sDataType, sAddress, sName, sComment As String
        Dim bDataLine As Boolean
        Dim sLine As String

        Try
            Symbols = New SymbolContainer

            If File.Exists(sPCDFile) Then
                sDispExe = Path.Combine(PG5AppsDir, "SymDisp52.exe")

                If File.Exists(sDispExe) Then
                    reader = New ProcessStartInfo()
                    reader.FileName = sDispExe
                    ' The path is wrapped in quotes so that a file path containing spaces reaches
                    ' the tool as a single argument.
                    reader.Arguments = ControlChars.Quote & sPCDFile & ControlChars.Quote
                    reader.WorkingDirectory = PG5AppsDir
                    reader.RedirectStandardOutput = True
                    reader.CreateNoWindow = True
                    ' UseShellExecute must be False for standard output to be redirected.
                    reader.UseShellExecute = False
                    reader.StandardOutputEncoding = Encoding.ASCII
                    process = Process.Start(reader)

                    ' Output is read to the end before WaitForExit. Otherwise a full output pipe
                    ' could leave the tool blocked on writing while this code waits for it to
                    ' exit.
                    Do While Not process.StandardOutput.EndOfStream
                        sLine = process.StandardOutput.ReadLine

                        ' Parsing is switched on by the table title line and switched off again by
                        ' a dashed separator, so lines outside that section are ignored.
                        If sLine.StartsWith("PUBLIC SYMBOL TABLE", StringComparison.OrdinalIgnoreCase) Then bDataLine = True

                        If bDataLine Then
                            If sLine.Length > 1 Then
                                If sLine.StartsWith("---------------------") Then
                                    bDataLine = False
                                ElseIf sLine.StartsWith("_") Then
                                    'ignore private symbole names, array names starting with "_"
                                ElseIf IsNumeric(sLine.Substring(0, 1)) Then
                                ElseIf sLine.StartsWith("Symbol,", StringComparison.OrdinalIgnoreCase) Then
                                    'ignore table header
                                ElseIf sLine.StartsWith(" ", StringComparison.OrdinalIgnoreCase) Then
                                    'ignore table header
                                ElseIf sLine.StartsWith(" ", StringComparison.OrdinalIgnoreCase) Then
                                    'ignore table header
                                Else : feld = sLine.Split(",")
                                    ' A row needs at least six comma-separated fields. Name, type,
                                    ' address and comment are taken from fields 0, 2, 4 and 5;
                                    ' fields 1 and 3 are not used.
                                    If feld.Length > 5 Then
                                        sName = feld(0).Trim
                                        sDataType = feld(2).Trim
                                        sAddress = feld(4).Trim
                                        sComment = feld(5).Trim

                                        Dim addr As New PCDMedia(sDataType & " " & sAddress)

                                        If addr.Media = PCDMediaType.F OrElse addr.Media = PCDMediaType.I OrElse addr.Media = PCDMediaType.O OrElse addr.Media = PCDMediaType.R Then
                                            addr.SetSymbolName(sName)
                                            addr.SetSymbolComment(sComment)
                                            Symbols.addMedia(addr)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Loop
                    process.WaitForExit()
                    ' A non-zero exit code falls through to return False, even though symbols may
                    ' already have been added.
                    If process.ExitCode = 0 Then Return True
                End If
            End If
            Return False

        Catch ex As Exception
            Return False
        Finally
            ' Also after an error, so the tool's output pipe is not left open.
            If process IsNot Nothing Then process.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Brings the connection up in a fixed order: resolve the DB address, connect, test the start
    ''' medium, read the controller info, read the DB header, then read the status. Each failed step
    ''' closes the connection and returns False. If the connection is already open, all of that is
    ''' skipped and the result depends only on ChannelReady.
    ''' </summary>
    Friend Function OpenPG5() As Boolean
        Dim PCDStatus As PCD_STATUS
        Dim IsNewStatus As Boolean
        Dim Symbols As New List(Of PCDMedia)

        Try
            DisplayStatus(MessageTypes.Normal, "Opening connection...")

            If Not (_PG5Connector.Connector.Connected) Then

                ' With the buffer address in the config, the DB address is taken from the symbol
                ' whose name matches BufferDBSymbol (ignoring case). If no symbol matches, the
                ' address stays unchanged. Without a configured address, a start medium must be
                ' defined instead.
                If _NGTraceConfig.Buffer.BufferAddressInConfig Then
                    If getChannelsSymbols(Symbols) Then
                        For Each sym As PCDMedia In Symbols
                            If String.Compare(sym.SymbolName, _NGTraceConfig.Buffer.BufferDBSymbol, True) = 0 Then
                                _NGTraceConfig.DataBlock.Address = sym.Address
                            End If
                        Next
                    End If
                ElseIf _NGTraceConfig.Buffer.StartMedia.Media = PCDMediaType.Undefined Then
                    _ErrMsg = "No Gateway DB information : " & _PG5Connector.Connector.ErrMsg
                    Return False
                End If

                If _PG5Connector.PCD_CONNECT_SCOM(-1, "") Then
                    DisplayStatus(MessageTypes.Normal, "Test NG-Trace Handshake")
                    ' The start medium test must come before ReadDBHeader, because for a register
                    ' start medium it is the step that sets DataBlock.Address.
                    If Not NGT_TestStartMedium() Then
                        _msg = "NG-Trace start medium invalid !"
                        DisplayStatus(MessageTypes.Error, "NG-Trace start medium invalid !", True)
                        ' The connector's message is copied before ClosePG5 runs, so _ErrMsg keeps
                        ' the text from the step that failed rather than what remains after the
                        ' disconnect.
                        Dim ErrMsg As String = _PG5Connector.Connector.ErrMsg
                        ClosePG5()

                        _ErrMsg = ErrMsg
                        Return False
                    End If

                    If Not ReadPCDInfo() Then
                        DisplayStatus(MessageTypes.Error, "PCD information invalid !", True)
                        Dim ErrMsg As String = _PG5Connector.Connector.ErrMsg
                        ClosePG5()

                        _ErrMsg = ErrMsg
                        Return False
                    End If

                    If Not ReadDBHeader() Then
                        _msg = "NG-Trace DB invalid !"
                        DisplayStatus(MessageTypes.Error, "NG-Trace DB header invalid !", True)
                        Dim ErrMsg As String = _PG5Connector.Connector.ErrMsg
                        ClosePG5()

                        _ErrMsg = ErrMsg
                        Return False
                    End If

                    ' The first status read after connecting counts as a change if the status
                    ' differs from the stored one, so DisplayStatus reports it.
                    PCDStatus = ReadPCDStatus(IsNewStatus)

                    _msg = "PG5 opened at " & Format(Date.Now, "dd.MM.yyyy HH:mm:ss") & " (" & PCDStatus.ToString & ")"

                    DisplayStatus(MessageTypes.Normal, _msg)

                    ' KeepCount is reset to zero on each new connection.
                    _KeepCount = 0
                    setConnIndication()
                Else
                    _msg = "NG-Trace DB Handshake error !"
                    DisplayStatus(MessageTypes.Error, "NG-Trace Failed to open S-Bus connection !", False)
                    Dim ErrMsg As String = _PG5Connector.Connector.ErrMsg
                    ClosePG5()

                    _ErrMsg = ErrMsg
                    Return False
                End If
            End If

            ' Reached on a fresh connection and also when the connection was already open. In both
            ' cases, a channel without a valid DB header makes the call fail.
            If Not _NGTraceConfig.ChannelReady Then
                _msg = _PG5Connector.Connector.ErrMsg
                DisplayStatus(MessageTypes.Error, _msg, False)
                Return False
            End If

            Return True

        Catch ex As Exception
            _msg = ex.Message
            DisplayStatus(MessageTypes.Error, _msg, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks that the trace buffer can be located and stores its DB address in the config. When
    ''' BufferVers is 0, a configured address must lie in 0..7999; otherwise a register start medium
    ''' must hold the marker "D" in its high 16 bits. Every path that does not return True clears
    ''' ChannelReady, and so does a BufferVers of 1.
    ''' </summary>
    Friend Function NGT_TestStartMedium() As Boolean
        Dim iMedAddr As Integer
        Dim MedVersi As Integer
        Dim Value() As Integer = New Integer() {0}

        Try
            If _NGTraceConfig.BufferVers = 0 Then
                If _NGTraceConfig.Buffer.BufferAddressInConfig Then
                    If _NGTraceConfig.DataBlock.Address >= 0 And _NGTraceConfig.DataBlock.Address < 8000 Then
                        Return True
                    Else
                        _ErrorText = "Invalid buffer DB address (" & _NGTraceConfig.DataBlock.Address & ")"
                    End If
                ElseIf _NGTraceConfig.Buffer.StartMedia.Media = PCDMediaType.R Then

                    ' The register packs the marker and the DB number into one value. For example,
                    ' 68 * 65536 + 120 = 4456568 splits into a high part of 68 (Asc("D")) and a
                    ' low part of 120, which becomes DataBlock.Address.
                    If _PG5Connector.PCD_READREGISTER(_NGTraceConfig.Buffer.StartMedia.Address, 1, Value) Then
                        iMedAddr = Value(0) \ 65536  'MedAddr
                        If Not (iMedAddr = Asc("D")) Then
                            _ErrorText = "Invalid start register content"
                            Return False
                        Else
                            MedVersi = Value(0) Mod 65536  'MedVers
                            _NGTraceConfig.DataBlock.Address = MedVersi
                            Return True
                        End If
                    End If
                End If
            ElseIf _NGTraceConfig.BufferVers = 1 Then
            End If
            ' Reached when a configured address is out of range, when the register read fails, or
            ' for an unsupported buffer version.
            _NGTraceConfig.ChannelReady = False
            Return False
        Catch ex As Exception
            _ErrMsg = "NGT_TestStartMedium Error : " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the record length in the shared config. It returns False only if that assignment
    ''' throws.
    ''' </summary>
    Friend Function UpdateRecorLenght(ByVal iRecLen As Integer) As Boolean
        Try
            _NGTraceConfig.DataBlock.RecordLength = iRecLen
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the DB header words and copies them into the config. It checks the application key and
    ''' the total length, then sets the header layout for the recognised trace version. ChannelReady
    ''' is set only after a known version has been handled, so any other exit leaves it unchanged.
    ''' </summary>
    Friend Function ReadDBHeader() As Boolean
        Dim Value() As Integer
        Dim bSuccess As Boolean

        Try
            ReDim Value(26)  'Index von 0 - 26 = 27 Elemente

            bSuccess = _PG5Connector.PCD_READDBELEMENTS(_NGTraceConfig.DataBlock.Address, 0, 26, Value, 0)

            If bSuccess Then
                With _NGTraceConfig
                    ' Words 0 and 1 each hold four characters, which ReadString unpacks most
                    ' significant byte first.
                    .DataBlock.TraceVersion = ReadString(Value(0))
                    .DataBlock.ApplicationKey = ReadString(Value(1))
                    ' ReadString returns four characters on success and an empty string on error,
                    ' so this check rejects a key that could not be read.
                    If Len(.DataBlock.ApplicationKey) < 4 Then
                        _ErrMsg = "Malformed Application key in DB Header: " & _NGTraceConfig.DataBlock.ApplicationKey
                        Return False
                    End If
                    .DataBlock.ApplicationVersion = Value(2)
                    ' The sign is dropped before the range check, so a stored value of -500 is
                    ' accepted as length 500. The length must end up in 1..16383.
                    .DataBlock.TotalLength = Math.Abs((Value(3)))
                    If .DataBlock.TotalLength < 1 Or .DataBlock.TotalLength > 16383 Then
                        _ErrMsg = "Invalid DB length in header : " & .DataBlock.TotalLength
                        Return False
                    End If
                    .DataBlock.TotalRecords = Value(4)
                    .DataBlock.RecordPointer = Math.Abs(Value(5))
                    .DataBlock.StringIndex = Value(6)
                    .DataBlock.TotalLengthInRecords = Value(7)

                    ' The version decides where records start. NGT1 and NGT2 use a header of 8 or
                    ' 16 elements and count records from that offset. NGT3 has a 24-element header
                    ' and RecordIndex 0. Only NGT2 and NGT3 read the command word and the serial
                    ' number.
                    Select Case .DataBlock.TraceVersion
                        Case "NGT1" ' Original version <2.3.10
                            ' Wahrscheinlich php: V2 in der Version NGT1 ohne Sonderfunktionen
                            ' (gateway 1 oder 2, Fehlercodes etc..)
                            .DataBlock.Version = 1
                            .DataBlock.HeaderLength = 8
                            .DataBlock.RecordIndex = (.DataBlock.HeaderLength)

                            .PCDCommand = 0
                            .PCDLastCommand = 0

                        Case "NGT2" ' Version "nh2", ab Revision_2.3.1
                            ' (php-level => Serial Number hinzu, 'Command' ersetzt 'Gateway')
                            .DataBlock.Version = 2
                            .DataBlock.HeaderLength = 16
                            .DataBlock.RecordIndex = .DataBlock.HeaderLength

                            ' The serial number is built from word 11 as the high part and word 10
                            ' as the low part.
                            .PCDSerialNumber = getSerialNumber(Value(11), Value(10))

                            .PCDCommand = Value(8)
                            .PCDLastCommand = .PCDCommand

                        Case "NGT3"
                            'Version NGT3: PG5 NGTrace.pdb #1.05
                            ' (php-level => Address/Value handshake instead of one Value)
                            .DataBlock.Version = 3
                            .DataBlock.HeaderLength = 24
                            .DataBlock.RecordIndex = 0   ' DB header is exluded from records, DB-Index starts with first record at 0....
                            .PCDSerialNumber = getSerialNumber(Value(11), Value(10))

                            .PCDCommand = Value(8)
                            .PCDLastCommand = .PCDCommand

                            .DataBlock.hasTimeOffset = Value(9)

                            .DataBlock.RecordLength = Value(12)
                            .DataBlock.DBCount = Value(13)
                            .DataBlock.DescriptionTextAddress = Value(14)
                            ' The header stores no year, so both timestamps are built in the
                            ' current year.
                            .DataBlock.TimeStampMS1 = getDateTime(Now.Year, Value(15))
                            .DataBlock.TimeStampMS1_RecPtr = Value(16)
                            .DataBlock.TimeStampMS2 = getDateTime(Now.Year, Value(17))
                            .DataBlock.TimeStampMS2_RecPtr = Value(18)
                            .DataBlock.MaxValueX = Value(19)
                            .DataBlock.MaxValueY1 = Value(20)
                            .DataBlock.MaxValueY2 = Value(21)

                            .DataBlock.Reserve1 = Value(22)
                            .DataBlock.Reserve2 = Value(23)
                        Case Else
                            _ErrMsg = "Unknown Trace Version in DB Header : " & .DataBlock.TraceVersion
                            Return False
                    End Select
                    .ChannelReady = True  ' Lese-Versuch ist gestartet. 
                End With

            Else
                newLogEvent(Now, EventSeverity.WARN, "Failed to read DB header : " & _PG5Connector.Connector.ErrMsg)
                _ErrMsg = "Error when reading DB header : " & _PG5Connector.Connector.ErrMsg
                Return False
            End If
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "@@@ ReadDBHeader")
            _ErrMsg = "ReadDBHeader Error : " & ex.Message
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Clears the command word, element 8, which ReadDBHeader reads as PCDCommand. This is done
    ''' only for NGT2 and NGT3 headers; NGT1 and unknown versions fail with a message.
    ''' </summary>
    Friend Function resetPCDCommand() As Boolean
        Try
            Select Case _NGTraceConfig.DataBlock.TraceVersion
                Case "NGT1"
                    _ErrMsg = "Invalid Datablock.TraceVersion: NGT1"
                    Return False

                Case "NGT2", "NGT3"
                    Return _PG5Connector.PCD_WRITEDBELEMENT(_NGTraceConfig.DataBlock.Address, 8, 1, 0)
                Case Else
                    _ErrMsg = "Invalid Datablock.TraceVersion: " & _NGTraceConfig.DataBlock.TraceVersion
                    Return False
            End Select
        Catch ex As Exception
            _ErrMsg = "ReadDBHeader Error : " & ex.Message
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Joins two 32-bit words into one 64-bit value. The low word is masked so that its sign bit
    ''' does not spread into the high half. For example, a high word of 1 and a low word of -1 give
    ''' 8589934591.
    ''' </summary>
    Private Function getSerialNumber(ByVal iHighWord As Integer, ByVal iLowWord As Integer) As Long
        Dim result As Long = 0
        Dim Lowresult As Long = 0

        Try
            ' Serial number of the PCD, MSW first
            result = CLng(iHighWord) << 32
            Lowresult = iLowWord
            Lowresult = Lowresult And &HFFFFFFFFL
            result = result Or Lowresult

            Return result

        Catch ex As Exception
            Return 0
        End Try
    End Function

    ' RRMMTTHHNNSS implemented to increase range of NTGRACE2 from Jan to Nov year20xx
    Private Function getDateTime(ByVal year As Integer, reg As Long) As DateTime
        ' Splits a packed decimal register into month, day, hour, minute and second, two digits
        ' each from the left, and combines them with the given year.
        Dim aMonth(5) As Long


        Try
            '  RRMMTTHHNNSS
            ' 1411122030

            If reg < 0 Then
                Return "Invalid time"
            End If

            ' Example: 312143005 gives month 3 (312143005 \ 100000000), then day 12, hour 14,
            ' minute 30 and second 5.
            aMonth(0) = reg \ 100000000
            reg = reg Mod 100000000
            aMonth(1) = reg \ 1000000
            reg = reg Mod 1000000
            aMonth(2) = reg \ 10000
            reg = reg Mod 10000
            aMonth(3) = reg \ 100

            aMonth(4) = reg Mod 100

            Return New DateTime(year, aMonth(0), aMonth(1), aMonth(2), aMonth(3), aMonth(4))

        Catch ex As Exception
            ' Any part that cannot form a valid date, such as a month of 14, leads to this fixed
            ' fallback value.
            Return #1/1/2000#
        End Try

    End Function


    ''' <summary>
    ''' Reads up to iRecNbr records from the ring, starting after LastRecordPointer, into Data. A
    ''' read that runs past TotalLength is split in two: the tail of the area first, then the rest
    ''' from RecordIndex. It returns False if the channel is not ready, if any block read fails, or
    ''' if an exception occurs, for example from a zero effective record length in the division.
    ''' </summary>
    Friend Function ReadDBData(ByVal iRecNbr As Integer, ByRef Data() As Integer) As Boolean
        Dim buffer() As Integer
        Dim pcdRecIndex As Integer
        Dim pcdLength As Integer
        Dim RecordLength As Integer
        Dim pcdTotalLength As Integer
        Dim NbrOfRecordsAvailInPCD As Integer
        Dim iBytesRead As Integer
        Dim bSuccess As Boolean

        Try

            If Not _NGTraceConfig.ChannelReady Then Return False

            RecordLength = _NGTraceConfig.DataBlock.EffRecordLength
            pcdRecIndex = _NGTraceConfig.DataBlock.RecordIndex
            pcdTotalLength = _NGTraceConfig.DataBlock.TotalLength

            ' Berechnung der Anzahl der Eintraege im Platzhalter (Anz. Rec % Rec.Laenge)
            NbrOfRecordsAvailInPCD = (pcdTotalLength - pcdRecIndex) \ RecordLength

            ' The request is capped at the number of whole records that fit between RecordIndex
            ' and TotalLength.
            If iRecNbr > NbrOfRecordsAvailInPCD Then
                iRecNbr = NbrOfRecordsAvailInPCD
            End If

            pcdLength = iRecNbr * RecordLength 'Target array length
            ReDim buffer(pcdLength - 1)

            ' Ermittlung der ersten zulesenden Speicheradresse
            Dim PCDCurrentRecPtr As Integer
            ' The pointer counts records, so it is turned into an element offset. If the offset
            ' passes TotalLength, one full ring length is subtracted.
            If _NGTraceConfig.DataBlock.LastRecordPointer > 0 Then
                PCDCurrentRecPtr = pcdRecIndex + _NGTraceConfig.DataBlock.LastRecordPointer * RecordLength
                If PCDCurrentRecPtr > pcdTotalLength Then
                    PCDCurrentRecPtr -= NbrOfRecordsAvailInPCD * RecordLength
                End If
            Else
                PCDCurrentRecPtr = pcdRecIndex
            End If

            ' Gesamtlaenge aztuell zulesender Bytes >= Platzhalter?
            iBytesRead = 0
            Dim PCDAreaOffSet, iBytesAvail As Integer
            ' Wrap-around example: TotalLength 1016, RecordIndex 16, RecordLength 10 and
            ' LastRecordPointer 98 give a start of 996. Five records need 50 elements, so 20 are
            ' read at 996, then the remaining 30 from offset 16.
            If (PCDCurrentRecPtr + pcdLength) > pcdTotalLength Then

                ' Länge der max. lesbaren Bytes im Speicher
                iBytesAvail = pcdTotalLength - PCDCurrentRecPtr

                PCDAreaOffSet = PCDCurrentRecPtr

                ' solange verfuegbarer Platz > 32 (CRLF Laenge) => Lesebedarf
                Do While iBytesAvail > 32
                    ' Reads in blocks of 32. Each block is written into buffer at iBytesRead, so
                    ' the pieces end up next to each other in order.
                    bSuccess = _PG5Connector.PCD_READDBELEMENTS(_NGTraceConfig.DataBlock.Address, PCDAreaOffSet, 32, buffer, iBytesRead)
                    If Not bSuccess Then
                        Return False
                    End If
                    iBytesRead += 32
                    PCDAreaOffSet += 32
                    iBytesAvail -= 32
                    pcdLength -= 32
                Loop

                ' Rest-Bytes kleiner als 32 => Lesebedarf
                bSuccess = _PG5Connector.PCD_READDBELEMENTS(_NGTraceConfig.DataBlock.Address, PCDAreaOffSet, iBytesAvail, buffer, iBytesRead)
                If Not bSuccess Then
                    Return False
                End If

                iBytesRead += iBytesAvail
                pcdLength -= iBytesAvail

                ' After the tail has been read, reading continues from the first record position.
                PCDCurrentRecPtr = pcdRecIndex
            End If

            ' Weitere zulesende Bytes > 32 => Lesebedarf
            PCDAreaOffSet = PCDCurrentRecPtr
            ' The same 32-element blocking is used for the part that does not wrap, or for the
            ' remainder after a wrap.
            Do While pcdLength > 32
                bSuccess = _PG5Connector.PCD_READDBELEMENTS(_NGTraceConfig.DataBlock.Address, PCDAreaOffSet, 32, buffer, iBytesRead)
                If Not bSuccess Then
                    Return False
                End If
                iBytesRead += 32
                PCDAreaOffSet += 32
                pcdLength -= 32
            Loop

            ' Rest > 0 => Lesebedarf (Rest < 32)
            bSuccess = _PG5Connector.PCD_READDBELEMENTS(_NGTraceConfig.DataBlock.Address, PCDAreaOffSet, pcdLength, buffer, iBytesRead)
            If Not bSuccess Then
                Return False
            End If

            ' Data is resized to exactly the records read, so the caller's array length equals the
            ' capped record count times the record length.
            ReDim Data(iRecNbr * RecordLength - 1)

            Array.Copy(buffer, Data, iRecNbr * RecordLength)

            Return True
        Catch ex As Exception
            Return False
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Reads the firmware information into the config's PCD object. It returns False on failure or
    ''' on an exception, without setting any error text itself.
    ''' </summary>
    Friend Function ReadPCDInfo() As Boolean
        Try
            If _PG5Connector.PCD_READFWVERSION_SCOM(_NGTraceConfig.PCD) Then
                Return True
            Else ' ERROR
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads one register. It returns False without a read for any medium other than R, or if the
    ''' read fails; iValue changes only on success.
    ''' </summary>
    Friend Function readRegister(ByVal register As PCDMedia, ByRef iValue As Integer) As Boolean
        Dim PCDValues() As Integer

        Try
            If register.Media = PCDMediaType.R Then
                ReDim PCDValues(0)

                If _PG5Connector.PCD_READREGISTER(register.Address, 1, PCDValues) Then
                    iValue = PCDValues(0)
                    Return True
                End If
            End If

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one register. Only media of type R are written; anything else returns False.
    ''' </summary>
    Friend Function writeRegister(ByVal register As PCDMedia, ByVal iValue As Integer) As Boolean

        Try
            If register.Media = PCDMediaType.R Then

                If _PG5Connector.PCD_WRITEREGISTER(register.Address, iValue) Then
                    Return True
                End If
            End If

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns True unless reading the config throws.
    ''' </summary>
    Friend Function setConnIndication() As Boolean
        Try

            If _NGTraceConfig.DataBlock.Version > 0 Then
                ' At first connection: set common indication
            End If

            Return True

        Catch ex As Exception
            _ErrMsg = "setConnIndication error : " & ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns how many new records there are between the last and the new record pointer, counting
    ''' the wrap of the ring. If TotalRecords has fallen below its previous value, the buffer is
    ''' treated as restarted and counting starts from 0.
    ''' </summary>
    Friend Function getPtrDelta(ByVal iNewPtr As Integer) As Integer
        Dim iLastRec As Integer

        Try
            '   Fix problem when then counter of the PCD DB is reset:
            If _NGTraceConfig.DataBlock.TotalRecords < _NGTraceConfig.DataBlock.LastTotalRecords Then
                iLastRec = 0
                newLogEvent(Now, EventSeverity.INFO, "PG5Gateway info: Detected buffer reset on PCD")
            Else
                iLastRec = _NGTraceConfig.DataBlock.LastRecordPointer
            End If

            If iNewPtr >= iLastRec Then
                Return (iNewPtr - iLastRec)
            Else
                ' Wrap case: with room for 100 records, a last pointer of 95 and a new pointer of
                ' 3, the delta is 100 - 95 + 3 = 8.
                Return ((_NGTraceConfig.DataBlock.TotalLength - _NGTraceConfig.DataBlock.HeaderLength) \ (_NGTraceConfig.DataBlock.EffRecordLength) - iLastRec + iNewPtr)
            End If

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Writes the handshake value to element 14, but only for header versions above 2. Older
    ''' versions return True without writing anything.
    ''' </summary>
    Friend Function NGTrace_SetHandshake(ByVal newValue As Integer) As Boolean
        Try
            If _NGTraceConfig.DataBlock.Version > 2 Then
                Return _PG5Connector.PCD_WRITEDBELEMENT(_NGTraceConfig.DataBlock.Address, 14, 1, newValue)
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the controller status and reports it only when it differs from the last one. A change
    ''' to run is shown as normal, any other change as a warning. The result is returned both as the
    ''' value and, through bIsNewStatus, as a change flag.
    ''' </summary>
    Public Function ReadPCDStatus(ByRef bIsNewStatus As Boolean) As Long
        Dim Status As PCD_STATUS, bSuccess As Boolean

        Try
            bSuccess = (_PG5Connector.PCD_READSTATUS_SCOM(Status, False))
            ' A failed read is treated as offline, so a lost link shows up as a status change.
            If Not bSuccess Then Status = PCD_STATUS.PCD_OFFLINE

            'Display status message in case of Status changement
            If _LastPCDStatus <> Status Then
                bIsNewStatus = True
                _msg = "PCD status changed to " & Status.ToString

                If Status = PCD_STATUS.PCD_RUN Then
                    DisplayStatus(MessageTypes.Normal, _msg, False)
                Else
                    DisplayStatus(MessageTypes.Warning, _msg, False)
                End If
            Else
                bIsNewStatus = False
            End If

            _LastPCDStatus = Status
            Return Status

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "@@@ ReadPCDStatus")
            ' -99 is returned only after an exception; it is not one of the status values read
            ' from the controller.
            Return -99
        End Try
    End Function

    ''' <summary>
    ''' Unpacks a 32-bit value into four characters, highest byte first. Negative input is first
    ''' shifted into the unsigned range by adding 2^32. If anything fails, it shows a message box
    ''' and returns an empty string.
    ''' </summary>
    Public Function ReadString(ByVal reg As Integer) As String
        Dim k2Exp24 As New Decimal(16777216)
        Dim k2Exp16 As Long = 65536
        Dim k2Exp8 As Long = 256
        Dim Reste As New Decimal(0)
        Dim daten(4) As Long
        Dim x As New Decimal(0)
        Dim y As New Decimal(0)

        Try

            If reg < 0 Then
                x = New Decimal(CDbl(reg) + 4294967296)   '2^32
            Else
                x = New Decimal(reg)
            End If
            ' Each byte is found by dividing by 2^24, 2^16 and 2^8 in turn and taking what is left
            ' over.
            daten(3) = Int(x / k2Exp24)
            y = New Decimal(daten(3))
            Reste = CDec(x - y * k2Exp24)
            daten(2) = Int(Reste / k2Exp16)


            daten(1) = Int((Reste - daten(2) * k2Exp16) / k2Exp8)
            Reste = Reste - daten(2) * k2Exp16
            daten(0) = CLng(Reste - daten(1) * k2Exp8)

            ' Example: 1313297459 splits into 78, 71, 84 and 51, which gives "NGT3".
            ReadString = Chr(daten(3)) & Chr(daten(2)) & Chr(daten(1)) & Chr(daten(0))
        Catch ex As Exception
            MsgBox("Error in ReadString function." & vbCr & ex.Message, MsgBoxStyle.Exclamation, "NGTrace")
            Err.Clear()
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Shuts the connection down while marking the gateway busy. When connected, it clears the DB
    ''' handshake, reports the close, then disconnects. The message shows whether the handshake
    ''' write worked, but both cases are reported as normal. Exceptions are swallowed, so callers
    ''' cannot tell whether the close succeeded.
    ''' </summary>
    Friend Sub ClosePG5()
        Try
            _Busy = True
            If _PG5Connector.Connector.Connected Then

                ' Clearing the handshake needs the link, so it must run before the disconnect.
                If (NGTrace_SetHandshake(0)) Then
                    _msg = "PG5 closed at " & Date.Now

                    _type = MessageTypes.Normal
                Else
                    _msg = "PG5 closed (DB handshake Error) at " & Date.Now

                    _type = MessageTypes.Normal
                End If

                DisplayStatus(_type, _msg, False)

                'close S-Bus connection:
                _PG5Connector.PCD_DISCONNECT_SCOM()

            Else
                'Already closed
            End If

        Catch ex As Exception
            'Do nothing...
        Finally
            ' Reset in Finally so that an exception during the close never leaves Busy set.
            _Busy = False
        End Try

    End Sub


End Class
#End Region
