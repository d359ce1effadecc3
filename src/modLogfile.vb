Imports System.IO
Imports System.Text

''' <summary>
''' The application log file and the ini file access used for the settings files.
''' </summary>
Friend Module modLogfile

    Private _LogFile As String = ""
    Private _LogLock As New Object

    ''' <summary>
    ''' Sets the log file for this run. The previous log is kept as the backup file, which replaces
    ''' the older backup, so the log does not grow without end.
    ''' </summary>
    Friend Sub setLogFile(ByVal sLogFile As String, ByVal sBackupFile As String)
        Try
            If File.Exists(sLogFile) Then
                If File.Exists(sBackupFile) Then File.Delete(sBackupFile)
                File.Move(sLogFile, sBackupFile)
            End If
            _LogFile = sLogFile
        Catch ex As Exception
            _LogFile = sLogFile
        End Try
    End Sub

    ''' <summary>
    ''' Writes one line for every severity up to glbProp.logSeverityFile.
    ''' </summary>
    Friend Sub newLogEvent(ByVal dTime As DateTime, ByVal Severity As EventSeverity, ByVal sText As String)
        Try
            If _LogFile.Length = 0 Then Return
            If Severity > glbProp.logSeverityFile Then Return
            SyncLock _LogLock
                File.AppendAllText(_LogFile, Format(dTime, "dd.MM.yyyy HH:mm:ss.fff") & " " & Severity.ToString & " " & sText & vbCrLf)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

#Region "ini files"

    ''' <summary>
    ''' Returns the value of the key in the section, or sDefault when the file, section or key is
    ''' missing. Section and key names compare without regard to case.
    ''' </summary>
    Friend Function ReadIniFile(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, Optional ByVal sDefault As String = "") As String
        Try
            Dim lines As List(Of String) = readIniLines(sFile)
            Dim iLine As Integer = findIniKey(lines, sSection, sKey)
            If iLine >= 0 Then Return lines(iLine).Substring(lines(iLine).IndexOf("=") + 1).Trim
            Return sDefault
        Catch ex As Exception
            Return sDefault
        End Try
    End Function

    ''' <summary>
    ''' Sets the key in the section, creating the file, the section or the key as needed; the rest
    ''' of the file is kept.
    ''' </summary>
    Friend Function WriteIniFile(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String) As Boolean
        Try
            Dim lines As List(Of String) = readIniLines(sFile)
            Dim iLine As Integer = findIniKey(lines, sSection, sKey)
            If iLine >= 0 Then
                lines(iLine) = lines(iLine).Substring(0, lines(iLine).IndexOf("=") + 1) & sValue
            Else
                Dim iSection As Integer = findIniSection(lines, sSection)
                If iSection < 0 Then
                    lines.Add("[" & sSection & "]")
                    lines.Add(sKey & "=" & sValue)
                Else
                    ' The key goes after the last line of the section that is not empty.
                    Dim iInsert As Integer = iSection + 1
                    For i As Integer = iSection + 1 To lines.Count - 1
                        If lines(i).Trim.StartsWith("[") Then Exit For
                        If lines(i).Trim.Length > 0 Then iInsert = i + 1
                    Next
                    lines.Insert(iInsert, sKey & "=" & sValue)
                End If
            End If
            File.WriteAllLines(sFile, lines, Encoding.Default)
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "WriteIniFile error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the "key=value" lines of the section, separated by vbCr; "" when it is missing.
    ''' </summary>
    Friend Function ReadIniSection(ByVal sFile As String, ByVal sSection As String) As String
        Try
            Dim lines As List(Of String) = readIniLines(sFile)
            Dim iSection As Integer = findIniSection(lines, sSection)
            Dim keys As New List(Of String)
            If iSection >= 0 Then
                For i As Integer = iSection + 1 To lines.Count - 1
                    Dim sLine As String = lines(i).Trim
                    If sLine.StartsWith("[") Then Exit For
                    If sLine.Contains("=") And Not sLine.StartsWith(";") Then keys.Add(sLine)
                Next
            End If
            Return String.Join(vbCr, keys)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function readIniLines(ByVal sFile As String) As List(Of String)
        If File.Exists(sFile) Then Return New List(Of String)(File.ReadAllLines(sFile, Encoding.Default))
        Return New List(Of String)
    End Function

    Private Function findIniSection(ByVal lines As List(Of String), ByVal sSection As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            If String.Compare(lines(i).Trim, "[" & sSection & "]", True) = 0 Then Return i
        Next
        Return -1
    End Function

    Private Function findIniKey(ByVal lines As List(Of String), ByVal sSection As String, ByVal sKey As String) As Integer
        Dim iSection As Integer = findIniSection(lines, sSection)
        If iSection < 0 Then Return -1
        For i As Integer = iSection + 1 To lines.Count - 1
            Dim sLine As String = lines(i).Trim
            If sLine.StartsWith("[") Then Exit For
            If sLine.Contains("=") And Not sLine.StartsWith(";") Then
                If String.Compare(sLine.Substring(0, sLine.IndexOf("=")).Trim, sKey, True) = 0 Then Return i
            End If
        Next
        Return -1
    End Function

#End Region

End Module
