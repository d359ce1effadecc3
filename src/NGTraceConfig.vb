' Loads, saves and converts one trace buffer configuration kept in an INI-style settings file, and
' turns it into a compile file of NGTR__ macro calls. ReadConfig reads the shared CONNECTION keys
' and the buffer type, replaces Buffer with a fresh BufferConfig of that type, and hands off to
' readStandardBuffer, readUserBuffer or readPublicEventBuffer; the Public type takes its start
' register from a _System.sy5 symbol file in the same folder instead. writeConfiguration,
' writeAppSettings and writeStandAloneOnlineSettings write the same keys back, and initConfigFile
' seeds a new file with defaults. Column definitions round-trip as comma-separated lines through
' createColumn and readColumn, using paired string and enum converters for value sizes and display
' formats. After loading, setActiveBuffer resolves where the buffer lives, and
' compileConfiguration writes the loaded Buffer out as macro calls.
Imports System.IO
Imports System.Text

''' <summary>
''' Holds the settings of one trace buffer together with the application and stand-alone connection
''' settings. The methods here read and write these members in place; most of them catch their own
''' exceptions, log them and return False or a fallback value, so callers learn of failures only
''' through results and the event log.
''' </summary>
Public Class NGTraceConfig

    Public Property Name As String
    Public Property BufferVers As Integer
    Public Property Enabled As Boolean
    Public Property AutoConnect As Integer
    Public Property ChannelReady As Boolean
    Public Property Timeout As Boolean
    Public Property NGTraceVersion As Integer
    ''' <summary>
    ''' Filled from the NGTrace/Version key by ReadConfig and written back unchanged by
    ''' writeConfiguration; a file created by initConfigFile starts at 2.
    ''' </summary>
    Public Property ConfigVersion As Integer
    Public Property DBAddress As Integer
    Public Property PG5Symbols As SymbolContainer
    ''' <summary>
    ''' ReadConfig replaces this object with a new BufferConfig of the type named in the file before
    ''' the type-specific reader fills it, so a reference taken before ReadConfig still points at
    ''' the old buffer.
    ''' </summary>
    Public Property Buffer As BufferConfig
    ''' <summary>
    ''' Its Address is set by setActiveBuffer when the buffer location comes from a symbol; no other
    ''' method in this class writes it.
    ''' </summary>
    Public Property DataBlock As NGTraceDB
    Public Property PCD As PCDInfo
    Public Property PCDSerialNumber As Long
    Public Property PCDCommand As Integer
    Public Property PCDLastCommand As Integer
    Public Property StandAloneConn As StandAloneConfig
    ''' <summary>
    ''' Base name used by getExportFileName; an empty string selects the built-in fallback name.
    ''' </summary>
    Public Property ExportFileTemplate As String
    Public Property ExportAuto As Integer
    ''' <summary>
    ''' Any value above 0 makes getExportFileName add a timestamp to the template name.
    ''' </summary>
    Public Property ExportIndexed As Integer
    Public Property ExportRawData As Integer
    Public Property ViewSettings As ViewConfig

    ''' <summary>
    ''' Creates every object-typed member, so the read, write and compile methods can use Buffer,
    ''' StandAloneConn and the others without Nothing checks; Buffer starts as a Standard buffer
    ''' until ReadConfig replaces it.
    ''' </summary>
    Public Sub New()
        AutoConnect = 0
        PCDCommand = -1
        PCDLastCommand = -1
        PCDSerialNumber = 0
        PCD = New PCDInfo()
        Buffer = New BufferConfig(BufferTypes.Standard)
        DataBlock = New NGTraceDB()
        StandAloneConn = New StandAloneConfig()
        PG5Symbols = New SymbolContainer()
        ExportFileTemplate = ""
        ExportAuto = 0
        ExportIndexed = 0
        ExportRawData = 0
        ViewSettings = New ViewConfig()
    End Sub


    ''' <summary>
    ''' Returns False only when the file is missing or an exception escapes; a failure inside one of
    ''' the type readers is logged, yet the method still returns True. The application values read
    ''' first go into this object, while the type readers also copy some CONNECTION values into
    ''' Buffer.
    ''' </summary>
    Friend Function ReadConfig(ByRef sSettingsFile As String)
        Try
            If File.Exists(sSettingsFile) Then
                'read config file here
                ConfigVersion = Val(ReadIniFile(sSettingsFile, "NGTrace", "Version", 0))
                ' These five application values are written back under the same keys by
                ' writeAppSettings.
                AutoConnect = Val(ReadIniFile(sSettingsFile, "CONNECTION", "AutoConnect", 0))
                ExportFileTemplate = ReadIniFile(sSettingsFile, "CONNECTION", "ExportFile", "")
                ExportAuto = Val(ReadIniFile(sSettingsFile, "CONNECTION", "AutoExport", 0))
                ExportIndexed = Val(ReadIniFile(sSettingsFile, "CONNECTION", "IndexFile", 0))
                ExportRawData = Val(ReadIniFile(sSettingsFile, "CONNECTION", "ExportRawData", 0))

                ' The stored number is cast to BufferTypes; Val turns non-numeric text into 0. A
                ' number that matches none of the three cases leaves Buffer as it was, reads
                ' nothing buffer-specific and still ends in True.
                Select Case CType(Val(ReadIniFile(sSettingsFile, "NGTrace", "UserBuffer", 0)), BufferTypes)
                    Case BufferTypes.Standard
                        newLogEvent(Now, EventSeverity.INFO, "Config file for Standard buffer '" & sSettingsFile & "'")
                        ' In each case Buffer is replaced before the reader runs, because the
                        ' readers write into whatever object Buffer currently refers to.
                        Buffer = New BufferConfig(BufferTypes.Standard)
                        If Not readStandardBuffer(sSettingsFile) Then newLogEvent(Now, EventSeverity.ERRO, "ReadConfig error: Could not read Standard buffer config from file '" & sSettingsFile & "'")
                    Case BufferTypes.User
                        newLogEvent(Now, EventSeverity.INFO, "Config file for User buffer '" & sSettingsFile & "'")
                        Buffer = New BufferConfig(BufferTypes.User)
                        If Not readUserBuffer(sSettingsFile) Then newLogEvent(Now, EventSeverity.ERRO, "ReadConfig error: Could not read User Buffer from file '" & sSettingsFile & "'")
                    Case BufferTypes.Public
                        newLogEvent(Now, EventSeverity.INFO, "Config file for Public buffer '" & sSettingsFile & "'")
                        Buffer = New BufferConfig(BufferTypes.Public)
                        If Not readPublicEventBuffer(sSettingsFile) Then newLogEvent(Now, EventSeverity.ERRO, "ReadConfig error: Could not read Public Event Buffer from file '" & sSettingsFile & "'")
                End Select
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "ReadConfig error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the Version key plus the keys for the current Buffer.Type. Unlike writeAppSettings
    ''' and writeStandAloneOnlineSettings it does not test File.Exists first. Returns False only
    ''' when an exception is thrown.
    ''' </summary>
    Friend Function writeConfiguration(ByVal sSettingsfile As String) As Boolean

        Try
            newLogEvent(Now, EventSeverity.INFO, "Start writing Buffer configuration to file '" & sSettingsfile & "'")
            WriteIniFile(sSettingsfile, "NGTrace", "Version", CStr(ConfigVersion))

            If Buffer.Type = BufferTypes.Standard Then

                ' The Standard type is stored as the literal 0 here, while the other branch and
                ' initConfigFile store the enum number of the type.
                WriteIniFile(sSettingsfile, "NGTrace", "UserBuffer", 0)
                ' For Standard buffers StartReg holds Address only; readStandardBuffer reads it
                ' back with Val and prefixes "R ", so a stored 2000 becomes PCDMedia("R 2000").
                WriteIniFile(sSettingsfile, "CONNECTION", "StartReg", Buffer.StartMedia.Address)
                ' In symbol mode only the symbol name is stored; setActiveBuffer later resolves
                ' the DB address from BufferDBSymbol.
                If Buffer.BufferAddressInConfig Then
                    WriteIniFile(sSettingsfile, "CONNECTION", "BufferAddressInConfig", "1")
                    WriteIniFile(sSettingsfile, "CONNECTION", "BufferDBSymbol", Buffer.BufferDBSymbol)
                Else
                    WriteIniFile(sSettingsfile, "CONNECTION", "BufferAddressInConfig", "0")
                    WriteIniFile(sSettingsfile, "CONNECTION", "StartReg", Buffer.StartMedia.Address)
                End If

                newLogEvent(Now, EventSeverity.INFO, "Finished writing Standard buffer configuration to file")

            Else 'user buffer type

                ' Every type other than Standard takes this branch and is stored as its number.
                WriteIniFile(sSettingsfile, "NGTrace", "UserBuffer", CInt(Buffer.Type))
                ' These reset the other CONNECTION values to fixed defaults on each save.
                ' writeAppSettings has to run afterwards for the user's choices to survive.
                WriteIniFile(sSettingsfile, "CONNECTION", "StartReg", 0)
                WriteIniFile(sSettingsfile, "CONNECTION", "AutoConnect", 0)
                ' ReadInterval, MaxRows and MaxGraph are the only CONNECTION values in this block
                ' taken from Buffer; readUserBuffer reads them back into the same properties.
                WriteIniFile(sSettingsfile, "CONNECTION", "ReadInterval", Buffer.ReadIntervalMS)
                WriteIniFile(sSettingsfile, "CONNECTION", "MaxRows", Buffer.MaxRows)
                WriteIniFile(sSettingsfile, "CONNECTION", "MaxGraph", Buffer.MaxGraph)
                WriteIniFile(sSettingsfile, "CONNECTION", "AutoExport", 0)
                WriteIniFile(sSettingsfile, "CONNECTION", "IndexFile", 0)
                WriteIniFile(sSettingsfile, "CONNECTION", "ExportFile", "NGTrace.xlsx")

                WriteIniFile(sSettingsfile, "USER_BUFFER", "Title", Buffer.Title)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "HeaderKey", Buffer.HeaderKey)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "HeaderType", CStr(Buffer.HeaderType))
                WriteIniFile(sSettingsfile, "USER_BUFFER", "DefinePositionManually", CStr(Buffer.DefinePositionManually))
                If Buffer.BufferAddressInConfig Then
                    WriteIniFile(sSettingsfile, "CONNECTION", "BufferAddressInConfig", "1")
                    WriteIniFile(sSettingsfile, "CONNECTION", "BufferDBSymbol", Buffer.BufferDBSymbol)
                Else
                    WriteIniFile(sSettingsfile, "CONNECTION", "BufferAddressInConfig", "0")
                    ' Non-Standard buffers store the full address text under USER_BUFFER, which
                    ' readUserBuffer passes straight to the PCDMedia constructor.
                    WriteIniFile(sSettingsfile, "USER_BUFFER", "StartReg", Buffer.StartMedia.FullAddress)
                End If
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordInterval", Buffer.RecordIntervalMS)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordChange", Buffer.RecordDelta)
                ' Stored as its enum number; readUserBuffer converts it back with Val.
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordMemory", CInt(Buffer.RecordMemory))
                ' The key is spelled RecordLenght here, in initConfigFile and in readUserBuffer;
                ' all three must keep the same spelling or the record length is lost on reload.
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordLenght", Buffer.RecordLength)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordNumber", Buffer.RecordNumber)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "GraphXLabel", Buffer.GraphXLabel)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "GraphY1Label", Buffer.GraphY1Label)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "GraphY2Label", Buffer.GraphY2Label)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "GraphY1Max", Buffer.GraphY1Max)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "GraphY2Max", Buffer.GraphY2Max)
                ' Each command address is stored as FullAddress text and rebuilt with New PCDMedia
                ' in readUserBuffer under the same key name.
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordEnable", Buffer.AddrRecordEnable.FullAddress)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "RecordCommand", Buffer.AddrRecordCmd.FullAddress)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "ClearBuf", Buffer.AddrClearCommand.FullAddress)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "SerialNr", Buffer.AddrSerialNumer.FullAddress)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "CloseNgt", Buffer.AddrNGTRCommand.FullAddress)
                WriteIniFile(sSettingsfile, "USER_BUFFER", "EditDataReg", Buffer.AddrEditDataReg.FullAddress)

                'write columns
                Dim sResult As String
                Dim iIndex As Integer = 1
                ' The count goes in before the ColumnN keys; readUserBuffer uses it to decide how
                ' many ColumnN keys to read.
                WriteIniFile(sSettingsfile, "USER_BUFFER", "Column", Buffer.Columns.Count)
                ' Keys are numbered from 1 (Column1, Column2, ...) to match readUserBuffer, which
                ' reads "Column" & k + 1 for k counting from 0.
                For Each col As BufferColumnConfig In Buffer.Columns
                    ' createColumn returns an empty string on error, which is still written;
                    ' readColumn later rejects that entry because it splits into fewer than eight
                    ' fields.
                    sResult = createColumn(col)
                    WriteIniFile(sSettingsfile, "USER_BUFFER", "Column" & iIndex, sResult)
                    iIndex += 1
                Next

                newLogEvent(Now, EventSeverity.INFO, "Finished writing User Buffer configuration to file")

            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeConfiguration error:  " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Updates the GoOnline channel and station keys that readStandAloneOnlineSettings reads. It
    ''' only changes an existing file and returns False when the file is missing.
    ''' </summary>
    Friend Function writeStandAloneOnlineSettings(ByVal sSettingsfile As String) As Boolean

        Try
            'check file
            If File.Exists(sSettingsfile) Then

                newLogEvent(Now, EventSeverity.INFO, "Start writing Stand-alone online settings to file '" & sSettingsfile & "'")

                If StandAloneConn.Mode = OnlineModes.Socket Then
                    ' SOCKET and S-Bus USB are the exact Channel texts
                    ' readStandAloneOnlineSettings compares against, ignoring case; every mode
                    ' other than Socket is saved as S-Bus USB with an empty DeviceName.
                    WriteIniFile(sSettingsfile, "GoOnline", "Channel", "SOCKET")
                    WriteIniFile(sSettingsfile, "GoOnline", "DeviceName", StandAloneConn.IPAddr)
                Else
                    WriteIniFile(sSettingsfile, "GoOnline", "Channel", "S-Bus USB")
                    WriteIniFile(sSettingsfile, "GoOnline", "DeviceName", "")
                End If

                ' Station is written in both branches; only the AutoStation flag differs, and
                ' readStandAloneOnlineSettings treats a value of 1 as on.
                If StandAloneConn.SBusAutoStation Then
                    WriteIniFile(sSettingsfile, "GoOnline", "Station", CStr(StandAloneConn.SBusAddr))
                    WriteIniFile(sSettingsfile, "GoOnline", "AutoStation", "1")
                Else
                    WriteIniFile(sSettingsfile, "GoOnline", "Station", CStr(StandAloneConn.SBusAddr))
                    WriteIniFile(sSettingsfile, "GoOnline", "AutoStation", "0")
                End If

            Else
                newLogEvent(Now, EventSeverity.INFO, "Cannot write Stand-alone online settings to file (file not present)")
                Return False
            End If

            newLogEvent(Now, EventSeverity.INFO, "Finished writing Stand-alone online settings to file")
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeStandAloneOnlineSettings error:  " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Stores the user's AutoConnect and export choices in the CONNECTION section of an existing
    ''' file, under the keys ReadConfig reads. Running it after writeConfiguration restores the
    ''' choices that method resets. Returns False if the file is missing.
    ''' </summary>
    Friend Function writeAppSettings(ByVal sSettingsfile As String) As Boolean

        Try
            'check file
            If File.Exists(sSettingsfile) Then

                newLogEvent(Now, EventSeverity.INFO, "Start writing Application settings to file '" & sSettingsfile & "'")

                WriteIniFile(sSettingsfile, "CONNECTION", "AutoConnect", CStr(AutoConnect))
                WriteIniFile(sSettingsfile, "CONNECTION", "AutoExport", CStr(ExportAuto))
                WriteIniFile(sSettingsfile, "CONNECTION", "IndexFile", CStr(ExportIndexed))
                WriteIniFile(sSettingsfile, "CONNECTION", "ExportFile", ExportFileTemplate)
                WriteIniFile(sSettingsfile, "CONNECTION", "ExportRawData", CStr(ExportRawData))

            Else
                newLogEvent(Now, EventSeverity.INFO, "Cannot write Stand-alone online settings to file (file not present)")
                Return False
            End If

            newLogEvent(Now, EventSeverity.INFO, "Finished writing Application settings to file")
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeAppSettings error:  " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Seeds a new settings file with default keys for the chosen buffer type, so ReadConfig can
    ''' load it. BufferSymbol is read only for a Standard buffer with bUseBufferSymbol set; User
    ''' buffers always get a fixed symbol name, and Public buffers get only a StartReg entry.
    ''' </summary>
    Friend Function initConfigFile(ByVal BufferType As BufferTypes, ByVal sFile As String, ByVal bUseBufferSymbol As Boolean, ByRef BufferSymbol As PCDMedia)

        Try

            ' New files always get version 2, whatever ConfigVersion holds.
            WriteIniFile(sFile, "NGTrace", "Version", "2")
            ' Stored as the enum number, which ReadConfig casts back to choose the reader.
            WriteIniFile(sFile, "NGTrace", "UserBuffer", CStr(CInt(BufferType)))

            Select Case BufferType

                Case BufferTypes.Standard

                    If bUseBufferSymbol Then
                        WriteIniFile(sFile, "CONNECTION", "BufferAddressInConfig", "1")
                        WriteIniFile(sFile, "CONNECTION", "BufferDBSymbol", BufferSymbol.SymbolName)
                    Else
                        WriteIniFile(sFile, "CONNECTION", "BufferAddressInConfig", "0")
                        WriteIniFile(sFile, "CONNECTION", "StartReg", 0)
                    End If

                    WriteIniFile(sFile, "CONNECTION", "AutoConnect", 0)
                    WriteIniFile(sFile, "CONNECTION", "ReadInterval", 1000)
                    WriteIniFile(sFile, "CONNECTION", "MaxRows", 500)
                    WriteIniFile(sFile, "CONNECTION", "MaxGraph", 20)
                    WriteIniFile(sFile, "CONNECTION", "AutoExport", 0)
                    WriteIniFile(sFile, "CONNECTION", "IndexFile", 0)
                    WriteIniFile(sFile, "CONNECTION", "ExportFile", "NGTrace.xlsx")

                    newLogEvent(Now, EventSeverity.INFO, "Finished initializing Standard Buffer configuration to file")

                Case BufferTypes.User

                    ' User buffers start in symbol mode, so setActiveBuffer finds the DB address
                    ' through the symbol s.ngtr.buffer.Configurator, not through a start register.
                    WriteIniFile(sFile, "CONNECTION", "BufferAddressInConfig", 1)
                    WriteIniFile(sFile, "CONNECTION", "BufferDBSymbol", "s.ngtr.buffer.Configurator")
                    WriteIniFile(sFile, "CONNECTION", "AutoConnect", 0)
                    WriteIniFile(sFile, "CONNECTION", "ReadInterval", 1000)
                    WriteIniFile(sFile, "CONNECTION", "MaxRows", 500)
                    WriteIniFile(sFile, "CONNECTION", "MaxGraph", 20)
                    WriteIniFile(sFile, "CONNECTION", "AutoExport", 0)
                    WriteIniFile(sFile, "CONNECTION", "IndexFile", 0)
                    WriteIniFile(sFile, "CONNECTION", "ExportFile", "NGTrace.xlsx")

                    WriteIniFile(sFile, "USER_BUFFER", "Title", "User buffer")
                    WriteIniFile(sFile, "USER_BUFFER", "HeaderKey", "DEFA")
                    WriteIniFile(sFile, "USER_BUFFER", "HeaderType", 0)
                    WriteIniFile(sFile, "USER_BUFFER", "DefinePositionManually", 0)

                    WriteIniFile(sFile, "USER_BUFFER", "RecordInterval", 1000)
                    WriteIniFile(sFile, "USER_BUFFER", "RecordChange", 0)
                    WriteIniFile(sFile, "USER_BUFFER", "RecordMemory", 0)
                    WriteIniFile(sFile, "USER_BUFFER", "RecordLenght", 0)
                    WriteIniFile(sFile, "USER_BUFFER", "RecordNumber", 100)

                    ' Empty command addresses are read back as New PCDMedia("") by readUserBuffer.
                    WriteIniFile(sFile, "USER_BUFFER", "RecordEnable", "")
                    WriteIniFile(sFile, "USER_BUFFER", "RecordCommand", "")
                    WriteIniFile(sFile, "USER_BUFFER", "ClearBuf", "")
                    WriteIniFile(sFile, "USER_BUFFER", "SerialNr", "")
                    WriteIniFile(sFile, "USER_BUFFER", "CloseNgt", "")

                    'write columns
                    'there are no columns => just 0
                    WriteIniFile(sFile, "USER_BUFFER", "Column", 0)

                    newLogEvent(Now, EventSeverity.INFO, "Finished initializing User Buffer configuration to file")

                Case BufferTypes.Public

                    ' readPublicEventBuffer never reads this key; a Public buffer's start register
                    ' comes from the _System.sy5 symbol file.
                    WriteIniFile(sFile, "USER_BUFFER", "StartReg", "0")

                    newLogEvent(Now, EventSeverity.INFO, "Finished initializing Public Event Buffer configuration to file")

            End Select

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "initStdBufferSettings error:  " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Serialises one column as ten comma-separated fields in the order readColumn expects:
    ''' ElementPos, size name, DataPos, Symbol, width, Name, format code, Delta, GraphAxis number,
    ''' ImageRole number. Example: ElementPos 3, Word, DataPos 12, Symbol Temp, width 80, Name
    ''' Temp1, Dec_2, Delta 5, GraphAxis value 1 and ImageRole value 0 give
    ''' "3,Word,12,Temp,80,Temp1,%2d,5,1,0". Symbol and Name must not contain commas, because
    ''' readColumn splits on every comma and the later fields would shift.
    ''' </summary>
    Friend Function createColumn(ByRef col As BufferColumnConfig) As String

        Try

            Dim sResult As String = ""

            sResult = col.ElementPos & "," & getValSizeFromNum(col.ValueSize) & "," & col.DataPos & "," & col.Symbol & "," & col.DisplayColWith & "," &
                            col.Name & "," & getDisplayFormat(col.DisplayFormat) & "," & col.Delta & "," & CInt(col.GraphAxis) & "," & CInt(col.ImageRole)

            Return sResult

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "createColumn error:  " & ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' DWord is written as Long, which getValSizeFromString maps back to DWord. An unlisted size is
    ''' written as Bit and therefore comes back as Bit.
    ''' </summary>
    Private Function getValSizeFromNum(ByVal Size As ValueSizes) As String

        Try
            Select Case Size
                Case ValueSizes.Bit
                    Return "Bit"
                Case ValueSizes.Nibble
                    Return "Nibble"
                Case ValueSizes.Byte_
                    Return "Byte"
                Case ValueSizes.Word
                    Return "Word"
                Case ValueSizes.DWord
                    Return "Long"
                Case Else
                    Return "Bit"
            End Select
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getValSizeFromNum error:  " & ex.Message)
            Return "Bit"
        End Try

    End Function

    ''' <summary>
    ''' Ignores case and surrounding spaces, so " word " and "WORD" both give Word. Unknown text,
    ''' including an empty string, gives DWord, and a Nothing argument throws inside the Try and
    ''' also gives DWord.
    ''' </summary>
    Private Function getValSizeFromString(ByVal sSize As String) As ValueSizes

        Try
            Select Case sSize.ToLower.Trim
                Case "bit"
                    Return ValueSizes.Bit
                Case "nibble"
                    Return ValueSizes.Nibble
                Case "byte"
                    Return ValueSizes.Byte_
                Case "word"
                    Return ValueSizes.Word
                Case "long", "dword"
                    Return ValueSizes.DWord
                Case Else
                    Return ValueSizes.DWord
            End Select
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getValSizeFromString error:  " & ex.Message)
            Return ValueSizes.DWord
        End Try

    End Function

    ''' <summary>
    ''' Enum-to-code direction used by createColumn; the string overload below is its inverse. Every
    ''' listed value maps to a code the reader accepts, so these round-trip, except that KNXAddress
    ''' is always written as %KNX even when it was read from %e. An unlisted value is written as %b
    ''' and so reads back as Binary.
    ''' </summary>
    Private Function getDisplayFormat(ByVal Format As DisplayFormat) As String

        Try
            Select Case Format
                Case DisplayFormat.Dec_0
                    Return "%d"
                Case DisplayFormat.Dec_1
                    Return "%1d"
                Case DisplayFormat.Dec_2
                    Return "%2d"
                Case DisplayFormat.Dec_3
                    Return "%3d"
                Case DisplayFormat.Dec_s0
                    Return "%sd"
                Case DisplayFormat.Dec_s1
                    Return "%1sd"
                Case DisplayFormat.Dec_s2
                    Return "%2sd"
                Case DisplayFormat.Dec_s3
                    Return "%3sd"
                Case DisplayFormat.Hexa
                    Return "%h"
                Case DisplayFormat.ASCII
                    Return "%a"
                Case DisplayFormat.Binary
                    Return "%b"
                Case DisplayFormat.Time
                    Return "%t"
                Case DisplayFormat.Milliseconds
                    Return "%m"
                Case DisplayFormat.TextList
                    Return "%F"
                Case DisplayFormat.StateList
                    Return "%s"
                Case DisplayFormat.StateListLimited
                    Return "%sl"
                Case DisplayFormat.IPAddress
                    Return "%IP"
                Case DisplayFormat.KNXAddress
                    Return "%KNX"
                Case DisplayFormat.PG5SymMedia
                    Return "%gm"
                Case DisplayFormat.PG5SymAddr
                    Return "%gv"
                Case DisplayFormat.PG5SymName
                    Return "%gs"
                Case DisplayFormat.PG5SymComment
                    Return "%gc"
                Case DisplayFormat.ASCII0
                    Return "%00a"
                Case DisplayFormat.ASCII1
                    Return "%01a"
                Case DisplayFormat.ASCII2
                    Return "%02a"
                Case DisplayFormat.ASCII3
                    Return "%03a"
                Case DisplayFormat.Bytes0
                    Return "%00y"
                Case DisplayFormat.Bytes1
                    Return "%01y"
                Case DisplayFormat.Bytes2
                    Return "%02y"
                Case DisplayFormat.Bytes3
                    Return "%03y"
                Case Else
                    Return "%b"
            End Select
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getDisplayFormat error:  " & ex.Message)
            Return "%b"
        End Try

    End Function

    ''' <summary>
    ''' Gives the size letter used in the NGTR__Change and NGTR__Record lines of
    ''' compileConfiguration. Time and Milliseconds formats override the size: a Word column with
    ''' Time format gives Lt, while a Word column with Hexa format gives W. Unknown sizes fall back
    ''' to Q, the Bit letter.
    ''' </summary>
    Private Function getComileValSize(ByVal Size As ValueSizes, ByVal Format As DisplayFormat) As String

        Try

            If Format = DisplayFormat.Time Then
                Return "Lt"
            ElseIf Format = DisplayFormat.Milliseconds Then
                Return "Lm"
            Else
                Select Case Size
                    Case ValueSizes.Bit
                        Return "Q"
                    Case ValueSizes.Nibble
                        Return "N"
                    Case ValueSizes.Byte_
                        Return "B"
                    Case ValueSizes.Word
                        Return "W"
                    Case ValueSizes.DWord
                        Return "L"
                    Case Else
                        Return "Q"
                End Select
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getComileValSize error:  " & ex.Message)
            Return "Q"
        End Try

    End Function

    ''' <summary>
    ''' Prepares this object to use Buffer: in symbol mode it looks up the buffer's DB address by
    ''' symbol name, otherwise it requires a defined StartMedia. Name, BufferVers, Enabled and
    ''' ChannelReady are set the same way on both accepting paths. ibuffer only selects the log
    ''' message. Returns False only for an undefined StartMedia or an exception.
    ''' </summary>
    Friend Function setActiveBuffer(ByVal ibuffer As BufferTypes)

        Dim BufferDBList As New List(Of PCDMedia)

        Try

            If Buffer.BufferAddressInConfig Then
                'reads buffer address information from symbolfile
                Name = Buffer.Title
                BufferVers = 0
                Enabled = True
                ChannelReady = False
                newLogEvent(Now, EventSeverity.TRCE, "ChannelReady set to false in setActiveBuffer (BufferAddressInConfig = 1)")

                ' The name match ignores case. When several symbols match, the last one wins; when
                ' none match or the list cannot be read, DataBlock.Address keeps its old value and
                ' the method still returns True.
                If getChannelsSymbols(BufferDBList) Then
                    For Each dbsym As PCDMedia In BufferDBList
                        If String.Compare(dbsym.SymbolName, Buffer.BufferDBSymbol, True) = 0 Then
                            newLogEvent(Now, EventSeverity.INFO, "setActiveBuffer found BufferDBSymbol: DB address is " & dbsym.Address)
                            DataBlock.Address = dbsym.Address
                        End If
                    Next
                End If


            Else

                ' Address mode looks nothing up; an undefined start media is the one case that
                ' refuses activation, leaving Name and the other state untouched.
                If Buffer.StartMedia.Media <> PCDMediaType.Undefined Then
                    Name = Buffer.Title
                    BufferVers = 0
                    Enabled = True
                    ChannelReady = False
                    newLogEvent(Now, EventSeverity.TRCE, "ChannelReady set to false in setActiveBuffer")
                    newLogEvent(Now, EventSeverity.INFO, "setActiveBuffer found StartMedia: " & Buffer.StartMedia.FullAddress)

                Else
                    newLogEvent(Now, EventSeverity.ERRO, "Cannot set Buffer as active buffer: StartMedia is not defined")
                    Return False
                End If
            End If

            Select Case ibuffer
                Case BufferTypes.Standard
                    newLogEvent(Now, EventSeverity.INFO, "Standard Buffer is set as active buffer")

                Case BufferTypes.User
                    newLogEvent(Now, EventSeverity.INFO, "UserBuffer is set as active buffer")

                Case BufferTypes.Public
                    newLogEvent(Now, EventSeverity.INFO, "PublicBuffer is set as active buffer")

            End Select

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setActiveBuffer error:  " & ex.Message)
            Return False
        End Try

    End Function

