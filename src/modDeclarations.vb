Imports System.IO

''' <summary>
''' Program-wide settings and values, and the value formatting shared by the buffers and the grid.
''' </summary>
Friend Module modDeclarations

    'Files and folders
    Friend SettingFileName As String = ""
    Friend BaseSettingsFileName As String = ""
    Friend CompiledFileName As String = ""
    Friend TempDir As String = ""

    'File extensions, without the dot
    Friend Const SettingExt As String = "ngtr"
    Friend Const BaseSettingsExt As String = "ini"
    Friend Const AssembledExt As String = "src"
    Friend Const ClearDescriptionFile As String = "ngtc"
    Friend Const PubEventTextFileExt As String = "txt"

    'PG5 installation and user
    Friend PG5AppsDir As String = ""
    Friend PG5LibsDir As String = ""
    Friend PG5User As String = ""
    Friend PG5Vers As String = ""
    Friend PG5MainVers As String = ""
    Friend IsPG5AddOn As Boolean = False

    'Application display
    Friend DisplayName As String = "NG-Trace"
    Friend DisplayBufferText As String = "Buffer"
    Friend DisplayIcon As Icon
    Friend DisplayVersion As String = ""
    Friend CompilerVersion As String = ""

    'Licence
    Friend UserKey As String = ""
    Friend UserLevel As Integer = 0
    Friend LicenseLimitCols As Integer
    Friend LicenseLimitRecords As Integer

    Friend ExcelVersion As Integer = 0
    Friend glbProp As New globalProperties

    Private ReadOnly ControlNames() As String = {"NUL", "SOH", "STX", "ETX", "EOT", "ENQ", "ACK", "BEL", "BS", "HT", "LF", "VT", "FF", "CR", "SO", "SI",
                                                 "DLE", "DC1", "DC2", "DC3", "DC4", "NAK", "SYN", "ETB", "CAN", "EM", "SUB", "ESC", "FS", "GS", "RS", "US"}

    ''' <summary>
    ''' One character; a control character is given as its name in angle brackets, e.g. 13 gives
    ''' "&lt;CR&gt;".
    ''' </summary>
    Friend Function intToASCII(ByVal iByte As Integer) As String
        If iByte < 32 Then Return "<" & ControlNames(iByte) & ">"
        If iByte = 127 Then Return "<DEL>"
        Return ChrW(iByte)
    End Function

    ''' <summary>
    ''' The four bytes as characters, most significant first.
    ''' </summary>
    Friend Function getASCII(ByVal iVal As Integer) As String
        Dim sResult As String = ""
        For iShift As Integer = 24 To 0 Step -8
            sResult &= intToASCII((iVal >> iShift) And &HFF)
        Next
        Return sResult
    End Function

    ''' <summary>
    ''' "a.b.c.d" with the most significant byte first.
    ''' </summary>
    Friend Function getIPAddress(ByVal iVal As Integer) As String
        Return ((iVal >> 24) And &HFF) & "." & ((iVal >> 16) And &HFF) & "." & ((iVal >> 8) And &HFF) & "." & (iVal And &HFF)
    End Function

    ''' <summary>
    ''' The KNX group address "main/middle/sub" held in the low 16 bits.
    ''' </summary>
    Friend Function getKNXAddress(ByVal iVal As Integer) As String
        Return ((iVal >> 11) And &H1F) & "/" & ((iVal >> 8) And &H7) & "/" & (iVal And &HFF)
    End Function

    ''' <summary>
    ''' The four bytes in hex separated by spaces, e.g. "12 34 AB CD" (11 characters).
    ''' </summary>
    Friend Function getHexRepresentation(ByVal iVal As Integer) As String
        Dim s As String = iVal.ToString("X8")
        Return s.Substring(0, 2) & " " & s.Substring(2, 2) & " " & s.Substring(4, 2) & " " & s.Substring(6, 2)
    End Function

    ''' <summary>
    ''' Fills the list with the DB symbols of the PG5 project, read from _Global.sy5 beside the
    ''' settings file. False when that file is missing.
    ''' </summary>
    Friend Function getChannelsSymbols(ByRef SymbolList As List(Of PCDMedia)) As Boolean
        Try
            Dim sSymbolFile As String = Path.Combine(Path.GetDirectoryName(SettingFileName), "_Global.sy5")
            If Not File.Exists(sSymbolFile) Then Return False

            For Each sLine As String In File.ReadAllLines(sSymbolFile, System.Text.Encoding.Default)
                ' Same line layout as PG5Gateway.GetSymbolNamesFromSy5: name, EQU, type, address,
                ' optional ;comment, tab separated.
                Dim feld() As String = sLine.Trim.Split(ControlChars.Tab)
                If feld.Length > 3 AndAlso String.Compare(feld(1), "EQU", True) = 0 AndAlso Not feld(0).StartsWith("_") AndAlso Not feld(0).StartsWith("$") Then
                    Dim sym As New PCDMedia(feld(2).Trim & " " & feld(3).Trim)
                    If sym.Media = PCDMediaType.RAM_DB Or sym.Media = PCDMediaType.ROM_DB Then
                        sym.SetSymbolName(feld(0).Trim)
                        If feld.Length > 4 AndAlso feld(4).Trim.StartsWith(";") Then sym.SetSymbolComment(feld(4).Trim.Substring(1))
                        SymbolList.Add(sym)
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getChannelsSymbols error: " & ex.Message)
            Return False
        End Try
    End Function

End Module
