''' <summary>
''' Holds connection settings and state in public fields with no logic of its own; because it is a
''' Structure, assigning it to another variable copies every field rather than sharing them.
''' </summary>
Public Structure PcdConnector
    Public Status As PCD_Status
    Public DLL As Integer
    Public DriverOK As Boolean
    Public ErrMsg As String
    Public ReadErr As Boolean
    Public Station As Integer
    Public SBus As Integer
    Public Auto As Integer
    Public IP As String
    Public LastIP As String
    Public CPU As Integer
    Public AutoConn As Integer
    Public Connect As Boolean
    Public Connected As Boolean
    Public Failed As Boolean
    Public Baudrate As Integer
    Public TraceEvent As Boolean
    Public TraceRW As Boolean
End Structure
