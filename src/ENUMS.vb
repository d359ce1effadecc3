' Declares the program's shared enumerations and one connection record: online modes, image and
' graph roles, PCD media, buffer kinds, handshake codes, controller status, frame kinds, event
' severities, value sizes and display formats. DisplayFormat is the one RecordItem reads; it
' decides how each raw integer becomes text.
Imports System.Windows.Forms

Public Enum OnlineModes
    UnDefined = 0
    Socket = 1
    USB = 2
End Enum
Public Enum ImageRoles
    None = 0
    X = 1
    Y = 2
    HSV = 3
End Enum

Public Enum OffsetTimeFormat
    Milliseconds = 0
    Seconds = 1
    HHMMSS = 2
End Enum

Public Enum GraphAxises
    None = 0    'pas affichée
    Y1 = 1
    Y2 = 2
    X = 3
End Enum

Public Enum PCDMediaType
    Undefined = 0
    CONSTANT = 1
    R = 2
    F = 3
    T = 4
    C = 5
    I = 6
    O = 7
    RAM_DB = 8
    ROM_DB = 9
    RAM_TEXT = 10
    ROM_TEXT = 11
End Enum
Public Enum BufferMedia
    RAM_DB = 0
    Register = 1
End Enum

Public Enum BufferTypes
    Standard = 0
    User = 1
    [Public] = 2
End Enum

''' <summary>
''' The client codes stay below 10 and the driver codes in PCD_HandshakeDriver lie between 100 and
''' 199, so the two sets never share a value.
''' </summary>
Friend Enum PCD_HandshakeClient
    Ended = 0
    Request = 1
    TxNoResponse = 2
    TxResponse = 3
    KeepAlive = 8
End Enum

Friend Enum PCD_HandshakeDriver
    Free = 100
    Ready = 101
    Busy = 103
    EndNoResponse = 112
    EndHeader = 114
    EndNoHeader = 115
    EndError = 110
    FatalError = 199
End Enum
Public Enum PCD_Status
    PCD_OFFLINE = 0
    PCD_DISCONN = 1
    PCD_RUN = 2
    PCD_STOP = 3
    PCD_HALT = 4
    PCD_CRUN = 5
    PCD_BADSTAT = 6
    PCD_CSTOP = 7
    PCD_TRACE = 8
    PCD_FWBOOT = 9
End Enum

Friend Enum NGTFrame As Integer
    [Single] = 0
    [Short] = 1
    [Control] = 2
    [Long] = 3
End Enum

Public Enum EventSeverity
    SYST = 0
    ERRO = 1
    WARN = 2
    INFO = 3
    TRCE = 4
End Enum
''' <summary>
''' RecordItem divides by 10, 100 or 1000 for the _1, _2 and _3 decimal formats. ASCII0 to ASCII3
''' and Bytes0 to Bytes3 build their text over several integers through RecordItem.AppendValue.
''' </summary>
Public Enum DisplayFormat
    Dec_0 = 0
    Dec_1 = 1
    Dec_2 = 2
    Dec_3 = 3
    Dec_s0 = 4
    Dec_s1 = 5
    Dec_s2 = 6
    Dec_s3 = 7
    Hexa = 8
    [ASCII] = 9
    Binary = 10
    Time = 11
    Milliseconds = 12
    TextList = 13
    StateList = 14
    IPAddress = 15
    PG5SymMedia = 16
    PG5SymAddr = 17
    PG5SymName = 18
    PG5SymComment = 19
    KNXAddress = 20
    StateListLimited = 21
    ASCII0 = 22
    ASCII1 = 23
    ASCII2 = 24
    ASCII3 = 25
    Bytes0 = 26
    Bytes1 = 27
    Bytes2 = 28
    Bytes3 = 29
End Enum

Public Enum MessageTypes
    Incoming
    Outgoing
    Normal
    Warning
    [Error]
    NotAddressed
End Enum

Public Enum ValueSizes
    Bit
    Nibble
    Byte_
    Word
    DWord
End Enum

''' <summary>
''' As a Structure this is a value type, so assigning it copies every field, and changes made
''' through a copy do not reach the original.
''' </summary>
Public Structure PcdConnection
    Public Status As PCD_Status
    Public DriverOK As Boolean
    Public ErrMsg As String
    Public Station As Integer
    Public SBus As Integer
    Public Auto As Int32
    Public IP As String
    Public AutoConn As Int32
    Public Connected As Boolean
    Public TraceEvent As Boolean
    Public TraceRW As Boolean
End Structure