#Region "read settings function"

    ''' <summary>
    ''' Reads the GoOnline section into StandAloneConn. A missing or unrecognised Channel is treated
    ''' as a fresh file: a complete default GoOnline section for a socket connection is written and
    ''' AutoConnect is cleared. Returns False only for a missing file or an exception.
    ''' </summary>
    Friend Function readStandAloneOnlineSettings(ByRef sSettingsFile As String) As Boolean

        Dim value As String = ""
        Try
            If File.Exists(sSettingsFile) Then

                value = ReadIniFile(sSettingsFile, "GoOnline", "Channel", "")
                If String.Compare(value, "SOCKET", True) = 0 Then
                    StandAloneConn.Mode = OnlineModes.Socket
                ElseIf String.Compare(value, "S-Bus USB", True) = 0 Then
                    StandAloneConn.Mode = OnlineModes.USB
                Else
                    StandAloneConn.Mode = OnlineModes.UnDefined
                End If

                If StandAloneConn.Mode = OnlineModes.UnDefined Then

                    ' The defaults take Station and DeviceName from the current StandAloneConn
                    ' values, so whatever StandAloneConfig starts with is what lands in the file.
                    WriteIniFile(sSettingsFile, "GoOnline", "Version", 1)
                    WriteIniFile(sSettingsFile, "GoOnline", "Channel", "SOCKET")
                    StandAloneConn.Mode = OnlineModes.Socket
                    WriteIniFile(sSettingsFile, "GoOnline", "CPU", 0)
                    WriteIniFile(sSettingsFile, "GoOnline", "Station", CStr(StandAloneConn.SBusAddr))
                    WriteIniFile(sSettingsFile, "GoOnline", "AutoStation", "1")
                    StandAloneConn.SBusAutoStation = True
                    WriteIniFile(sSettingsFile, "GoOnline", "Retry", 3)
                    WriteIniFile(sSettingsFile, "GoOnline", "DontClose", 0)
                    WriteIniFile(sSettingsFile, "GoOnline", "PguMode", 0)
                    WriteIniFile(sSettingsFile, "GoOnline", "PhoneNumber", "")
                    WriteIniFile(sSettingsFile, "GoOnline", "CountryCode", 0)
                    WriteIniFile(sSettingsFile, "GoOnline", "AreaCode", 0)
                    WriteIniFile(sSettingsFile, "GoOnline", "Location", "")
                    WriteIniFile(sSettingsFile, "GoOnline", "UseDialing", 0)
                    WriteIniFile(sSettingsFile, "GoOnline", "DeviceName", StandAloneConn.IPAddr)
                    WriteIniFile(sSettingsFile, "GoOnline", "FdlStation", 0)

                    ' Cleared in memory only; writeAppSettings must run for the file to hold 0 as
                    ' well.
                    AutoConnect = 0

                Else
                    StandAloneConn.IPAddr = ReadIniFile(sSettingsFile, "GoOnline", "DeviceName", "")
                    ' Station is read as text and assigned to SBusAddr through VB's implicit
                    ' conversion.
                    StandAloneConn.SBusAddr = ReadIniFile(sSettingsFile, "GoOnline", "Station", "")
                    value = ReadIniFile(sSettingsFile, "GoOnline", "AutoStation", "")
                    ' Only a value that Val reads as 1 turns auto station on; empty text or any
                    ' other number turns it off.
                    If Val(value) = 1 Then
                        StandAloneConn.SBusAutoStation = True
                    Else
                        StandAloneConn.SBusAutoStation = False
                    End If

                End If
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readUserBuffer error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills a Standard Buffer from the CONNECTION section. Only BufferAddressInConfig equal to 1
    ''' selects symbol mode; anything else, including a missing key, selects register mode.
    ''' </summary>
    Private Function readStandardBuffer(ByRef sSettingsFile As String) As Boolean

        Try
            If File.Exists(sSettingsFile) Then
                'read the vars
                Dim sAddrInConfig As String
                sAddrInConfig = ReadIniFile(sSettingsFile, "CONNECTION", "BufferAddressInConfig", "")
                If String.Compare(sAddrInConfig, "1", True) = 0 Then
                    Buffer.BufferAddressInConfig = True
                    Buffer.BufferDBSymbol = ReadIniFile(sSettingsFile, "CONNECTION", "BufferDBSymbol", "")
                Else
                    Buffer.BufferAddressInConfig = False
                    ' StartReg is stored as a bare number; Val keeps its leading digits and the "R
                    ' " prefix makes a register address, so "2000" gives PCDMedia("R 2000") and an
                    ' empty value gives "R 0".
                    Buffer.StartMedia = New PCDMedia("R " & Val(ReadIniFile(sSettingsFile, "CONNECTION", "StartReg", "")))
                End If

                ' These strings are assigned straight to Buffer properties through implicit
                ' conversion; a value that cannot convert throws, and the method then returns
                ' False.
                Buffer.ReadIntervalMS = ReadIniFile(sSettingsFile, "CONNECTION", "ReadInterval", "")
                Buffer.MaxRows = ReadIniFile(sSettingsFile, "CONNECTION", "MaxRows", "")
                Buffer.MaxGraph = ReadIniFile(sSettingsFile, "CONNECTION", "MaxGraph", "")
                Buffer.AutoExport = ReadIniFile(sSettingsFile, "CONNECTION", "AutoExport", "")
                Buffer.AutoConnect = ReadIniFile(sSettingsFile, "CONNECTION", "AutoConnect", "")
                Buffer.IndexFile = ReadIniFile(sSettingsFile, "CONNECTION", "IndexFile", "")
            Else
                Return False
            End If
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readUserBuffer error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A Public buffer keeps nothing buffer-specific in the settings file; the path only locates
    ''' the symbol file in the same folder.
    ''' </summary>
    Private Function readPublicEventBuffer(ByRef sSettingsFile As String) As Boolean

        Try
            If File.Exists(sSettingsFile) Then
                Buffer.StartMedia = getPublicStartReg(sSettingsFile)
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readPublicEventBuffer error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks in the settings file's folder for _System.sy5 and takes the start media from the first
    ''' accepted line starting with s.ngtr.start. When the file or a matching line is missing, the
    ''' default New PCDMedia is returned; only a missing file is logged.
    ''' </summary>
    Private Function getPublicStartReg(ByVal sSettingsFile As String) As PCDMedia

        Try
            Dim sSymbolFile As String
            Dim sLine As String
            Dim sValues() As String

            Dim BuffStart As New PCDMedia
            sSymbolFile = Path.GetDirectoryName(sSettingsFile)
            sSymbolFile = Path.Combine(sSymbolFile, "_System.sy5")
            If System.IO.File.Exists(sSymbolFile) Then
                ' Encoding.Default reads the symbol file in the system's default code page, the
                ' same encoding the compile methods write with.
                Dim f As New StreamReader(sSymbolFile, System.Text.Encoding.Default)

                ' Peek returns -1 at the end of the file, which ends the loop.
                While f.Peek > 0
                    sLine = f.ReadLine
                    If sLine.StartsWith("s.ngtr.start") Then
                        ' The split is on single spaces, so one space must separate the fields;
                        ' for "s.ngtr.start x R 2000" fields 2 and 3 give PCDMedia("R 2000").
                        sValues = sLine.Split(" ")
                        If sValues.Length >= 4 Then
                            ' A line such as s.ngtr.start.other passes StartsWith but fails this
                            ' test, so the search continues past it.
                            If sValues(0).EndsWith(".start") Then
                                BuffStart = New PCDMedia(sValues(2) & " " & sValues(3))
                                BuffStart.SymbolName = "s.ngtr.start"
                                Exit While
                            End If
                        End If
                    End If
                End While

                f.Close()
            Else
                newLogEvent(Now, EventSeverity.ERRO, "Cannot find symbol file in directory: '" & Path.GetDirectoryName(sSettingsFile) & "'")
            End If

            Return BuffStart

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getPublicStartReg error: " & ex.Message)
            Return New PCDMedia
        End Try


    End Function

    ''' <summary>
    ''' Fills a User Buffer from the CONNECTION and USER_BUFFER sections written by
    ''' writeConfiguration or initConfigFile. Scalar settings come first, then columns, command
    ''' addresses and graph settings; an exception at any point skips the rest and returns False.
    ''' </summary>
    Private Function readUserBuffer(ByRef sSettingsFile As String) As Boolean

        Dim sColData As String
        Dim iCol As Integer = 0
        Try
            If File.Exists(sSettingsFile) Then

                'read the vars
                Buffer.ReadIntervalMS = ReadIniFile(sSettingsFile, "CONNECTION", "ReadInterval", "")
                Buffer.MaxRows = ReadIniFile(sSettingsFile, "CONNECTION", "MaxRows", "")
                Buffer.MaxGraph = ReadIniFile(sSettingsFile, "CONNECTION", "MaxGraph", "")
                Buffer.AutoExport = ReadIniFile(sSettingsFile, "CONNECTION", "AutoExport", "")
                Buffer.AutoConnect = ReadIniFile(sSettingsFile, "CONNECTION", "AutoConnect", "")
                Buffer.IndexFile = ReadIniFile(sSettingsFile, "CONNECTION", "IndexFile", "")

                Dim sAddrInConfig As String
                sAddrInConfig = ReadIniFile(sSettingsFile, "CONNECTION", "BufferAddressInConfig", "")
                ' In symbol mode StartMedia is not read and keeps the value the new BufferConfig
                ' gave it; setActiveBuffer uses BufferDBSymbol instead.
                If String.Compare(sAddrInConfig, "1", True) = 0 Then
                    Buffer.BufferDBSymbol = ReadIniFile(sSettingsFile, "CONNECTION", "BufferDBSymbol", "")
                    Buffer.BufferAddressInConfig = True
                Else
                    Buffer.StartMedia = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "StartReg", ""))
                    ' StartSymbol is read only here; none of the write methods in this class store
                    ' it.
                    Buffer.StartMedia.SetSymbolName(ReadIniFile(sSettingsFile, "USER_BUFFER", "StartSymbol", ""))
                    Buffer.BufferAddressInConfig = False
                End If


                Buffer.Title = ReadIniFile(sSettingsFile, "USER_BUFFER", "Title", 0)
                Buffer.HeaderKey = ReadIniFile(sSettingsFile, "USER_BUFFER", "HeaderKey", 0)
                Buffer.HeaderType = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "HeaderType", 0))
                ' The only value in this block passed 1 as its fallback argument; the other Val
                ' reads here pass 0 or an empty string.
                Buffer.DefinePositionManually = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "DefinePositionManually", 1))

                Buffer.RecordIntervalMS = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordInterval", ""))
                Buffer.RecordDelta = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordChange", ""))
                Buffer.RecordMemory = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordMemory", ""))
                Buffer.RecordLength = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordLenght", ""))
                Buffer.RecordNumber = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordNumber", ""))

                ' Val gives 0 for an empty count, so no columns are read. Any ColumnN line that
                ' readColumn rejects is skipped, so Columns can end up shorter than the count,
                ' while the index given to BufferColumnConfig still follows the key number minus
                ' one.
                iCol = Val(ReadIniFile(sSettingsFile, "USER_BUFFER", "Column", ""))
                For k = 0 To iCol - 1
                    sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "Column" & k + 1, "")
                    Dim sCol As New BufferColumnConfig(k)
                    If readColumn(k, sColData, sCol) Then Buffer.Columns.Add(sCol)
                Next

                Buffer.AddrRecordEnable = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordEnable", ""))
                Buffer.AddrRecordCmd = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "RecordCommand", ""))
                Buffer.AddrClearCommand = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "ClearBuf", ""))
                Buffer.AddrSerialNumer = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "SerialNr", ""))
                Buffer.AddrNGTRCommand = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "CloseNgt", ""))
                Buffer.AddrEditDataReg = New PCDMedia(ReadIniFile(sSettingsFile, "USER_BUFFER", "EditDataReg", ""))

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphXLabel", "")
                ' Each graph value is assigned only when its key has text, so an absent key keeps
                ' the BufferConfig default; GraphY1Max "150" sets 150, while an empty value
                ' changes nothing.
                If sColData.Length > 0 Then Buffer.GraphXLabel = sColData

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphXMax", "")
                If sColData.Length > 0 Then Buffer.GraphXMax = Val(sColData)

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphY1Label", "")
                If sColData.Length > 0 Then Buffer.GraphY1Label = sColData

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphY1Min", "")
                If sColData.Length > 0 Then Buffer.GraphY1Min = Val(sColData)

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphY1Max", "")
                If sColData.Length > 0 Then Buffer.GraphY1Max = Val(sColData)

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphY2Label", "")
                If sColData.Length > 0 Then Buffer.GraphY2Label = sColData

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphY2Min", "")
                If sColData.Length > 0 Then Buffer.GraphY2Min = Val(sColData)

                sColData = ReadIniFile(sSettingsFile, "USER_BUFFER", "GraphY2Max", "")
                If sColData.Length > 0 Then Buffer.GraphY2Max = Val(sColData)

            Else
                Return False
            End If
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readUserBuffer error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses one ColumnN line as written by createColumn. At least eight fields are required;
    ''' fields 9 and 10, GraphAxis and ImageRole, are optional. Example:
    ''' "3,Word,12,Temp,80,Temp1,%2d,5" gives a Word column at DataPos 12 with Dec_2 format,
    ''' GraphAxis Y1 and ImageRole None. With fewer fields it returns False and leaves sColumn
    ''' untouched.
    ''' </summary>
    Friend Function readColumn(ByVal iIndex As Integer, ByVal sFullCol As String, ByRef sColumn As BufferColumnConfig) As Boolean

        Try

            Dim Res() As String = sFullCol.Split(",")
            If Res.Length > 7 Then
                ' sColumn is ByRef, so the caller's variable is replaced with a fresh object and
                ' whatever column was passed in is dropped.
                sColumn = New BufferColumnConfig(iIndex)
                sColumn.ElementPos = Val(Res(0))
                sColumn.ValueSize = getValSizeFromString(Res(1))
                sColumn.DataPos = Val(Res(2))

                sColumn.Symbol = Res(3)
                sColumn.DisplayColWith = Val(Res(4))
                sColumn.Name = Res(5)
                ' Res(6) is a String, so this calls the string overload, and unknown codes become
                ' Dec_0.
                sColumn.DisplayFormat = getDisplayFormat(Res(6))
                sColumn.Delta = Val(Res(7))

                If Res.Length > 8 Then
                    sColumn.GraphAxis = Val(Res(8))
                Else
                    'set to y1 if float or dtime
                    Select Case sColumn.DisplayFormat
                        ' Without a stored axis, the plain and signed decimal formats default to
                        ' Y1 and every other format to no axis.
                        Case DisplayFormat.Dec_0, DisplayFormat.Dec_1, DisplayFormat.Dec_2, DisplayFormat.Dec_3
                            sColumn.GraphAxis = GraphAxises.Y1
                        Case DisplayFormat.Dec_s0, DisplayFormat.Dec_s1, DisplayFormat.Dec_s2, DisplayFormat.Dec_s3
                            sColumn.GraphAxis = GraphAxises.Y1
                        Case Else
                            sColumn.GraphAxis = GraphAxises.None
                    End Select
                End If

                If Res.Length > 9 Then
                    ' createColumn writes the role with CInt; Val turns it back into the number
                    ' the enum is assigned from.
                    sColumn.ImageRole = Val(Res(9))
                Else
                    sColumn.ImageRole = ImageRoles.None
                End If


                Return True
            End If


            Return False

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readColumn error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses a whole column section into new BufferColumnConfig objects appended to Columns.
    ''' Entries with fewer than four comma fields are skipped; an entry with enough fields but no
    ''' "=" after its first four characters stops the loop, yet the method still returns True and
    ''' keeps the columns added so far.
    ''' </summary>
    Friend Function readColumnSection(ByVal iIndex As Integer, ByVal sFullCol As String, ByRef Columns As List(Of BufferColumnConfig)) As Boolean

        'called to read each column section of child buffers
        '[BCOL.x]
        'Q0=1,30,Soll_Kuehl,%2d
        'Q1=1,30,Ist_Kuehl,%2d
        'Q2=0,30,Manu_Kuehl,%2d

        Try

            ' Entries must be separated by CR; an LF left at the start of an entry would be
            ' counted in the four-character size prefix.
            Dim Res() As String = sFullCol.Split(vbCr)
            Dim subres() As String

            Dim sString As String
            Dim sSubstring() As String
            Dim iValSize As ValueSizes
            Dim iDataPos As Integer
            Dim iElemPos As Integer
            Dim sDisplayFormat As String
            Dim newcol As BufferColumnConfig

            'loop trough the columns
            For Each col As String In Res
                iElemPos = -1 'to handle no elements defined in childbuffer
                subres = col.Split(",")
                If subres.Length > 3 Then
                    'read the head (Q11A and size
                    If subres(0).Length > 3 Then
                        ' The length test keeps Substring(0, 4) from throwing. Exactly these four
                        ' characters are passed as the size name: for "Word11A=1" they give Word,
                        ' and "11A=1" then yields DataPos Val("11A") = 11 and element 1. A head
                        ' such as "Bit0=1" passes "Bit0", which matches nothing and gives DWord.
                        sString = subres(0).Substring(0, 4)
                        iValSize = getValSizeFromString(sString)

                        sString = subres(0).Substring(4)
                        sSubstring = sString.Split("=")
                        'Q11A=1 => sSubString(0) = 11A, sSubstring(1) = 1
                        If sSubstring.Length > 1 Then
                            iDataPos = Val(sSubstring(0))
                            iElemPos = Val(sSubstring(1))
                        End If


                    End If

                    If iElemPos >= 0 Then

                        ' The element number from the head goes to the constructor, while
                        ' ElementPos takes iIndex, the section index passed in by the caller.
                        newcol = New BufferColumnConfig(iElemPos)
                        newcol.ElementPos = iIndex
                        newcol.ValueSize = iValSize
                        newcol.DataPos = iDataPos
                        ' The stored width is divided by 10, so 30 becomes 3.
                        newcol.DisplayColWith = Val(subres(1)) / 10
                        newcol.Name = subres(2)

                        'read the texts (2 functions: %F (15,"tt1"), %sl ("tt1","tt2")

                        If subres(3).Length > 3 Then
                            ' A format longer than three characters may carry a text list after
                            ' its first space: "%F \1)On\2)Off" gives format %F and the texts 1 =
                            ' On and 2 = Off. Min and max are read only in this branch. Because
                            ' the entry was split on commas, the texts cannot contain commas.
                            If subres(3).Contains(" ") Then
                                sDisplayFormat = subres(3).Substring(0, subres(3).IndexOf(" "))
                                newcol.DisplayTextList = getDisplayTexts(subres(3).Substring(subres(3).IndexOf(" ")))
                            Else
                                sDisplayFormat = subres(3).Trim
                            End If

                            If subres.Length > 4 Then 'min value
                                newcol.DisplayTextListMin = Val(subres(4))
                            End If

                            If subres.Length > 5 Then 'max value
                                newcol.DisplayTextListMax = Val(subres(5))
                                newLogEvent(Now, EventSeverity.INFO, "BufferColmn " & newcol.Name & " has DisplayTextListMax definition")
                            End If

                        Else
                            sDisplayFormat = subres(3)
                        End If

                        ' Unknown codes, including an empty field, become Dec_0.
                        newcol.DisplayFormat = getDisplayFormat(sDisplayFormat)

                        newcol.GraphAxis = GraphAxises.None
                        newcol.ImageRole = ImageRoles.None

                        Columns.Add(newcol)

                    Else
                        newLogEvent(Now, EventSeverity.ERRO, "readColumnSection error: Unknown ValueSize (" & subres(0) & ")")
                        Exit For
                    End If

                End If
            Next

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readColumnSection error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive, so "%F" is TextList but "%f" gives Dec_0; both %e and
    ''' %KNX are accepted for KNXAddress. Empty, unknown or Nothing input gives Dec_0.
    ''' </summary>
    Private Function getDisplayFormat(ByVal sFormat As String) As DisplayFormat
        Try
            If sFormat.Length > 0 Then
                Select Case sFormat
                    Case "%d"
                        Return DisplayFormat.Dec_0
                    Case "%1d"
                        Return DisplayFormat.Dec_1
                    Case "%2d"
                        Return DisplayFormat.Dec_2
                    Case "%3d"
                        Return DisplayFormat.Dec_3
                    Case "%sd"
                        Return DisplayFormat.Dec_s0
                    Case "%1sd"
                        Return DisplayFormat.Dec_s1
                    Case "%2sd"
                        Return DisplayFormat.Dec_s2
                    Case "%3sd"
                        Return DisplayFormat.Dec_s3
                    Case "%h"
                        Return DisplayFormat.Hexa
                    Case "%a"
                        Return DisplayFormat.ASCII
                    Case "%b"
                        Return DisplayFormat.Binary
                    Case "%t"
                        Return DisplayFormat.Time
                    Case "%m"
                        Return DisplayFormat.Milliseconds
                    Case "%F"
                        Return DisplayFormat.TextList
                    Case "%s"
                        Return DisplayFormat.StateList
                    Case "%sl"
                        Return DisplayFormat.StateListLimited
                    Case "%IP"
                        Return DisplayFormat.IPAddress
                    Case "%e"
                        Return DisplayFormat.KNXAddress
                    Case "%KNX"
                        Return DisplayFormat.KNXAddress
                    Case "%gm"
                        Return DisplayFormat.PG5SymMedia
                    Case "%gv"
                        Return DisplayFormat.PG5SymAddr
                    Case "%gs"
                        Return DisplayFormat.PG5SymName
                    Case "%gc"
                        Return DisplayFormat.PG5SymComment
                    Case "%00a"
                        Return DisplayFormat.ASCII0
                    Case "%01a"
                        Return DisplayFormat.ASCII1
                    Case "%02a"
                        Return DisplayFormat.ASCII2
                    Case "%03a"
                        Return DisplayFormat.ASCII3
                    Case "%00y" ' bytes
                        Return DisplayFormat.Bytes0
                    Case "%01y"
                        Return DisplayFormat.Bytes1
                    Case "%02y"
                        Return DisplayFormat.Bytes2
                    Case "%03y"
                        Return DisplayFormat.Bytes3
                    Case Else
                        Return DisplayFormat.Dec_0
                End Select
            Else
                Return DisplayFormat.Dec_0
            End If
        Catch
            Return DisplayFormat.Dec_0
        End Try

    End Function

    ''' <summary>
    ''' Turns text shaped like \value)text\value)text into a map from value to trimmed text.
    ''' Example: " \1)On\2)Off", with the leading space handed over by readColumnSection, has its
    ''' first backslash at index 1 and its ) at 3, so 1 maps to On; the next pass finds 2 and maps
    ''' it to Off. A repeated value keeps its first text. Parsing stops when the next ) does not
    ''' follow the next backslash, or when a backslash sits at index 0, which the test iStartVal
    ''' &gt; 0 refuses. Any error returns an empty map.
    ''' </summary>
    Private Function getDisplayTexts(ByVal sIn As String) As Dictionary(Of Integer, String)
        Try
            Dim ListOfElements As New Dictionary(Of Integer, String)
            Dim iStart As Integer = 0
            Dim sVal As String
            Dim sText As String

            While iStart < sIn.Length
                Dim iStartVal As Integer = sIn.IndexOf("\", iStart)
                Dim istop As Integer = sIn.IndexOf(")", iStart)
                If iStartVal > 0 And istop > iStartVal Then
                    sVal = sIn.Substring(iStartVal + 1, istop - iStartVal - 1)
                    Dim iend As Integer = sIn.IndexOf("\", istop)
                    If iend > 0 Then
                        sText = sIn.Substring(istop + 1, iend - istop - 1)
                    Else
                        sText = sIn.Substring(istop + 1)
                    End If
                    ' Val turns the text before ) into the key, so "01" and "1" count as the same
                    ' value.
                    If Not ListOfElements.ContainsKey(Val(sVal)) Then
                        ListOfElements.Add(Val(sVal), sText.Trim)
                    End If
                Else
                    Exit While
                End If
                ' The next search starts after the text just read. In the example above it starts
                ' at the next backslash, index 6.
                iStart = istop + 1 + sText.Length
            End While

            Return ListOfElements

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getDisplayTexts error: " & ex.Message)
            Return New Dictionary(Of Integer, String)
        End Try


    End Function

#End Region

    Friend Sub SelectChannel()
        'called when connection  button is cliecked within MDIMain


    End Sub


    ''' <summary>
    ''' Example: template "Trace.xlsx" with ExportIndexed set gives "Trace_yyyy-MM-dd_HHmmss.xlsx"
    ''' on the Desktop, filled with the current time. An indexed name stays in the template's folder,
    ''' so "/data/Trace.xlsx" gives "/data/Trace_yyyy-MM-dd_HHmmss.xlsx". An empty template falls
    ''' back to "NGTrace2.xlsx". Relative names are placed on the Desktop.
    ''' </summary>
    Friend Function getExportFileName() As String

        Dim sFile As String

        Try
            sFile = "NGTrace2.xlsx"
            Dim sTemplate As String = sFile

            If ExportFileTemplate.Length > 0 Then sTemplate = ExportFileTemplate
            sFile = sTemplate

            If ExportIndexed > 0 Then
                'get filename from template
                Dim sIndFile As String = Path.GetFileNameWithoutExtension(sTemplate)
                Dim sExt As String = Path.GetExtension(sTemplate)
                ' The timestamp has a resolution of one second, so two exports within the same
                ' second get the same name.
                sIndFile = sIndFile & "_" & Format(Now, "yyyy-MM-dd_HHmmss")
                ' Path.GetDirectoryName of a bare file name is empty, and combining with it leaves
                ' the bare name, which the next step places on the Desktop.
                sFile = Path.Combine(Path.GetDirectoryName(sTemplate), sIndFile & sExt)
            End If

            ' IsPathRooted is also true for paths that start with a separator, so "\data\x.xlsx"
            ' is not moved to the Desktop.
            If Not Path.IsPathRooted(sFile) Then sFile = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Desktop, sFile)

            Return sFile

        Catch ex As Exception
            ' On any error the fallback name is returned on the Desktop, without a timestamp.
            newLogEvent(Now, EventSeverity.ERRO, "getExportFileName error:  " & ex.Message)
            Return Path.Combine(My.Computer.FileSystem.SpecialDirectories.Desktop, "NGTrace2.xlsx")
        End Try


    End Function

    ''' <summary>
    ''' Writes the loaded Buffer as a text file of NGTR__ macro calls, replacing any existing file:
    ''' a header, one config4 call carrying the buffer addresses and recording settings, a change
    ''' block and a record block that lists every column. Returns False after logging if any step
    ''' throws.
    ''' </summary>
    Friend Function compileConfiguration(ByVal sCompileFile As String) As Boolean

        Dim sLine As String
        Dim f As StreamWriter
        Dim sInterval As String
        Dim sStartAddr As String

        Try
            newLogEvent(Now, EventSeverity.INFO, "Start compilation of Buffer configuration to file '" & sCompileFile & "'")

            If File.Exists(sCompileFile) Then File.Delete(sCompileFile)

            f = New StreamWriter(sCompileFile, False, Encoding.Default)

            f.WriteLine(";;Compiled by NG-Trace 2 (" & DisplayName & ") version " & DisplayVersion)
            f.WriteLine(";;Date/Time: " & Format(Now, "dd.MM.yyyy HH:mm:ss"))
            f.WriteLine(";;User: " & PG5User)
            f.WriteLine("")
            f.WriteLine("$include NGTrace.lib")
            f.WriteLine("")
            f.WriteLine("$group NGTR__GROUP")
            f.WriteLine("")
            f.WriteLine("_COMPILER          EQU  " & CompilerVersion)
            f.WriteLine("_LIBMIN            EQU  2007501")
            f.WriteLine("")
            f.WriteLine("$endgroup")
            f.WriteLine("")

            ' A negative record interval becomes an empty argument, as does the start address in
            ' symbol mode.
            If Buffer.RecordIntervalMS < 0 Then
                sInterval = ""
            Else
                sInterval = CStr(Buffer.RecordIntervalMS)
            End If

            If Buffer.BufferAddressInConfig Then
                sStartAddr = ""
            Else
                sStartAddr = Buffer.StartMedia.FullAddress
            End If

            ' Argument order: header key, start address, serial number, command, clear, record
            ' enable, interval, record command, delta flag, memory number, record length, record
            ' count and UserLevel. HeaderKey is wrapped in single quotes and must not contain one.
            f.WriteLine("NGTR__config4('" & Buffer.HeaderKey & "'," & sStartAddr & "," & Buffer.AddrSerialNumer.FullAddress & "," & Buffer.AddrNGTRCommand.FullAddress & "," &
                        Buffer.AddrClearCommand.FullAddress & "," & Buffer.AddrRecordEnable.FullAddress & "," & sInterval & "," & Buffer.AddrRecordCmd.FullAddress & "," &
                        Buffer.RecordDelta & "," & CInt(Buffer.RecordMemory) & "," & Buffer.RecordLength & "," & Buffer.RecordNumber & "," & UserLevel & ")")
            f.WriteLine("")
            f.WriteLine("")
            f.WriteLine("NGTR__ChangeBegin()")
            f.WriteLine("")

            ' Change entries are written only when RecordDelta is 1, yet NGTR__ChangeEnd always
            ' receives the full column count.
            If Buffer.RecordDelta = 1 Then
                For Each col As BufferColumnConfig In Buffer.Columns
                    ' Example: Symbol Temp, ElementPos 3, a Word column with Dec_2 format, DataPos
                    ' 12 and Delta 5 gives NGTR__Change(Temp, 3,W,12,5); the record line below is
                    ' the same without the delta.
                    sLine = col.Symbol & ", " & col.ElementPos & "," & getComileValSize(col.ValueSize, col.DisplayFormat) & "," & col.DataPos & "," & col.Delta
                    f.WriteLine("NGTR__Change(" & sLine & ")")
                Next
            End If

            f.WriteLine("")
            f.WriteLine("NGTR__ChangeEnd(" & Buffer.Columns.Count & ")")
            f.WriteLine("")
            f.WriteLine("NGTR__RecordBegin()")
            f.WriteLine("")

            For Each col As BufferColumnConfig In Buffer.Columns
                sLine = col.Symbol & ", " & col.ElementPos & "," & getComileValSize(col.ValueSize, col.DisplayFormat) & "," & col.DataPos
                f.WriteLine("NGTR__Record(" & sLine & ")")
            Next

            f.WriteLine("")
            ' The record block closes with RecordLength, not the column count.
            f.WriteLine("NGTR__RecordEnd(" & Buffer.RecordLength & ")")
            f.WriteLine("")
            f.WriteLine(";;End of compilation: " & Format(Now, "dd.MM.yyyy HH:mm:ss"))

            f.Close()

            newLogEvent(Now, EventSeverity.INFO, "Finished compilation of Buffer")
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeConfiguration Error:  " & ex.Message)
            ' f is still Nothing when the exception came before the writer was created.
            If f IsNot Nothing Then f.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes a compile file holding only comment lines and a $Report note, with no NGTR__ calls,
    ''' for standard buffers whose settings file is linked into a project by mistake. Any existing
    ''' file is replaced.
    ''' </summary>
    Friend Function saveDummyCompileFile(ByVal sCompileFile As String) As Boolean

        Try
            newLogEvent(Now, EventSeverity.INFO, "Start creation of dummy compilation file '" & sCompileFile & "'")

            If File.Exists(sCompileFile) Then File.Delete(sCompileFile)

            ' Uses the same encoding as compileConfiguration.
            Dim f As New StreamWriter(sCompileFile, False, Encoding.Default)

            f.WriteLine(";;Compiled by NG-Trace 2 (" & DisplayName & ") version " & DisplayVersion)
            f.WriteLine(";;Date/Time: " & Format(Now, "dd.MM.yyyy HH:mm:ss"))
            f.WriteLine(";;User: " & PG5User)
            f.WriteLine("")
            f.WriteLine(";;This file is only a dummy compile file for a standard buffer, to avoid errors if the")
            f.WriteLine(";;ngtr file is accidentally linkded in the PG5 project")
            f.WriteLine("$Report Note: Linking NG-Trace standard buffer files (*.ngtr) is not necessary")
            f.WriteLine(";;End of compilation: " & Format(Now, "dd.MM.yyyy HH:mm:ss"))

            f.Close()

            newLogEvent(Now, EventSeverity.INFO, "Finished dummy compilation of Buffer")
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "saveDummyConfiguration Error:  " & ex.Message)
            Return False
        End Try

    End Function


End Class
