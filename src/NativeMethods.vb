' Wraps the PG5 communication driver DLLs so the program can talk to a controller over a channel
' whose settings come from a settings file. InitSComm52 must run first: it fills the shared
' PCDOPENDATA structure from the file's GoOnline section. PCD_CONNECT_SCOM or changePCDConnection
' then opens a connection and stores its handle in NewConnection, which every later read, write,
' status, run and restart call passes to the driver. Each driver-calling method takes a one-slot
' semaphore and releases it in Finally, so calls from several threads run one at a time. Driver
' result codes go through COM_ERROR_HANDLER, which sets the error text and Connected flag on the
' shared PcdConnection and clears the gateway's ChannelReady when the link is judged lost.
Imports System.Runtime.InteropServices

''' <summary>
''' Holds one connection at a time: NewConnection, PCDOPENDATA and PCD_Conn are instance fields that
''' each connect overwrites, so talking to two controllers at once needs two instances.
''' </summary>
Public Class NativeMethods

#Region "DLL PG5 Constante"
    '---- Retour connecteur PG5
    ' Driver call was executed (PCD error only) OK
    Private Const PCD_OK As Integer = 0
    ' PCD Response: Negative Acknowledge (Response was expected)
    Private Const PCD_NAK As Integer = 1
    ' Serial Communication Error
    Private Const PCD_COMERR As Integer = 2
    ' Request Telegram BCC Error
    Private Const PCD_BCCERR As Integer = 3
    ' Driver call with invalid parameter. Internal error.
    Private Const PCD_INVALID As Integer = 4
    ' Connection problem
    Private Const PCD_P8CONN As Integer = 5
    ' No PCD Response Error
    Private Const PCD_NORESP As Integer = 6
    ' Line Not Connected / Wrong Port Name
    Private Const PCD_NODCD As Integer = 8
    ' PCD Port in use
    Private Const PCD_INUSE As Integer = 9
    ' Driver call with invalid parameter. Internal error... Same as PCD_INVALID
    Private Const PCD_BADPARM As Integer = 10
    ' Error during verification of firmware download
    Private Const PCD_VERIFERR As Integer = 11
    ' Not enough driver memory available
    Private Const PCD_OUTOFMEM As Integer = 12
    ' Firmware for wrong CPU
    Private Const PCD_WRONGCPU As Integer = 13
    ' CPU not present on station
    Private Const PCD_NOCPU As Integer = 14
    ' Driver-internal error. should not happen
    Private Const PCD_UNKNOWN As Integer = 15
    ' Status difference as expected
    Private Const PCD_DIFF As Integer = 16
    ' Port open Error
    Private Const PCD_CANTOPEN As Integer = 17
    ' Port write Error
    Private Const PCD_WRERROR As Integer = 18
    ' Port read Error
    Private Const PCD_RDERROR As Integer = 19
    ' File Not Exist Error
    Private Const PCD_BADFILE As Integer = 20
    ' Firmware File Checksum Error ( PGU File )
    Private Const PCD_CSERROR As Integer = 21
    ' Firmware File Checksum Error ( Header File )
    Private Const PCD_BADHDR As Integer = 22
    ' Firmware File Size Error
    Private Const PCD_CODESIZE As Integer = 23
    ' Text File Size Error
    Private Const PCD_TEXTSIZE As Integer = 24
    ' Ext File Size Error
    Private Const PCD_EXTSIZE As Integer = 25
    ' PCD Not Initialized
    Private Const PCD_NOTINIT As Integer = 26
    ' PCD Eprom card write error
    Private Const PCD_EPROM As Integer = 27
    ' Compil Resquest not run
    Private Const PCD_CANCEL As Integer = 28
    ' Symbol Not Defined in PCD
    Private Const PCD_NOTDEF As Integer = 29
    ' PCD is already running
    Private Const PCD_RUNNING As Integer = 30
    ' PCD is not programmed Error
    Private Const PCD_NOTPROG As Integer = 31
    ' No change Ext error
    Private Const PCD_NOCHGEXT As Integer = 34
    ' Port is not open Error
    Private Const PCD_NOTOPEN As Integer = 35
    ' Com object is busy Error
    Private Const PCD_COMBUSY As Integer = 37
    ' Program cannot be modified (running in secure mode)
    Private Const PCD_LOCKED As Integer = 40
    ' An internal Error occur ( Should not append : Wait, Need, Value )
    Private Const PCD_BUG As Integer = 44
    ' Function not implemented
    Private Const PCD_NOTSUP As Integer = 45
    ' Alloc symbol already Defined Error
    Private Const PCD_ALRDYDEF As Integer = 46
    ' File Extented header incompatible
    Private Const PCD_EXTHDR As Integer = 47
    ' Password not match
    Private Const PCD_BADPWRD As Integer = 48
    ' File Extented header CS error
    Private Const PCD_EXTHDRCS As Integer = 49
    ' Wrong Station addressed
    Private Const PCD_WRONGSTN As Integer = 50
    ' Wrong Firmware Type for the target
    Private Const PCD_WRONGFW As Integer = 51
    ' Port same parity needed
    Private Const PCD_NOPARITY As Integer = 52
    ' RTSCTS must be set to off need Reset
    Private Const PCD_NORTSCTS As Integer = 54
    ' IOF,SQL Access fail Dll don't open chanel
    Private Const PCD_SQLERR As Integer = 56
    ' SadData Not Ready Or Reset Needed
    Private Const PCD_WAITERROR As Integer = 62
    ' Program interruption Error
    Private Const PCD_INTDATA As Integer = 63
    ' Modem May hangup due to break
    Private Const PCD_EXCEPTION As Integer = 64
    ' Loading file stop for asking password
    Private Const PCD_ASKPWRD As Integer = 65
    ' Dll or ASM conflict
    Private Const PCD_DLLSASM As Integer = 66
    ' A timeout not fine was aborted when years change
    Private Const PCD_NOTIMEOUT As Integer = 67
    ' Pc usb driver not install
    Private Const PCD_NODRIVER As Integer = 68
    ' Don't lock default error of dll
    Private Const CONNECTOR_EXCEPTION As Integer = 99

    Private Const PCD_COM As Integer = 0
    Private Const PCD_TAPI As Integer = 1
    Private Const PCD_RAS As Integer = 2
    Private Const PCD_PC104 As Integer = 3
    Private Const PCD_TCPIP As Integer = 4

    Private Const PCD_FIRST_PORT As Integer = 0
    Private Const PCD_LAST_PORT As Integer = 4

    Private Const PCD_FIRST_COM As Integer = 1
    ''' <summary>
    ''' PCD_LAST_COM also sizes the read buffer in PCD_READDBELEMENTS (Dim val(31), 32 elements), so
    ''' changing it changes how many DB items one read can hold.
    ''' </summary>
    Private Const PCD_LAST_COM As Integer = 32

    '--- PG5 driver data structures
    <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Unicode)> _
    Public Structure PCD_INFO
        ''' <summary>
        ''' ByValArray with SizeConst makes the driver see a fixed 64-byte block stored inside the
        ''' structure rather than a pointer, so the native structure is exactly 64 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)> _
        Friend SerialNumber As Byte()
    End Structure

    ''' <summary>
    ''' Has no StructLayout attribute, but VB structures are sequential by default: the three 16-bit
    ''' fields sit at offsets 0, 2 and 4, two padding bytes follow, and IpAddress sits at offset 8,
    ''' giving 12 bytes in all.
    ''' </summary>
    Public Structure tagREQSTATION
        Public SbusStation As UInt16
        Public FdlStation As UInt16
        Public TcpPort As UInt16
        Public IpAddress As UInteger
    End Structure

    ''' <summary>
    ''' Filled by PcdRdChanSetupFromIni or its Ex form, written back by PcdWrChanSetupToIni and
    ''' passed ByRef to PcdConnectChannel; field order and sizes must match the driver's structure
    ''' exactly, because it is laid out in declaration order with no explicit offsets.
    ''' </summary>
    Public Structure tagPCDOPENDATA
        Public Port As Short
        Public Device As Short
        ''' <summary>
        ''' UnmanagedType.Bool marshals each of these Boolean fields as a 4-byte Win32 BOOL rather
        ''' than as a single byte, which keeps the following fields at the offsets the driver
        ''' expects.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Bool)> _
        Public bPguMode As Boolean
        Public SbusMode As UInteger
        Public Protocol As UInteger
        Public BaudRate As UInteger
        Public TsDelay As UInteger
        Public TnDelay As UInteger
        Public Timeout As UInteger
        Public BreakLen As UInteger
        Public UartFifoLen As UInteger
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Bool)> _
        Public bDontClose As Boolean
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Bool)> _
        Public bPortOpen As Boolean
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Bool)> _
        Public bConnected As Boolean
        Public dwType As UInteger
        ''' <summary>
        ''' ByValTStr with SizeConst 64 embeds a fixed 64-character buffer in the structure; longer
        ''' strings are cut to fit when marshalled. With no CharSet given, the structure uses the
        ''' default ANSI character set, so each buffer is 64 bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=64)> _
        Public Channel As String
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=64)> _
        Public Section As String
        Public ModeToTry As UInteger
        Public Cpu As UInteger
        Public bAutoStn As Integer
        Public Retry As UInteger
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=64)> _
        Public DeviceName As String
        Public bUseModem As Integer
        Public bAutoAnswer As Integer
        <MarshalAsAttribute(UnmanagedType.ByValTStr, sizeconst:=64)> _
        Public PhoneNumber As String
        Public CountryCode As UInteger
        Public AreaCode As UInteger
        <MarshalAsAttribute(UnmanagedType.ByValTStr, sizeconst:=64)> _
        Public Location As String
        Public bUseDialing As Integer
        Public DialRetry As UInteger
        Public bBues As Integer
        ''' <summary>
        ''' IntPtr is pointer-sized, so this field and every field after it sit at different offsets
        ''' in a 32-bit process than in a 64-bit process.
        ''' </summary>
        Private hPWDlgParentWnd As IntPtr
        ''' <summary>
        ''' The connect methods overwrite ReqStation.SbusStation from their stn argument when it is
        ''' zero or more, so that value persists into later connects on this instance.
        ''' </summary>
        Public ReqStation As NativeMethods.tagREQSTATION
        Public SrcSap As Short
        Public DstSap As Short
        Public BDstSap As Short
        ''' <summary>
        ''' A 70-byte inline block marshalled as signed bytes; it only keeps the native size and
        ''' offsets in step with the driver's structure.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=70, ArraySubType:=System.Runtime.InteropServices.UnmanagedType.I1)> _
        Public Reserved As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Unicode)> _
    Public Structure PCD_FW
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw0 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw1 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw2 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw3 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw4 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw5 As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend fw6 As Byte()
    End Structure

    Public Structure PCD_sFW
        ''' <summary>
        ''' The driver fills a 9-character inline buffer; the marshaller turns it into a .NET string
        ''' when the call returns.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=9)> _
        Friend fw As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Unicode)> _
    Public Structure PCD_ONBOARDINFO
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend SerialNumber As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend MACAddress As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
        Friend szFWVersion As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> _
        Friend szSystemName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
        Friend szFabDate As Byte()
        ''' <summary>
        ''' 8 * 18 = 144 bytes of padding that bring the structure to its 224-byte native size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8 * 18)> _
        Friend spare As Byte()
    End Structure

#End Region
#Region "DLL PG5 IMPORT"
    ' scommdll52 Functions
    Private Declare Function PcdRdChanSetupFromIniEx Lib "ScommDll52.dll" (ByVal ChannelINIFile As String, ByVal INIFile As String, ByVal AppName As String, ByRef PCDOPENDATA As NativeMethods.tagPCDOPENDATA) As Integer
    ''' <summary>
    ''' Declare binds each function by its export name in the named DLL when it is first called.
    ''' Declare marshals String arguments as ANSI by default, and ByRef structures let the driver
    ''' fill them in place.
    ''' </summary>
    Private Declare Function PcdGetChannel Lib "ScommDll52.dll" (ByVal INIFile As String, ByVal ChannelName As String, ByRef PCDOPENDATA As NativeMethods.tagPCDOPENDATA) As Integer
    Private Declare Function PcdRdChanSetupFromIni Lib "ScommDll52.dll" (ByVal INIFile As String, ByVal AppName As String, ByRef PCDOPENDATA As NativeMethods.tagPCDOPENDATA) As Integer
    ''' <summary>
    ''' ConnNum is ByRef so the driver can write the new connection handle into it; callers pass
    ''' NewConnection, which then identifies the connection for every later call.
    ''' </summary>
    Private Declare Function PcdConnectChannel Lib "ScommDll52.dll" (ByRef ConnNum As Integer, ByRef PCDOPENDATA As NativeMethods.tagPCDOPENDATA, ByVal WORD As Integer, ByVal Wind As Integer) As Integer
    Private Declare Function PcdDisconnectChannel Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal WORD As Integer, ByVal Wind As Integer) As Integer
    Private Declare Function PcdComClose Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal WORD As Integer, ByVal Wind As Integer) As Integer
    Private Declare Function PcdWrChanSetupToIni Lib "ScommDll52.dll" (ByVal INI_Name As String, ByVal INI_Sek As String, ByRef PCDOPENDATA As NativeMethods.tagPCDOPENDATA) As Integer
    'Variables
    Private Declare Function PcdRdIOF Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Typ As Integer, ByVal Address As Integer, ByVal anzahl As Integer, ByRef strFlag As Byte) As Integer
    ''' <summary>
    ''' wert is ByRef Integer; callers pass the first element of an array so the driver can fill
    ''' NbrItem consecutive values starting there.
    ''' </summary>
    Private Declare Function PcdRdRTC Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Typ As Integer, ByVal Address As Integer, ByVal anzahl As Integer, ByRef wert As Integer) As Integer
    Private Declare Function PcdRdDBItem Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Number As Integer, ByVal Offset As Integer, ByRef NbrItem As Integer, ByRef wert As Integer) As Integer

    Private Declare Function PcdRdStatus Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal CPU As Integer, ByRef lptStatus As Integer) As Integer
    Private Declare Function PcdSetStation Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Station As Integer) As Integer
    Private Declare Function PcdSetStationEx Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Station As Integer, ByVal ExtraStation As String) As Integer

    Private Declare Function PcdRdStation Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByRef Station As Integer) As Integer

    Private Declare Function PcdWrOF Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Typ As Integer, ByVal Address As Integer, ByVal NbrItem As Integer, ByRef strFlag As Integer) As Integer
    Private Declare Function PcdWrRTC Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Typ As Integer, ByVal Address As Integer, ByVal NbrItem As Integer, ByRef wert As Integer) As Integer
    Private Declare Function PcdWrDBItem Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Address As Integer, ByVal Offset As Integer, ByVal NbrItem As Integer, ByRef wert As Integer) As Integer
    ' Cmd PG5
    Private Declare Function PcdRestart Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal CPU As Integer, ByVal ColdWarmType As Integer) As Integer
    Private Declare Function PcdStop Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal CPU As Integer) As Integer

    Private Declare Function PcdRun Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal CPU As Integer) As Integer
    Private Declare Function PcdRdFWVersions Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByRef fw As PCD_FW) As Integer
    Private Declare Function PcdRdVersion Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByRef fw As PCD_sFW) As Integer
    Private Declare Function PcdRdSystemInfo Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Type As Integer, ByRef lpDataSrc As PCD_INFO, ByVal cDataSrc As Integer, ByRef lpDataDst As PCD_INFO, ByRef lpcDataDst As Integer) As Integer
    ' SLOAD52
    Private Declare Function PcdGetOnboardInfo Lib "Sload52.dll" Alias "_PcdGetOnboardInfo@8" (ByVal ConnNum As Integer, ByRef PCD_INFO As PCD_ONBOARDINFO) As Integer
    'USR32
    Private Declare Function PcdConnectionDialog Lib "ScommUsr52.dll" (ByVal hParentWnd As Integer, ByVal PCDOPENDATA As NativeMethods.tagPCDOPENDATA) As Integer

    ''' <summary>
    ''' Fills the four fields of RegisterToBytes, in declaration order, through the ByRef parameter.
    ''' </summary>
    Private Declare Function PcdRdByte Lib "ScommDll52.dll" (ByVal ConnNum As Integer, ByVal Addresss As Integer, ByVal Number As Integer, ByRef lpcDataDst As RegisterToBytes) As Integer

    ''' <summary>
    ''' Four single-byte fields with no arrays or strings, so it marshals as a plain 4-byte block
    ''' with Char0 first.
    ''' </summary>
    Public Structure RegisterToBytes
        Dim Char0 As Byte
        Dim Char1 As Byte
        Dim Char2 As Byte
        Dim Char3 As Byte
    End Structure

#End Region
#Region "Variables"

    'SComm52 Object variables
    Private PCDSemaphore As System.Threading.Semaphore

    ''' <summary>
    ''' Channel settings shared by every method: InitSComm52 fills it from the settings file, and
    ''' the connect methods change DeviceName and ReqStation.SbusStation before PcdConnectChannel.
    ''' </summary>
    Private PCDOPENDATA As tagPCDOPENDATA

    ''' <summary>
    ''' Driver connection handle: it is reset to 0 and then set by PcdConnectChannel. Every read,
    ''' write, status and run call passes it, so those calls mean something only after a successful
    ''' connect.
    ''' </summary>
    Private NewConnection As Integer
    Private FW(,) As Char
    ''' <summary>
    ''' Maps numeric codes to short text labels. The keys have gaps (13, 14, 17 to 21 and others
    ''' have no entry), so a lookup by an arbitrary code must allow for a missing key.
    ''' </summary>
    Private FBoxErrors As New Dictionary(Of Integer, String) From {
            {0, "Not specified"},
            {1, "SASI Error"},
            {2, "Diagnostic"},
            {3, "Overflow"},
            {4, "FP Init"},
            {5, "PGU Mode"},
            {6, "Sasi Redo"},
            {7, "FP Read"},
            {8, "FP Send"},
            {9, "FW too old"},
            {10, "TX locked"},
            {11, "CRC Slv"},
            {12, "Bad ACK"},
            {15, "Start"},
            {16, "Length"},
            {22, "Reception"},
            {23, "Timeout"},
            {24, "Not executed"},
            {30, "Start 68H"},
            {31, "Log frame"},
            {32, "Mode"},
            {33, "Address"},
            {34, "DIFE"},
            {35, "VIFE"},
            {36, "Too many data"},
            {37, "Fixed data"},
            {41, "Unknown DIF"},
            {42, "Bad Format"},
            {43, "No Data"},
            {50, "Token Error"},
            {51, "Resp not used"},
            {52, "Busy Error"},
            {60, "No Manuf data"},
            {61, "Decrypt Error"},
            {62, "No PRIOS100"}
        }

    ''' <summary>
    ''' Path of the settings file last used to read the channel; the fallback
    ''' PcdRdChanSetupFromIniEx call in InitSComm52 reads it again.
    ''' </summary>
    Private iniFile As String
    Private iniSect As String

    ''' <summary>
    ''' Set true when InitSComm52 reads channel settings successfully; while it is false,
    ''' disconnect, status and restart first call MoveCurDirToPG5.
    ''' </summary>
    Private DLLLoaded As Boolean
    ' retour long de la dll Pcd Driver
    Private Ret_Long As Long
    ' retour Integer de la dll Pcd Driver
    Private Ret_Int As Integer
    ' retour Boolean de la dll Pcd Driver
    Private Ret_BOOL As Boolean
    ' Reponse recue sur le com
    Private sResp As String
    Private N As Long
#End Region
    Friend PCDRegister() As Integer
    Friend PCDFlag() As Integer
    ''' <summary>
    ''' Shared connection state: ErrMsg, Connected and Status are written by nearly every method and
    ''' by COM_ERROR_HANDLER, and each method's Finally reads ErrMsg to decide whether to report an
    ''' error.
    ''' </summary>
    Private PCD_Conn As PcdConnection

    ''' <summary>
    ''' Its ChannelReady flag is cleared, and the change logged, whenever a method or
    ''' COM_ERROR_HANDLER judges the connection lost.
    ''' </summary>
    Private Gateway As NGTraceConfig

    ''' <summary>
    ''' Returns the same PcdConnection object the methods update, so a caller holding it sees later
    ''' changes to Connected, Status and ErrMsg.
    ''' </summary>
    Public ReadOnly Property Connector As PcdConnection
        Get
            Return Me.PCD_Conn
        End Get
    End Property

    ''' <summary>
    ''' Starts with the driver not ready, disconnected, event tracing on and read/write tracing off.
    ''' The semaphore is created with one free slot out of one, so it acts as a lock around each
    ''' driver call.
    ''' </summary>
    Friend Sub New(ByRef NGTrace_Channel As NGTraceConfig)

        Try
            PCD_Conn = New PcdConnection
            Me.PCDOPENDATA = New tagPCDOPENDATA
            PCD_Conn.DriverOK = False
            PCD_Conn.Connected = False
            PCD_Conn.TraceEvent = True
            PCD_Conn.TraceRW = False
            PCD_Conn.ErrMsg = ""

            Me.Gateway = NGTrace_Channel
            ' The semaphore is not reentrant: a method that holds it must not call another public
            ' method of this class, and none of the shown methods do.
            Me.PCDSemaphore = New System.Threading.Semaphore(1, 1)
        Catch exp As Exception
            PCD_Conn.ErrMsg = "New SAIA_PG5 Class Error : " & exp.Message
        End Try
    End Sub

    ''' <summary>
    ''' Loads channel settings into PCDOPENDATA from a settings file and returns True once DriverOK
    ''' is set. In add-on mode it reads the project's .5hw file and writes the settings back to it;
    ''' standalone, it reads the given file and writes the settings to SettingFileName.
    ''' </summary>
    Friend Function InitSComm52(ByVal sIniFile As String) As Boolean

        Try
            ' Every return path, including the early ones inside the Try, passes through Finally,
            ' which releases the slot taken here.
            Me.PCDSemaphore.WaitOne()

            Me.iniFile = ""
            Dim sChannel As String = ""

            'New code, to either use PG5's default OR, if this is being run as AddIn, use the linked file
            If modDeclarations.IsPG5AddOn Then
                ' In add-on mode, a file with the settings extension is rejected only when the
                ' gateway has neither a defined start media nor a buffer address in its
                ' configuration; a path without that extension skips this check and continues.
                If sIniFile.EndsWith("." & modDeclarations.SettingExt, StringComparison.OrdinalIgnoreCase) Then
                    If Me.Gateway.Buffer.StartMedia.Media = PCDMediaType.Undefined And Gateway.Buffer.BufferAddressInConfig = False Then
                        modLogfile.newLogEvent(Now, EventSeverity.WARN, "InitSComm52 cannot find Startmedia: aborting...")
                        Return False
                    End If
                End If
                If Not MoveCurDirToPG5() Then Return False
                'Configure PG5 in order to read the correct GoOnline link into Smacro.5hw
                'The PCD/LinkName file, ie PCD.5hw to be able to retrieve the correct 
                'NG01.5hw or NG04.5hw GoOnline link
                Dim sAppDir As String = System.IO.Path.GetDirectoryName(sIniFile)
                ' The last directory segment names the .5hw file, e.g. sIniFile
                ' "C:\Proj\Plant\x.cfg" gives sAppDir "C:\Proj\Plant", sAppName "Plant" and
                ' sSms5hw "C:\Proj\Plant\Plant.5hw".
                Dim sAppDirParts() As String = sAppDir.Split("\"c, "/"c)
                Dim sAppName As String = sAppDirParts(sAppDirParts.Length - 1)

                Dim sSms5hw As String = sAppDir & "\" & sAppName & ".5hw"
                Me.iniFile = sSms5hw

                'DLL PG5 LoadIni
                sChannel = modLogfile.ReadIniFile(sSms5hw, "GoOnline", "Channel", "")
                Dim sDevice As String = modLogfile.ReadIniFile(sSms5hw, "GoOnline", "DeviceName", "")
                modLogfile.newLogEvent(Now, EventSeverity.INFO, "InitSComm52 reading connection from '" & sSms5hw & "' (Channel: " & sChannel & "/" & sDevice & ")")
                ' The driver fills PCDOPENDATA in place from the GoOnline section; the result code
                ' stays in Ret_Long for the write-back and fallback checks below.
                Me.Ret_Long = PcdRdChanSetupFromIni(sSms5hw, "GoOnline", Me.PCDOPENDATA)

                'write connection into PCD/LinkName file, ie PCD.5hw to be able to retrieve the correct NG01.5hw or NG04.5hw GoOnline link
                ' Only settings that were read are written back; a failed read is kept for the
                ' fallback below.
                If Me.Ret_Long = PCD_OK Then
                    modLogfile.newLogEvent(Now, EventSeverity.INFO, "InitSComm52 writing connection settings To '" & Me.iniFile & "'")
                    Me.Ret_Long = PcdWrChanSetupToIni(Me.iniFile, "GoOnline", Me.PCDOPENDATA)
                End If
            Else 'this will run if we are running IO32 standalone
                ' Standalone mode accepts only a path with the settings extension; any other path
                ' is logged and returns False before the driver is touched.
                If sIniFile.EndsWith("." & modDeclarations.SettingExt, StringComparison.OrdinalIgnoreCase) Then
                    Me.iniFile = sIniFile
                    sChannel = modLogfile.ReadIniFile(Me.iniFile, "GoOnline", "Channel", "")
                    Dim sDevice As String = modLogfile.ReadIniFile(Me.iniFile, "GoOnline", "DeviceName", "")
                    If Not MoveCurDirToPG5() Then Return False
                    modLogfile.newLogEvent(Now, EventSeverity.INFO, "InitSComm52 reading connection from '" & Me.iniFile & "' (Channel: " & sChannel & "/" & sDevice & ")")
                    Me.Ret_Long = PcdRdChanSetupFromIni(Me.iniFile, "GoOnline", Me.PCDOPENDATA)
                Else
                    modLogfile.newLogEvent(Now, EventSeverity.WARN, "InitSComm52 error: '" & Me.iniFile & "' not valid")
                    Return False
                End If
            End If

            ' MoveCurDirToPG5 runs again here so that the fallback read and the write-back are
            ' also made with the PG5 folder as the current directory.
            If Not MoveCurDirToPG5() Then Return False
            ' A Long in an If converts to True for any nonzero value, so any failed read, or in
            ' add-on mode a failed write-back, which reuses Ret_Long, triggers the fallback read.
            If Me.Ret_Long Then
                'Might not work any longer, but the previous method (newer IO32 versions) works...
                modLogfile.newLogEvent(Now, EventSeverity.WARN, "InitSComm52 failed to read GoOnline values; trying PcdRdChanSetupFromIniEx from '" & Me.iniFile & "'")
                ' The fallback passes iniFile as both file arguments and the Channel value read
                ' from GoOnline as the application name; if Channel was empty, the empty string is
                ' passed.
                Ret_Long = PcdRdChanSetupFromIniEx(Me.iniFile, Me.iniFile, sChannel, Me.PCDOPENDATA)
            End If
            ' When the fallback also fails, the error text is set but the method goes on; DriverOK
            ' is still set below unless the standalone write-back fails or an exception occurs.
            If Ret_Long = PCD_OK Then
                modLogfile.newLogEvent(Now, EventSeverity.INFO, "SComm52 DLL loaded OK")
                Me.DLLLoaded = True
            Else
                'DLL load failed
                Call COM_ERROR_HANDLER(Ret_Long)
                Me.PCD_Conn.ErrMsg = "Read Channel Settings Error : " & Me.PCD_Conn.ErrMsg
                modLogfile.newLogEvent(Now, EventSeverity.INFO, "SComm52 DLL loading failed: " & Me.PCD_Conn.ErrMsg)
            End If

            If Not modDeclarations.IsPG5AddOn Then 'this will run if we are running IO32 standalone
                ' Standalone mode copies whatever PCDOPENDATA now holds into SettingFileName's
                ' GoOnline section; only a failure here stops the method before DriverOK is set.
                Me.Ret_Long = PcdWrChanSetupToIni(modDeclarations.SettingFileName, "GoOnline", Me.PCDOPENDATA)
                If Me.Ret_Long <> PCD_OK Then
                    Call COM_ERROR_HANDLER(Me.Ret_Long)
                    Me.PCD_Conn.ErrMsg = "Wrinting Ini file Error : " & Me.PCD_Conn.ErrMsg
                    Return False
                End If
            End If

            Me.PCD_Conn.DriverOK = True
            Return True

        Catch exp As Exception

            ' MsgBox is modal and runs while the semaphore is still held, so other driver calls on
            ' this instance wait until the box is closed.
            MsgBox(exp.Message)
            Me.PCD_Conn.ErrMsg = "InitSComm52 Function Error : " & exp.Message
            Return False
        Finally
            ' Any error text left in ErrMsg, whether from this call or already present on entry,
            ' is passed to AddNewError before the slot is released.
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                Call AddNewError(Me.PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Opens a driver connection using PCDOPENDATA, optionally changing the target IP (DeviceName)
    ''' and S-Bus station first. With Auto set, it also reads the station back from the controller
    ''' to fill SBus; otherwise SBus copies the requested station.
    ''' </summary>
    Friend Function PCD_CONNECT_SCOM(Optional ByVal stn As Long = -1, Optional ByVal IPAdd As String = "") As Boolean

        Dim sEvent As String = ""
        Try
            Me.PCDSemaphore.WaitOne()

            ' ErrMsg is cleared first so that the Finally block reports only errors raised by this
            ' call.
            Me.PCD_Conn.ErrMsg = ""
            If IsNothing(Me.PCDOPENDATA) Then
                Me.PCD_Conn.ErrMsg = "PG5 Connection Error : No PCDOPENDATA structure !"
                Return False
            End If

            ' A String's Length in an If is True when nonzero, so an empty IPAdd keeps the
            ' DeviceName already loaded from the settings file.
            If IPAdd.Length Then
                Me.PCDOPENDATA.DeviceName = IPAdd
                sEvent = "IP : " & IPAdd & " STN : " & stn
            Else
                sEvent = "STN : " & stn
            End If

            If stn >= 0 Then
                ' stn defaults to -1, which keeps the configured station; a value above 65535
                ' makes CType throw OverflowException, which the Catch turns into a disconnected
                ' state.
                Me.PCDOPENDATA.ReqStation.SbusStation = CType(stn, UInt16)
            End If
            ' Station and IP record what was requested; PCD_SETSTATION_SCOM later restores Station
            ' when a station change fails.
            Me.PCD_Conn.Station = Me.PCDOPENDATA.ReqStation.SbusStation
            Me.PCD_Conn.IP = Me.PCDOPENDATA.DeviceName

            Me.NewConnection = 0
            ' NewConnection is zeroed first and passed ByRef, so on success it holds the handle
            ' that all later calls use.
            Me.Ret_Long = PcdConnectChannel(Me.NewConnection, Me.PCDOPENDATA, 0, 0)
            If Me.Ret_Long = PCD_OK Then
                Me.PCD_Conn.Connected = True
            Else
                ' Open socket error
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                PCD_CONNECT_SCOM = Me.Ret_Long
                Me.PCD_Conn.Connected = False
                Gateway.ChannelReady = False
                Me.PCD_Conn.Status = PCD_Status.PCD_OFFLINE
                Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_CONNECT_SCOM")
                Return False
            End If

            If Me.PCD_Conn.TraceEvent Then
                Call AddNewEvent("Connection with SPS " & sEvent & " OK.")
            End If

            If Me.PCD_Conn.Auto Then
                ' stn is overwritten with the station number the driver reads back from the open
                ' connection.
                Me.Ret_Long = PcdRdStation(Me.NewConnection, stn)
                If Me.Ret_Long = PCD_OK Then
                    ' Readings below 0 or of 254 and above are stored as SBus 0; e.g. 253 is kept,
                    ' 254 becomes 0.
                    If stn < 0 Or stn >= 254 Then
                        Me.PCD_Conn.SBus = 0
                    Else
                        Me.PCD_Conn.SBus = CType(stn, Integer)
                    End If
                    If Me.PCD_Conn.TraceRW Then
                        Call AddNewEvent("PcdRdStation " & stn & " OK.")
                    End If
                Else
                    ' Read station error
                    Call COM_ERROR_HANDLER(Me.Ret_Long)
                    Return False
                End If
            Else
                ' Without Auto, SBus takes the requested or configured station, e.g. connecting
                ' with stn 12 gives SBus 12.
                Me.PCD_Conn.SBus = Me.PCD_Conn.Station
            End If

            Return True

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD_CONNECT_SCOM Error : __ " & exp.Message
            PCD_CONNECT_SCOM = True
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_CONNECT_SCOM: " & exp.Message)

            Return False
        Finally

            ' A non-empty ErrMsg here comes from this call: the structure check, COM_ERROR_HANDLER
            ' or the Catch. Codes that COM_ERROR_HANDLER does not list leave it empty, so no abort
            ' is reported for them.
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                If Me.PCD_Conn.TraceEvent Then
                    Call AddNewEvent("Connection with SPS " & sEvent & " Aborted !")
                End If
                Call AddNewError("Connect with SPS " & sEvent & " Aborted : " & PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Closes the current driver connection, then marks it closed and clears ChannelReady. A
    ''' positive result from PcdDisconnectChannel stops the method before PcdComClose.
    ''' </summary>
    Friend Function PCD_DISCONNECT_SCOM() As Boolean

        Try
            Me.PCDSemaphore.WaitOne()

            Me.PCD_Conn.ErrMsg = ""
            ' The current directory is moved to the PG5 folder only when the settings were never
            ' read successfully.
            If Me.DLLLoaded = False Then
                If Not MoveCurDirToPG5() Then Return False
            End If

            Me.Ret_Long = PcdDisconnectChannel(Me.NewConnection, 0, 0)
            ' Only positive codes count as failure here; zero and negative results go on to close
            ' the port.
            If Me.Ret_Long > 0 Then
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            End If
            ' The close result is stored but not examined: after a disconnect that did not fail,
            ' the connection is always marked closed, and this is logged at error severity.
            Me.Ret_Long = PcdComClose(Me.NewConnection, 0, 0)
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_DISCONNECT_SCOM")
            Return True

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD_DISCONNECT_SCOM Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_DISCONNECT_SCOM: " & exp.Message)
            Return False
        Finally
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Switches the open connection to S-Bus station stn and confirms the switch by reading the
    ''' status of CPU 0. If either step fails, it switches back to PCD_Conn.Station and returns
    ''' False.
    ''' </summary>
    Friend Function PCD_SETSTATION_SCOM(ByVal stn As Integer) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()

            Dim statVariable As Integer
            Me.PCD_Conn.ErrMsg = ""
            Me.Ret_Long = PcdSetStation(Me.NewConnection, stn)

            ' Each station change is followed by a 100 ms pause before the next driver call; the
            ' restore below waits the same time.
            System.Threading.Thread.Sleep(100)

            ' Let SPS treat error 
            If Me.Ret_Long = PCD_OK Then
                ' PG5 driver returns PCD_OK without detecting errors
                Me.Ret_Long = PcdRdStatus(Me.NewConnection, 0, statVariable)
                ' The status read is the real check of the station change; its value is stored as
                ' the connection Status on success.
                If Me.Ret_Long = PCD_OK Then
                    ' The Station is set
                    Me.PCD_Conn.Status = statVariable
                    If Me.PCD_Conn.TraceEvent Then
                        Call AddNewEvent("PcdSetStation " & stn & " OK.")
                    End If
                    Return True
                End If
            End If
            If Me.PCD_Conn.TraceEvent Then
                Call AddNewEvent("PcdSetStation " & stn & " Aborted.")
            End If
            Call COM_ERROR_HANDLER(Me.Ret_Long)
            ' PCD_Conn.Station is set only by the connect methods, so this goes back to the last
            ' connected station: e.g. connected to 5, changed to 7, then a failed change to 9
            ' returns to 5, not 7. The restore result is not checked.
            Me.Ret_Long = PcdSetStation(Me.NewConnection, Me.PCD_Conn.Station)
            System.Threading.Thread.Sleep(100)
            Return False

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD_SETSTATION_SCOM Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_SETSTATION_SCOM: " & exp.Message)
            Return False
        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                Call AddNewError("PcdSetStation " & stn & " Error : " & PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Points the open connection at station stn on IP address IPAdd through PcdSetStationEx, then
    ''' reads the status of CPU 0 to confirm. Only when both succeed is the connection marked
    ''' Connected.
    ''' </summary>
    Friend Function PCD_SETIPSTATION_SCOM(ByVal stn As Long, ByVal IPAdd As String) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()

            Dim statVariable As Integer

            Me.PCD_Conn.ErrMsg = ""
            ' stn is a Long passed to a ByVal Integer parameter, so a value outside the Integer
            ' range throws OverflowException and ends in the Catch.
            Me.Ret_Long = PcdSetStationEx(Me.NewConnection, stn, IPAdd)
            If Me.Ret_Long = PCD_OK Then
                Me.Ret_Long = PcdRdStatus(Me.NewConnection, 0, statVariable)
                If Me.Ret_Long = PCD_OK Then
                    Me.PCD_Conn.Status = statVariable
                    ' Connected is set here because a working status read proves the new target
                    ' answers.
                    Me.PCD_Conn.Connected = True
                Else
                    ' Read status error
                    Call COM_ERROR_HANDLER(Me.Ret_Long)
                    Me.PCD_Conn.Status = PCD_Status.PCD_OFFLINE
                    Return False
                End If
            Else
                ' Socket Setstation error
                Me.PCD_Conn.Status = PCD_Status.PCD_OFFLINE
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            End If
            ' Setstation Ok and read state ok

            If Me.PCD_Conn.TraceEvent Then
                Call AddNewEvent("Connect with SPS IP" & IPAdd & " OK.")
            End If
            Return True

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD_SETIPSTATION_SCOM Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_SETIPSTATION_SCOM: " & exp.Message)
            Return False
        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                If Me.PCD_Conn.TraceEvent Then
                    Call AddNewEvent("Connect with SPS IP " & IPAdd & " Aborted !")
                End If
                Call AddNewError("Connect with SPS IP " & IPAdd & " Aborted : " & PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Reconnects like PCD_CONNECT_SCOM, with an explicit IP and station, but never asks the
    ''' controller for its station: SBus always takes the requested or configured value. sIPAddress
    ''' is only read, although it is passed ByRef.
    ''' </summary>
    Friend Function changePCDConnection(ByRef sIPAddress As String, ByVal sbusStation As Integer) As Boolean
        Dim sEvent As String = ""

        Try
            Me.PCDSemaphore.WaitOne()
            Me.PCD_Conn.ErrMsg = ""

            Dim stn As Long = sbusStation
            Dim IPAdd As String = sIPAddress

            If IsNothing(Me.PCDOPENDATA) Then
                Me.PCD_Conn.ErrMsg = "PG5 Connection Error : No PCDOPENDATA structure !"
                Return False
            End If

            If IPAdd.Length Then
                Me.PCDOPENDATA.DeviceName = IPAdd
                sEvent = "IP : " & IPAdd & " STN : " & stn
            Else
                sEvent = "STN : " & stn
            End If

            If stn >= 0 Then
                Me.PCDOPENDATA.ReqStation.SbusStation = CType(stn, UInt16)
            End If
            Me.PCD_Conn.Station = Me.PCDOPENDATA.ReqStation.SbusStation
            Me.PCD_Conn.IP = Me.PCDOPENDATA.DeviceName

            Me.NewConnection = 0
            Me.Ret_Long = PcdConnectChannel(Me.NewConnection, Me.PCDOPENDATA, 0, 0)
            If Me.Ret_Long = PCD_OK Then
                Me.PCD_Conn.Connected = True
            Else
                ' Open socket error
                Me.PCD_Conn.Connected = False
                Gateway.ChannelReady = False
                Me.PCD_Conn.Status = PCD_Status.PCD_OFFLINE
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in changePCDConnection")
                Return False
            End If

            If Me.PCD_Conn.TraceEvent Then
                Call AddNewEvent("Connection with SPS " & sEvent & " OK.")
            End If

            ' For example, a call with sbusStation 3 leaves Station and SBus both at 3 after a
            ' successful connect.
            Me.PCD_Conn.SBus = Me.PCD_Conn.Station

            Return True

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "changePCDConnection Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in changePCDConnection: " & exp.Message)
            Return False
        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                If Me.PCD_Conn.TraceEvent Then
                    Call AddNewEvent("Connection with SPS " & sEvent & " Aborted !")
                End If
                Call AddNewError("Connect with SPS " & sEvent & " Aborted : " & PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Reads the status of CPU 0, stores it in PCD_Conn.Status and returns it through newPCDStatus;
    ''' on failure newPCDStatus is PCD_OFFLINE. noError only stops the Finally from calling
    ''' AddNewError; ErrMsg, Status and Connected are still updated.
    ''' </summary>
    Friend Function PCD_READSTATUS_SCOM(ByRef newPCDStatus As Integer, Optional ByVal noError As Boolean = False) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()

            Me.PCD_Conn.ErrMsg = ""
            If Me.DLLLoaded = False Then
                If Not MoveCurDirToPG5() Then Return False
            End If

            Dim statVariable As Integer
            Me.Ret_Long = PcdRdStatus(Me.NewConnection, 0, statVariable)
            If Me.Ret_Long = PCD_OK Then
                ' CType does not check the value against PCD_Status, so an unlisted code is stored
                ' as is, and its ToString in the trace prints the number.
                Me.PCD_Conn.Status = CType(statVariable, PCD_Status)
                newPCDStatus = PCD_Conn.Status
            Else
                ' Read status error
                Me.PCD_Conn.Status = PCD_Status.PCD_OFFLINE
                ' The caller always gets a value back: on a failed read it is PCD_OFFLINE, not the
                ' previous status.
                newPCDStatus = Me.PCD_Conn.Status
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            End If
            ' Read state ok
            If Me.PCD_Conn.TraceRW Then
                Call AddNewEvent("Read SPS Status OK. (" + PCD_Conn.Status.ToString + ")")
            End If

            Return True
        Catch exp As Exception
            newLogEvent(Now, EventSeverity.ERRO, "@@@ PCD_READSTATUS_SCOM")
            Me.PCD_Conn.ErrMsg = "PCD_READSTATUS_SCOM Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_READSTATUS_SCOM: " & exp.Message)
            Return False
        Finally
            If Not noError Then
                If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                    Call AddNewError(Me.PCD_Conn.ErrMsg)
                End If
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Asks the driver to restart the given CPU on the open connection. A positive result code is
    ''' reported with its error text and returns False.
    ''' </summary>
    Friend Function PCD_RESTART_SCOM(ByVal CPU As Integer) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()

            Me.PCD_Conn.ErrMsg = ""
            If Me.DLLLoaded = False Then
                If Not MoveCurDirToPG5() Then Return False
            End If
            ' ColdWarmType is always passed as 0; callers choose only the CPU.
            Me.Ret_Long = PcdRestart(Me.NewConnection, CPU, 0)
            ' As in the other commands, zero and negative results count as success.
            If Me.Ret_Long > 0 Then
                ' Set Mode Error
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Me.PCD_Conn.ErrMsg = "PCD Set Stop Error : " & Me.PCD_Conn.ErrMsg
                Return False
            End If
            If Me.PCD_Conn.TraceRW Then
                Call AddNewEvent("Set SPS in Restart OK.")
            End If
            Return True

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD Set Restart Error : " & exp.Message
            Return False
        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                Call AddNewError(Me.PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Puts the given CPU into run mode; only a positive driver result counts as failure. Unlike
    ''' most methods, ErrMsg is cleared first, so the Finally reports only this call's error.
    ''' </summary>
    Friend Function PCD_RUN_SCOM(ByVal CPU As Integer) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()

            Me.PCD_Conn.ErrMsg = ""
            Me.Ret_Long = PcdRun(Me.NewConnection, CPU)
            If Me.Ret_Long > 0 Then
                ' Set Mode Error
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            End If
            If Me.PCD_Conn.TraceRW Then
                Call AddNewEvent("Set SPS to Run OK.")
            End If
            Return True

        Catch exp As Exception
            Return False

        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                Call AddNewError(Me.PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Does the same status read as PCD_READSTATUS_SCOM but returns no value; the result is left in
    ''' PCD_Conn.Status, with PCD_OFFLINE on failure, and errors are always reported.
    ''' </summary>
    Friend Function getSPSStatus() As Boolean


        Try
            Me.PCDSemaphore.WaitOne()

            Me.PCD_Conn.ErrMsg = ""
            If Me.DLLLoaded = False Then
                If Not MoveCurDirToPG5() Then Return False
            End If

            Dim statVariable As Integer
            Me.Ret_Long = PcdRdStatus(Me.NewConnection, 0, statVariable)
            If Me.Ret_Long = PCD_OK Then
                Me.PCD_Conn.Status = CType(statVariable, PCD_Status)
            Else
                ' Read status error
                Me.PCD_Conn.Status = PCD_Status.PCD_OFFLINE
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            End If
            ' Read state ok
            If Me.PCD_Conn.TraceRW Then
                Call AddNewEvent("Read SPS Status OK. (" + PCD_Conn.Status.ToString + ")")
            End If
            Return True

        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD_READSTATUS_SCOM Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_READSTATUS_SCOM: " & exp.Message)
            Return False
        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                Call AddNewError(Me.PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Reads Nbre consecutive items starting at Address into values, which must have at least Nbre
    ''' elements. Unlike the status methods, it does not clear ErrMsg or call AddNewError.
    ''' </summary>
    Public Function PCD_READREGISTER(ByVal Address As Integer, ByVal Nbre As Integer, ByRef values() As Integer) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()
            ' values(0) is passed ByRef so the driver writes from the first element onward. An
            ' empty or Nothing array throws here, and the Catch returns False. PCD_WRITEREGISTER
            ' passes the same Typ value 82.
            Me.Ret_Long = PcdRdRTC(Me.NewConnection, 82, Address, Nbre, values(0))
            ' Zero and negative results count as success.
            If Me.Ret_Long > 0 Then
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            Else
                Return True
            End If
        Catch exp As Exception
            Return False
        Finally
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Writes one item at Address with the same Typ value 82 that PCD_READREGISTER uses; the count
    ''' is fixed at 1.
    ''' </summary>
    Public Function PCD_WRITEREGISTER(ByVal Address As Integer, ByRef value As Integer) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()
            ' The driver receives a local copy, so the caller's variable is not changed by the
            ' ByRef driver call.
            Dim val As Integer = value
            Me.Ret_Long = PcdWrRTC(Me.NewConnection, 82, Address, 1, val)
            If Me.Ret_Long > 0 Then
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            Else
                Return True
            End If
        Catch exp As Exception
            Return False
        Finally
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Reads Nbre items of data block DBAddr from Offset into a local buffer, then copies them into
    ''' values at destOffset.
    ''' </summary>
    Public Function PCD_READDBELEMENTS(ByVal DBAddr As Integer, ByVal Offset As Integer, ByVal Nbre As Integer, ByRef values() As Integer, Optional ByVal destOffset As Integer = 0) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()
            ' PCD_LAST_COM - 1 gives a buffer of 32 integers, indices 0 to 31.
            Dim val(PCD_LAST_COM - 1) As Integer
            ' val(0) passed ByRef lets the driver fill the buffer from its first element.
            Me.Ret_Long = PcdRdDBItem(Me.NewConnection, DBAddr, Offset, Nbre, val(0))
            If Me.Ret_Long > 0 Then
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            End If
            ' For example, Nbre 4 and destOffset 10 fill values(10) to values(13). If values is
            ' shorter than destOffset + Nbre, Array.Copy throws ArgumentException and the Catch
            ' returns False.
            Array.Copy(val, 0, values, destOffset, Nbre)
            Return True
        Catch exp As Exception
            newLogEvent(Now, EventSeverity.ERRO, "@@@ PCD_READDBELEMENTS")
            Return False
        Finally
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Writes to data block DBAddr at Offset using a local copy of value, so the caller's variable
    ''' is never changed by the driver call.
    ''' </summary>
    Public Function PCD_WRITEDBELEMENT(ByVal DBAddr As Integer, ByVal Offset As Integer, ByVal Nbre As Integer, ByRef value As Integer) As Boolean
        Try
            Me.PCDSemaphore.WaitOne()
            Dim val As Integer = value
            Me.Ret_Long = PcdWrDBItem(Me.NewConnection, DBAddr, Offset, Nbre, val)
            If Me.Ret_Long > 0 Then
                Call COM_ERROR_HANDLER(Me.Ret_Long)
                Return False
            Else
                Return True
            End If
        Catch exp As Exception
            Return False
        Finally
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Reads the controller's onboard information and fills readPCD's SystemName, SerialNumber,
    ''' Firmware, MAC and Hardware. A positive driver code returns False, and the Finally reports
    ''' the error text set by COM_ERROR_HANDLER.
    ''' </summary>
    Friend Function PCD_READFWVERSION_SCOM(ByRef readPCD As PCDInfo) As Boolean

        Try
            Me.PCDSemaphore.WaitOne()
            Me.PCD_Conn.ErrMsg = ""

            Dim AllItems As String, pcdinfo As PCD_ONBOARDINFO
            pcdinfo = New PCD_ONBOARDINFO()
            ' The structure is created first so that its fixed-size arrays are marshalled to the
            ' driver as a 224-byte block for it to fill.
            Me.Ret_Long = PcdGetOnboardInfo(Me.NewConnection, pcdinfo)

            If Me.Ret_Long > 0 Then
                Call COM_ERROR_HANDLER(Me.Ret_Long)
            Else
                ' Clear null characters
                AllItems = System.Text.Encoding.Default.GetString(pcdinfo.szSystemName)
                ' Encoding.Default decodes with the system code page. Replace removes every NUL,
                ' not just the trailing ones, so "ABC", NUL, NUL, "xy" becomes "ABCxy".
                readPCD.SystemName = AllItems.Replace(Convert.ToChar(0), "")

                AllItems = pcdinfo.SerialNumber(7).ToString("X2") & pcdinfo.SerialNumber(6).ToString("X2") & pcdinfo.SerialNumber(5).ToString("X2") & pcdinfo.SerialNumber(4).ToString("X2")
                ' The serial string uses bytes 7 down to 4 as two-digit hex; e.g. bytes 4 to 7
                ' holding 01, 02, 03, 04 give "04030201". Bytes 0 to 3 are not used.
                readPCD.SerialNumber = pcdinfo.SerialNumber(7).ToString("X2") & pcdinfo.SerialNumber(6).ToString("X2") & pcdinfo.SerialNumber(5).ToString("X2") & pcdinfo.SerialNumber(4).ToString("X2")

                AllItems = System.Text.Encoding.Default.GetString(pcdinfo.szFWVersion)
                readPCD.Firmware = AllItems.Replace(Convert.ToChar(0), "")

                ' The first six MAC bytes in order, as hex with no separators; e.g. 01, 02, 03,
                ' 04, 05, 06 give "010203040506".
                readPCD.MAC = pcdinfo.MACAddress(0).ToString("X2") & pcdinfo.MACAddress(1).ToString("X2") & pcdinfo.MACAddress(2).ToString("X2") & pcdinfo.MACAddress(3).ToString("X2") & pcdinfo.MACAddress(4).ToString("X2") & pcdinfo.MACAddress(5).ToString("X2")

                AllItems = System.Text.Encoding.Default.GetString(pcdinfo.szFabDate)
                ' Hardware is taken from the szFabDate buffer, decoded and stripped of NULs like
                ' the other text fields.
                readPCD.Hardware = AllItems.Replace(Convert.ToChar(0), "")

                Return True
            End If

            Return False
        Catch exp As Exception
            Me.PCD_Conn.ErrMsg = "PCD_READFWVERSION_SCOM Error : " & exp.Message
            Me.PCD_Conn.Connected = False
            Gateway.ChannelReady = False
            Call newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in PCD_READFWVERSION_SCOM: " & exp.Message)
            Return False
        Finally
            If Me.PCD_Conn.ErrMsg.Length <> 0 Then
                Call AddNewError(Me.PCD_Conn.ErrMsg)
            End If
            Me.PCDSemaphore.Release()

        End Try
    End Function

    ''' <summary>
    ''' Returns True only when dotted version sVersion1 is older than sVersion2, comparing part by
    ''' part as numbers. Equal versions, extra trailing parts and any exception all give False.
    ''' </summary>
    Friend Function needVersionUpdate(ByVal sVersion1 As String, ByVal sVersion2 As String) As Boolean
        Try
            ' Splitting on "." makes each part compare as a number, e.g. "1.2" against "1.10"
            ' compares 2 with 10 and returns True, where a text comparison would not.
            Dim version1() As String = sVersion1.Split(".")
            Dim version2() As String = sVersion2.Split(".")

            Dim version1part As Integer
            Dim version2part As Integer

            For i As Integer = 0 To version1.Length - 1
                ' Only as many parts as both versions have are compared: "1.2.3" against "1.2"
                ' returns False, and so does "1.2" against "1.2.3".
                If i < version2.Length Then
                    ' Val reads the leading numeric part of each piece, so "10b" counts as 10 and
                    ' an empty piece as 0.
                    version1part = Val(version1(i))
                    version2part = Val(version2(i))
                    If version1part > version2part Then
                        'sVersion1 has a higher level version -> no need to update
                        Return False
                    ElseIf version1part < version2part Then
                        'sVersion1 has an older version than sVersion2 ->  needs update!
                        Return True
                    Else
                        'this digit is equal in the two versions, continuing the comparison...
                    End If
                Else
                    'sVersion1 is more complete than sVersion2 -> we assume that's newer
                End If
            Next

            'up to now all numbers were equal, so no update needed!
            Return False
        Catch ex As Exception
            'we default on no need to update 
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks that ScommDll52.dll exists in PG5AppsDir, then makes that folder the current drive
    ''' and directory so the driver calls are made from there. On failure it shows a modal message
    ''' box, which blocks while the caller still holds the semaphore, and clears AutoConn.
    ''' </summary>
    Private Function MoveCurDirToPG5() As Boolean

        Try

            ' A missing DLL also sets DLLLoaded to False, which makes later disconnect and status
            ' calls run this check again.
            If Not System.IO.File.Exists(modDeclarations.PG5AppsDir & "\" & "ScommDll52.dll") Then
                PCD_Conn.ErrMsg = "No PG5 ScommDll found !" & vbNewLine & "Looking in: " & modDeclarations.PG5AppsDir
                MsgBox(PCD_Conn.ErrMsg, MsgBoxStyle.Critical)
                DLLLoaded = False
                PCD_Conn.AutoConn = False
                Return False
            End If

            ' The plain string comparison is case-sensitive, so "c:\PG5" against "C:\PG5" still
            ' moves the directory, which does no harm.
            If Not CurDir() = modDeclarations.PG5AppsDir Then
                Dim sAppDir As String = modDeclarations.PG5AppsDir
                If Len(sAppDir) > 1 Then
                    ' ChDrive takes only the first character, the drive letter, before ChDir
                    ' changes the directory on that drive; a path of one character or less is
                    ' skipped.
                    ChDrive(Left(sAppDir, 1))
                    ChDir(sAppDir)
                End If
            End If

            Return True

        Catch exp As Exception
            PCD_Conn.ErrMsg = "MoveCurDirToPG5 function Error : " & exp.Message
            MsgBox(PCD_Conn.ErrMsg, MsgBoxStyle.Critical)
            PCD_Conn.AutoConn = False
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Turns a driver result code into an error text in PCD_Conn.ErrMsg and a Connected flag.
    ''' Whenever Connected ends up False, it also clears Gateway.ChannelReady and logs the code.
    ''' </summary>
    Private Sub COM_ERROR_HANDLER(ByVal resp As Long)
        Select Case resp
            ' Even a zero code sets a non-empty ErrMsg, which the callers' Finally blocks would
            ' report as an error.
            Case PCD_OK
                ' PCD Ok
                PCD_Conn.ErrMsg = "PCD_OK!"
                PCD_Conn.Connected = True
            ' NAK, BCC errors, codes 23 to 31, 34, 37 and 40 leave Connected True, so they do not
            ' clear ChannelReady; the other listed codes count as a lost link.
            Case PCD_NAK
                ' PCD Nack
                PCD_Conn.ErrMsg = " PCD_NAK"
                PCD_Conn.Connected = True
            Case PCD_COMERR
                ' Port open Error
                PCD_Conn.ErrMsg = " PCD_COMERR"
                PCD_Conn.Connected = False
            Case PCD_BCCERR
                ' PCD bcc Error
                PCD_Conn.ErrMsg = " PCD_BCCERR"
                PCD_Conn.Connected = True
            Case PCD_INVALID
                ' Driver call with invalid parameter. Internal error.
                PCD_Conn.ErrMsg = " PCD_INVALID"
                PCD_Conn.Connected = False
            Case PCD_P8CONN
                ' Connection problem
                PCD_Conn.ErrMsg = " PCD_P8CONN"
                PCD_Conn.Connected = False
            Case PCD_NORESP
                ' No PCD Response Error
                PCD_Conn.ErrMsg = " PCD_NORESP"
                PCD_Conn.Connected = False
            Case PCD_NODCD
                ' Line Not Connected / Wrong Port Name
                PCD_Conn.ErrMsg = " PCD_NODCD"
                PCD_Conn.Connected = False
            Case PCD_INUSE
                ' PCD Port in use or Pcd device not connected to pc
                PCD_Conn.ErrMsg = " PCD_INUSE"
                PCD_Conn.Connected = False
            Case PCD_BADPARM
                ' Driver call with invalid parameter. Internal error... Same as PCD_INVALID
                PCD_Conn.ErrMsg = " PCD_BADPARM"
                PCD_Conn.Connected = False
            Case PCD_VERIFERR
                ' Error during verification of firmware download
                PCD_Conn.ErrMsg = " PCD_VERIFERR"
                PCD_Conn.Connected = False
            Case PCD_OUTOFMEM
                ' Not enough driver memory available
                PCD_Conn.ErrMsg = " PCD_OUTOFMEM"
                PCD_Conn.Connected = False
            Case PCD_WRONGCPU
                ' Firmware for wrong CPU
                PCD_Conn.ErrMsg = " PCD_WRONGCPU"
                PCD_Conn.Connected = False
            Case PCD_NOCPU
                ' CPU not present on station
                PCD_Conn.ErrMsg = " PCD_NOCPU"
                PCD_Conn.Connected = False
            Case PCD_UNKNOWN
                ' Driver-internal error. should not happen
                PCD_Conn.ErrMsg = " PCD_UNKNOWN"
                PCD_Conn.Connected = False
            Case PCD_DIFF
                ' Status difference as expected
                PCD_Conn.ErrMsg = " PCD_DIFF"
                PCD_Conn.Connected = False
            Case PCD_CANTOPEN
                ' Port open Error
                PCD_Conn.ErrMsg = " PCD_CANTOPEN"
                PCD_Conn.Connected = False
            Case PCD_WRERROR
                ' Port write Error
                PCD_Conn.ErrMsg = " PCD_WRERROR"
                PCD_Conn.Connected = False
            Case PCD_RDERROR
                ' Port read Error
                PCD_Conn.ErrMsg = " PCD_RDERROR"
                PCD_Conn.Connected = False
            Case PCD_BADFILE
                ' File Not Exist Error
                PCD_Conn.ErrMsg = " PCD_BADFILE"
                PCD_Conn.Connected = False
            Case PCD_CSERROR
                ' Firmware File Checksum Error
                PCD_Conn.ErrMsg = " PCD_CSERROR"
                PCD_Conn.Connected = False
            Case PCD_BADHDR
                ' Firmware File Checksum Error ( Header File )
                PCD_Conn.ErrMsg = " PCD_BADHDR"
                PCD_Conn.Connected = False
            Case PCD_CODESIZE
                ' Firmware File Size Error
                PCD_Conn.ErrMsg = " PCD_CODESIZE"
                PCD_Conn.Connected = True
            Case PCD_TEXTSIZE
                ' Text File Size Error
                PCD_Conn.ErrMsg = " PCD_TEXTSIZE"
                PCD_Conn.Connected = True
            Case PCD_EXTSIZE
                ' Ext File Size Error
                PCD_Conn.ErrMsg = " PCD_EXTSIZE"
                PCD_Conn.Connected = True
            Case PCD_NOTINIT
                ' PCD Not Initialized
                PCD_Conn.ErrMsg = " PCD_NOTINIT"
                PCD_Conn.Connected = True
            Case PCD_EPROM
                ' PCD Eprom card write error
                PCD_Conn.ErrMsg = " PCD_EPROM"
                PCD_Conn.Connected = True
            Case PCD_CANCEL
                ' Compil Resquest not run
                PCD_Conn.ErrMsg = " PCD_CANCEL"
                PCD_Conn.Connected = True
            Case PCD_NOTDEF
                ' Symbol Not Defined in PCD
                PCD_Conn.ErrMsg = " PCD_NOTDEF"
                PCD_Conn.Connected = True
            Case PCD_RUNNING
                ' PCD is already running
                PCD_Conn.ErrMsg = " PCD_RUNNING"
                PCD_Conn.Connected = True
            Case PCD_NOTPROG
                ' PCD is not programmed Error
                PCD_Conn.ErrMsg = " PCD_NOTPROG"
                PCD_Conn.Connected = True
            Case PCD_NOCHGEXT
                ' No change Ext error
                PCD_Conn.ErrMsg = " PCD_NOCHGEXT"
                PCD_Conn.Connected = True
            Case PCD_NOTOPEN
                ' Port is not open Error
                PCD_Conn.ErrMsg = " PCD_NOTOPEN"
                PCD_Conn.Connected = False
            Case PCD_COMBUSY
                ' Com object is busy Error
                PCD_Conn.ErrMsg = " PCD_COMBUSY"
                PCD_Conn.Connected = True
            Case PCD_LOCKED  ' 40
                PCD_Conn.ErrMsg = " PCD_LOCKED"
                PCD_Conn.Connected = True
            Case CONNECTOR_EXCEPTION
                PCD_Conn.ErrMsg = " CONNECTOR_EXCEPTION"
                PCD_Conn.Connected = False
            ' Unlisted codes, including negative values and the declared constants from 44 to 68,
            ' mark the link down but leave ErrMsg as it was. After a caller has cleared ErrMsg,
            ' such a code produces no error report.
            Case Else
                PCD_Conn.Connected = False
        End Select

        ' This check runs after every case, so any code judged a lost link also ends the gateway's
        ' ready state, e.g. code 6 logs "...COM_ERROR_HANDLER: 6".
        If PCD_Conn.Connected = False Then
            Gateway.ChannelReady = False
            newLogEvent(Now, EventSeverity.ERRO, "ChannelReady set to false in COM_ERROR_HANDLER: " & resp)
        End If
    End Sub

    Private Sub AddNewEvent(ByVal sEvent As String)
        Try
        Catch exp As Exception
        End Try
    End Sub

    Private Sub AddNewError(ByVal sError As String)
        Try
        Catch exp As Exception
        End Try
    End Sub


End Class
