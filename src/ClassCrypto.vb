Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.IO.File
Imports System.IO.Path
Imports NGTrace2.modDeclarations
Imports NGTrace2.modLogfile
Imports Microsoft.VisualBasic.FileIO

Public Class ClassCrypto

#Region "Declarations"

    ''' <summary>
    ''' UncryptFile accepts either extension, but CryptFile always names its output with NGTDExt.
    ''' </summary>
    Private Const NGTExt As String = ".ngt"
    Private Const NGTDExt As String = ".ngtd"

    ''' <summary>
    ''' Last valid index of CharCode, one less than the keyword length; every key position in both
    ''' ciphers wraps back to 0 after reaching it.
    ''' </summary>
    Dim KeyLen As Integer
    ''' <summary>
    ''' Character codes of KeyWord, filled by LoadKeyWord; CryptFile adds them and UncryptFile
    ''' subtracts them, so both sides must use the same table.
    ''' </summary>
    Dim CharCode() As Integer

    ''' <summary>
    ''' Changing this keyword makes files written with the old one decode to wrong text, or fail
    ''' with crp02 once a byte falls below its key code.
    ''' </summary>
    Private Const KeyWord As String = "NgTrace_Crypt-1"

    'Message
    Private Const msg01 = "Cryptage successful !"

    'Error message
    Private Const err10 = "Bad source file extension !"
    Private Const err11 = "Keyword lenght error"
    Private Const err12 = "Keyword char error"

    ' Cryptography
    Private Const crp01 = "Cryptage aborted !"
    ''' <summary>
    ''' UncryptFile returns this text both for a byte below its key code and for any exception.
    ''' </summary>
    Private Const crp02 = "Incorrect file !"
    Private Const crp03 = "Cannot open file "


    ''' <summary>
    ''' Counts rejected keys entered through RegisterNow for the life of this object; BadKey changes
    ''' its message from the fifth one on.
    ''' </summary>
    Private _KeyCnt As Integer
    Private _KeyEnd As Boolean
#End Region


    ''' <summary>
    ''' The key table must be built before CryptFile or UncryptFile runs, because both index
    ''' CharCode directly.
    ''' </summary>
    Sub New()
        LoadKeyWord()
        _KeyCnt = 0
        _KeyEnd = False
    End Sub

#Region "Cryptaion"
    ''' <summary>
    ''' Rebuilds CharCode and KeyLen from KeyWord; with a 4-character keyword, KeyLen is 3 and
    ''' CharCode has entries 0 to 3.
    ''' </summary>
    Public Sub LoadKeyWord()
        Dim Pos As Integer
        KeyLen = Len(KeyWord) - 1

        ReDim CharCode(0 To KeyLen)
        For Pos = 0 To KeyLen
            ' Mid with one argument returns the rest of the keyword from position Pos+1, and Asc
            ' takes only its first character.
            CharCode(Pos) = Asc(Mid(KeyWord, Pos + 1))
        Next
    End Sub
    ''' <summary>
    ''' Writes an encrypted copy of a clear description file next to it, line by line, and returns
    ''' False after logging on any failure.
    ''' </summary>
    Friend Function CryptFile(ByVal sourcefile As String, ByRef ErrTxt As String) As Boolean
        Try
            ' The source must end with the ClearDescriptionFile suffix, compared without regard to
            ' case.
            If Not sourcefile.EndsWith(ClearDescriptionFile, StringComparison.CurrentCultureIgnoreCase) Then
                ErrTxt = "Invalid sourc file extension"
                newLogEvent(Now, EventSeverity.ERRO, "CryptFile: " & ErrTxt)
                Return False
            End If
            If Not System.IO.File.Exists(sourcefile) Then
                ErrTxt = "Source file '" & sourcefile & "' to encrypt does not exist"
                newLogEvent(Now, EventSeverity.ERRO, "CryptFile: " & ErrTxt)
                Return False
            End If

            ' Everything before the last dot is kept, so "C:\d\a.b.txt" becomes "C:\d\a.b.ngtd";
            ' an existing target is overwritten.
            Dim sTargetFile As String = Left(sourcefile, InStrRev(sourcefile, ".") - 1) & NGTDExt
            'check target file deletion, just in case.
            If System.IO.File.Exists(sTargetFile) Then
                System.IO.File.Delete(sTargetFile)
            End If
            Dim sText As String
            Dim sNewText As String = Nothing
            Dim iCode As Integer
            Dim KeyPos As Integer
            Dim iPos As Integer
            Dim LinePos As Integer

            Dim file As New System.IO.StreamReader(sourcefile, System.Text.Encoding.Default)
            ' The description file holds one byte per character (Windows-1252) and CRLF line
            ' ends, which UncryptFile reads byte by byte, whatever the platform's defaults are.
            Dim fo As New System.IO.StreamWriter(sTargetFile, False, System.Text.Encoding.GetEncoding(1252))
            fo.NewLine = vbCrLf

            Do While Not file.EndOfStream
                sText = file.ReadLine()

                ' Empty lines stay empty and do not advance LinePos, which keeps UncryptFile,
                ' which also skips them, on the same key offset.
                If sText.Length = 0 Then
                    sNewText = ""
                ElseIf sText.StartsWith("[") Then
                    'reset key char
                    sNewText = sText
                    ' A section header is copied unchanged and restarts the per-line key offset,
                    ' so each section's first text line starts at key position 0.
                    LinePos = 0
                Else
                    sNewText = ""
                    ' Each line starts at the key position given by its line offset; with LinePos
                    ' 2, its characters use CharCode(2), CharCode(3) and so on, wrapping after
                    ' CharCode(KeyLen).
                    KeyPos = LinePos
                    For iPos = 1 To Len(sText)
                        iCode = Asc(Mid(sText, iPos))
                        ' ASCII codes are shifted up by the key code, for example 65 with a key
                        ' code of 100 becomes 165; codes of 128 and above all collapse to 127 plus
                        ' the key code, so their original value is not kept.
                        If iCode < 128 Then
                            sNewText += Chr(iCode + CharCode(KeyPos))
                        Else
                            sNewText += Chr(127 + CharCode(KeyPos))
                        End If
                        If KeyPos < KeyLen Then
                            KeyPos += 1
                        Else
                            KeyPos = 0
                        End If
                    Next
                    ' The line offset advances once per encrypted line and wraps after KeyLen, so
                    ' consecutive lines start at different key positions.
                    If LinePos < KeyLen Then
                        LinePos += 1
                    Else
                        LinePos = 0
                    End If
                End If
                fo.WriteLine(sNewText)
            Loop
            'and finally close the files
            file.Close()
            fo.Close()
            ' On success ErrTxt carries a message for display rather than an error.
            ErrTxt = "Successfully encrypted to file: " & vbNewLine & sTargetFile
            newLogEvent(Now, EventSeverity.INFO, "Successfully encrypted to file '" & sTargetFile & "'")
            Return True
        Catch ex As Exception
            ' ErrTxt is left as passed in here, so the cause is only in the log.
            newLogEvent(Now, EventSeverity.ERRO, "CryptFile error: " & ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Decrypts a .ngt or .ngtd file into TempFile, and returns False with ErrTxt set when the
    ''' extension, the file or a key check fails.
    ''' </summary>
    Public Function UncryptFile(ByVal CrypFile As String, ByVal TempFile As String, ByRef ErrTxt As String) As Boolean
        'Temp means target file
        Try
            ErrTxt = ""
            ' Only the extension is checked here; the content is validated byte by byte while
            ' decoding.
            If Right(CrypFile, 5) <> NGTDExt And Right(CrypFile, 4) <> NGTExt Then
                ErrTxt = err10
                Return False
            End If
            Dim CodeNo As Integer
            Dim CypLine As Integer    ''index for key typing line
            Dim normchar As String
            Dim KeyPos As Integer    ''index for key typing
            Dim CharPos As Integer
            Dim LineChar As String = ""
            Dim iBytes As Integer
            Dim ByteNo As Integer
            Dim Descriptionsection As Boolean
            If System.IO.File.Exists(CrypFile) Then
                ' The whole file is read as raw bytes, so each byte stands for one character.
                Dim fileBytes As Byte() = My.Computer.FileSystem.ReadAllBytes(CrypFile)
                If System.IO.File.Exists(TempFile) Then
                    System.IO.File.Delete(TempFile)
                End If
                ' The output uses StreamWriter's default UTF-8 encoding, not the single-byte form
                ' the input was read in.
                Dim res As New System.IO.StreamWriter(TempFile)
                CypLine = 0
                ' Lines in a section whose header contains "INFO" are copied as plain text, and
                ' lines in every other section are decoded.
                Descriptionsection = False    'to avoid first read of line 1

                ' With Step 0 the loop variable never advances by itself; only the ByteNo update
                ' after each line moves it on.
                For ByteNo = 0 To UBound(fileBytes) - 1 Step 0
                    ' iBytes is the line length plus 2 for its line end, and LineChar is the line
                    ' text.
                    iBytes = getLine(fileBytes, ByteNo, LineChar)
                    normchar = ""
                    If LineChar.Length = 0 Then
                        'Empty line, CypLine Must not be reset to 0
                    ElseIf LineChar.StartsWith("[") Then
                        'reset key char
                        normchar = LineChar
                        ' Mirrors CryptFile: a header restarts the line offset at 0.
                        CypLine = 0
                        If LineChar.Contains("INFO") Then
                            Descriptionsection = True
                        Else
                            Descriptionsection = False
                        End If
                    Else
                        If Descriptionsection Then
                            normchar = LineChar
                        Else
                            normchar = ""
                            ' The starting key position follows the same per-line offset that
                            ' CryptFile used.
                            KeyPos = CypLine
                            'read text from crypted file, one by one char
                            For CharPos = ByteNo To ByteNo + iBytes - 3
                                CodeNo = fileBytes(CharPos)
                                ' Uncrypt Keywork
                                If CodeNo < CharCode(KeyPos) Then
                                    ''** Bad keyword !
                                    ErrTxt = crp02
                                    Return False
                                End If
                                ' The subtraction reverses CryptFile, so 165 with key code 100
                                ' gives 65 back.
                                If CodeNo < 255 Then
                                    normchar = normchar & Chr(CodeNo - CharCode(KeyPos))
                                Else
                                    normchar = normchar & Chr(255 - CharCode(KeyPos))
                                End If
                                If KeyPos < KeyLen Then
                                    'next key char
                                    KeyPos = KeyPos + 1
                                Else
                                    'End of keyword: restart
                                    KeyPos = 0
                                End If
                            Next
                            ' Advances the line offset exactly as CryptFile does, so both sides
                            ' stay on the same key position for each text line.
                            If CypLine < KeyLen Then
                                'next line key char
                                CypLine = CypLine + 1
                            Else
                                'End of line keyword reset
                                CypLine = 0
                            End If
                        End If
                    End If
                    ' Jumps to the first byte after the line end, the only step that moves this
                    ' loop forward.
                    ByteNo = ByteNo + iBytes
                    ' Write uncrypted line
                    res.WriteLine(normchar)
                Next
                res.Close()
                Return True
            Else
                ErrTxt = crp03
                Return False
            End If

        Catch ex As Exception
            ErrTxt = crp02
            newLogEvent(Now, EventSeverity.ERRO, "UncryptFile error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Collects bytes from iStart up to a carriage return into sOut and returns how many bytes the
    ''' line takes, or -1 on an exception.
    ''' </summary>
    Private Function getLine(ByRef bytes() As Byte, ByVal iStart As Integer, ByRef sOut As String) As Integer
        Try
            Dim ByNo As Integer
            Dim LineChars As String = ""
            Dim iCount As Integer = 0

            For ByNo = iStart To UBound(bytes) - 1
                If bytes(ByNo) = 13 Then
                    'detects carriage return
                    iCount += 2
                    Exit For
                Else
                    iCount += 1
                    ' Chr maps each byte to one character, matching the single-byte layout
                    ' CryptFile writes.
                    LineChars &= Chr(bytes(ByNo))
                End If
            Next
            sOut = LineChars
            Return iCount
        Catch ex As Exception
            sOut = ""
            Return -1
        End Try
    End Function

#End Region


#Region "Define the protection level from the From.ini file data"
    ''' <summary>
    ''' Decrypts a description file to a temporary file, reads its INI keys into Channel and deletes
    ''' the temporary file afterwards, whatever the outcome.
    ''' </summary>
    Friend Function ReadNGTDFile(ByVal sFile As String, ByRef Channel As NGTraceConfig) As Boolean
        '
        'This procedure copies the data buffer description file
        'to the BufferData structure.
        'this procedure is also used to define the buffer record length
        'Error handling is managed by the calling program
        Dim sValue As String = ""
        Dim sTmpFile As String = ""
        Try

            Dim sSection As String
            Dim sData As String = ""

            newLogEvent(Now, EventSeverity.INFO, "Read Standard buffer Description file: '" & sFile & "'")

            ' A fixed temporary name in TempDir, so a second read replaces the first one's output.
            sTmpFile = System.IO.Path.Combine(TempDir, "NGTfile.unc")

            ' UncryptFile puts its failure reason in sValue, which is then reused for the key
            ' values below.
            If Not UncryptFile(sFile, sTmpFile, sValue) Then
                newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: " & sFile & " : " & sValue)
                Return False
            End If

            'File validation and to define the version key values
            Dim sApp As String = ReadIniFile(sTmpFile, "NGTRACE", "App")
            Dim sBinkay As String = ReadIniFile(sTmpFile, "NGTRACE", "Key")
            Dim sVers As String = Val(ReadIniFile(sTmpFile, "NGTRACE", "Version"))
            'read the buffer header lenght and checksum index first
            sValue = ReadIniFile(sTmpFile, "NGTRACE", "HeaderLenght")
            'recommended record index: in case of future header inclusion...
            If Val(sValue) > 0 Then
                ' Records start right after the header, so RecordIndex begins equal to
                ' HeaderLength; a missing or non-numeric value gives 0 and fails.
                Channel.DataBlock.HeaderLength = Val(sValue)
                Channel.DataBlock.RecordIndex = Channel.DataBlock.HeaderLength
            Else
                newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: Invalid header length: " & sValue)
                Return False
            End If

            sValue = ReadIniFile(sTmpFile, "NGTRACE", "CounterIndex")
            'recommended record index: in case of future header inclusion...
            If Val(sValue) > 0 Then
                ' A missing or non-positive CounterIndex rejects the whole file.
                Channel.DataBlock.HeaderCount = Val(sValue)
            Else
                newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: Invalid CounterIndex: " & sValue)
                Return False
            End If

            sValue = ReadIniFile(sTmpFile, "NGTRACE", "RecordLenght")
            'recommended record index: in case of future header inclusion...
            If Val(sValue) > 0 Then
                ' RecordLength also sets how many REGISTER_ sections are read below.
                Channel.Buffer.RecordLength = Val(sValue)
            Else
                newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: Invalid Record length: " & sValue)
                Return False
            End If


            'check the User level
            Channel.Buffer.Title = ReadIniFile(sTmpFile, "DRIVER", "Title")
            sValue = ReadIniFile(sTmpFile, "DRIVER", "Level")
            ' A file with no Level key is treated as needing level 1.
            If Len(sValue) = 0 Then sValue = "1"
            ' For example UserLevel 0 against a required level of 1 rejects the file and shows the
            ' reason to the user as well as logging it.
            If UserLevel < Val(sValue) Then
                newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: Insufficient user level for Standard buffer: " & UserLevel & ", required by file: " & sValue)
                MessageBox.Show("ReadNGTFile error: Insufficient user level for Standard buffer: " & UserLevel & ", required by file: " & sValue, DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            'read the user base view settings value, Channel 0
            sValue = ReadIniFile(sTmpFile, "ViewDefault", "DataGridPCTime")
            ' View settings are optional; an absent key leaves Channel's current value unchanged.
            If sValue.Length > 0 Then
                Channel.ViewSettings.DataGridPC_Time = Val(sValue)
            End If

            sValue = ReadIniFile(sTmpFile, "ViewDefault", "DataGridTimeOffset")
            If sValue.Length > 0 Then
                Channel.ViewSettings.DataGridTimeOffset = Val(sValue)
            End If
            sValue = ReadIniFile(sTmpFile, "ViewDefault", "DataGridTimeOffsetFormat")
            If sValue.Length > 0 Then
                Channel.ViewSettings.DataGridTimeOffsetFormat = Val(sValue)
            End If
            'read the info part first
            Channel.Buffer.Info = ReadIniSection(sTmpFile, "INFO")

            'Read the buffer data into the columns monitor Array
            Channel.Buffer.Columns = New List(Of BufferColumnConfig)

            ' The bound is inclusive, so RecordLength 3 reads REGISTER_0 to REGISTER_3, four
            ' sections.
            For i As Integer = 0 To Channel.Buffer.RecordLength
                sSection = ReadIniSection(sTmpFile, "REGISTER_" & i)

                ' A section that fails to parse is logged, but reading goes on and the function
                ' can still return True.
                If Not Channel.readColumnSection(i, sSection, Channel.Buffer.Columns) Then
                    newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: Error while parsing columns")
                End If
            Next

            'reorder Channel.Buffer.Columns based on index
            Dim column_list As List(Of BufferColumnConfig)
            column_list = New List(Of BufferColumnConfig)

            ' Gathers columns in ascending Index from 0 up to the column count minus one; several
            ' columns with the same Index keep their list order.
            For j As Integer = 0 To Channel.Buffer.Columns.Count - 1
                For Each column In Channel.Buffer.Columns
                    If column.Index = j Then
                        column_list.Add(column)
                    End If
                Next
            Next

            ' If some Index falls outside that range, the counts differ and the original order is
            ' kept; indexes 0, 2 and 5 add only two of three columns.
            If column_list.Count = Channel.Buffer.Columns.Count Then
                Channel.Buffer.Columns = column_list
                newLogEvent(Now, EventSeverity.INFO, "ReadNGTDFile: reordered columns based on index")
            Else
                newLogEvent(Now, EventSeverity.WARN, "ReadNGTDFile: failed to reorder columns based on index")
            End If

            newLogEvent(Now, EventSeverity.INFO, "ReadNGTDFile: Parsed standard buffer '" & Channel.Buffer.Title & "' with " & Channel.Buffer.Columns.Count & " columns")


            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "ReadNGTDFile error: " & ex.Message)
            Return False
        Finally
            ' Runs on every exit path, so decrypted text never stays on disk after this call.
            If System.IO.File.Exists(sTmpFile) Then System.IO.File.Delete(sTmpFile)
        End Try

    End Function

    ''' <summary>
    ''' Prompts for a product key, and on a valid one saves it and returns True; an empty or
    ''' cancelled entry returns False without counting as a bad key.
    ''' </summary>
    Friend Function RegisterNow() As Boolean
        Try
            Dim s As String = InputBox("Enter your Product key :" & vbCr & vbCr & "(Type REMOVE to remove the key.)", DisplayName & " registration")
            s = s.Trim()
            If Len(s) > 0 Then
                ' Passing True makes UserKeyTest store the accepted key in the base settings.
                If UserKeyTest(s, True) Then
                    MessageBox.Show("Thank you for your registration.", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.None)
                    Return True
                Else
                    BadKey()
                End If
            End If
            Return False

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "RegisterNow error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts each rejected key; the first four show a plain error, and the fifth and later ones
    ''' show a stronger message and set _KeyEnd.
    ''' </summary>
    Private Sub BadKey()
        'Inform the user that the key is a bad one
        'After four time, I asume that you are trying to "crack it", and you will have to "register yourself"
        Try
            _KeyCnt += 1
            If _KeyCnt < 5 Then
                MessageBox.Show("Bad key code !", DisplayName & " registration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Too many bad key codes !", DisplayName & " registration", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _KeyEnd = True
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "BadKey error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Level 5 and above get 255 columns and 10000 records; every lower level, including 0, gets 3
    ''' columns and 100 records.
    ''' </summary>
    Public Sub SetLicenseLimitation()
        If UserLevel > 4 Then
            LicenseLimitCols = 255
            LicenseLimitRecords = 10000
        Else
            LicenseLimitCols = 3
            LicenseLimitRecords = 100
        End If


        Select Case UserLevel
            Case 0
                'NO Software can be used: limitation
            Case 1
                'NGTrace Reception


            Case 2
                'Prolink light


            Case 3 To 9

            Case 10
                'billing, NO limitation
        End Select

    End Sub


    ''' <summary>
    ''' Checks a key of the form "NGTR-part-part-part-checksum", sets UserLevel from it and returns
    ''' whether it was accepted; the literal word REMOVE clears the key instead.
    ''' </summary>
    Friend Function UserKeyTest(ByVal NewCode As String, ByVal bWriteNewKey As Boolean) As Boolean

        Try

            'remove current key, reset the program at limited level
            If String.Compare(NewCode, "REMOVE", True) = 0 Then
                ' The word REMOVE is matched without regard to case, resets the program to level 0
                ' and is saved at once, whatever bWriteNewKey says.
                UserKey = ""
                UserLevel = 0
                newLogEvent(Now, EventSeverity.WARN, "Removing User Key!")
                frmControl.writeKeyToBaseSettings()
                Return True
            End If

            'split the key in 4 parts
            Dim sCodes() As String = Split(NewCode, "-")

            ' At least four parts are required here, and DecodeCheckSum reads a fifth, so an
            ' accepted key has at least five parts.
            If UBound(sCodes) < 3 Then
                ' 4 sub-code is needed
                Return False
            End If

            If String.Compare(sCodes(0), "NGTR", True) <> 0 Then
                Return False
            End If

            ' Checks run in a fixed order and the first failure stops, so DecodeLevel, the only
            ' one that changes UserLevel, runs only after the other three pass.
            If Not DecodeCheckSum(sCodes) Then
                Return False
            End If

            If Not DecodeUserName(sCodes(1)) Then
                Return False
            End If

            If Not DecodeEndApp(sCodes(2)) Then
                Return False
            End If

            If Not DecodeLevel(sCodes(3)) Then
                Return False
            End If

            'store the user's key
            UserKey = NewCode

            'if we are successful, accept the new key
            'and save it in the ini.file

            If bWriteNewKey Then
                ' Persisting is optional so a stored key can be checked again without rewriting
                ' it.
                frmControl.writeKeyToBaseSettings()
            End If

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "UserKeyTest error: " & ex.Message)

            Return False
        Finally
            ' Runs on every outcome, so the limits always follow the current UserLevel, even after
            ' a rejected key.
            newLogEvent(Now, EventSeverity.INFO, "User level is: " & UserLevel)
            SetLicenseLimitation()

        End Try

    End Function

    'returns True if checksum is correct
    Private Function DecodeCheckSum(ByVal sCode() As String) As Boolean
        ' Decodes the first four parts from base 36, XORs them and requires the fifth part to
        ' equal that value in 4 base-36 digits, compared without regard to case.
        Try

            'convert the code to a long
            Dim iCode1 As Long = ConvertBase36(sCode(0), 36, 10, 0)
            Dim iCode2 As Long = ConvertBase36(sCode(1), 36, 10, 0)
            Dim iCode3 As Long = ConvertBase36(sCode(2), 36, 10, 0)
            Dim iCode4 As Long = ConvertBase36(sCode(3), 36, 10, 0)

            Dim Checksum As Long = iCode1 Xor iCode2 Xor iCode3 Xor iCode4

            'Generate the Base36 code for check sum
            Dim chk As String = ConvertBase36(Str(Checksum), 10, 36, 4)

            ' Str puts a leading space before a positive number; ConvertBase36 trims it before
            ' reading the digits.
            If String.Compare(sCode(4), chk, True) = 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "DecodeCheckSum error: " & ex.Message)
            Return False

        End Try

    End Function

    ' Check Programer number is correct
    Private Function DecodeUserName(ByVal sCode As String) As Boolean
        ' Returns True only when IsPG5AddOn is set and sCode equals a 4-digit base-36 code built
        ' from PG5User's length, XOR and sum of its character codes.
        Try
            If IsPG5AddOn Then
                Dim ByteXor, ByteAdd, i, n As Integer
                Dim lPgmCode As Integer, strPgmCode As String
                Dim LenPG5User As Integer

                LenPG5User = PG5User.Length
                If LenPG5User = 0 Then Return False

                ByteXor = 0 : ByteAdd = 0 : lPgmCode = 0
                ' For "AB" the XOR of 65 and 66 is 3 and the sum is 131, so the code is 2*65536 +
                ' 3*256 + 131 = 131971, which is "2TTV" in base 36.
                For i = 1 To LenPG5User
                    ByteXor = ByteXor Xor Asc(Mid$(PG5User, i, 1))
                    ByteAdd = ByteAdd + Asc(Mid$(PG5User, i, 1))
                    If ByteAdd > 255 Then ByteAdd = ByteAdd Mod 255
                Next i
                If ByteXor > 255 Then ByteXor = ByteXor Mod 255

                ' Legth PG5User
                If LenPG5User > 24 Then LenPG5User = LenPG5User Mod 24
                ' Add Length
                lPgmCode = LenPG5User * 65536
                ' Add ByteXor
                lPgmCode = lPgmCode + (ByteXor * 256)
                'Add ByteADD
                lPgmCode = lPgmCode + ByteAdd

                ' Convert to Base 36 String with firt byte of PG5User
                strPgmCode = ConvertBase36(CStr(lPgmCode), 10, 36, 4)
                'Compare with recalculated Code
                If StrComp(sCode, strPgmCode) = 0 Then
                    Return True
                End If

            End If

            ' Without the add-on flag, every key fails this check.
            Return False

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "UserKeyTest error: " & ex.Message)
            Return False

        End Try
    End Function

    '' Check You are using a key with good program
    Private Function DecodeEndApp(ByVal sCode As String) As Boolean
        ' Compares a value from the first four characters of PG5User with the key's third part
        ' divided by 100000.
        Try
            'get the software name AXXX as the first char of End Software
            Dim lEndSoft As Long
            ' Upper-casing first makes letters match the base-36 digit table; Mod 16 keeps the
            ' result between 0 and 15.
            lEndSoft = ConvertBase36(Left$(UCase$(PG5User), 4), 36, 10, 0) Mod 16
            Dim lCode As Long
            ' Dividing gives a Double that is rounded, not truncated, when stored in a Long, so
            ' 730000 gives 7.
            lCode = ConvertBase36(sCode, 36, 10, 0) / 100000
            If lEndSoft = lCode Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "DecodeEndApp error: " & ex.Message)
            Return False
        End Try
    End Function

    '' Check User Service is correctly defined
    Private Function DecodeLevel(ByVal sCode As String) As Boolean
        ' Sets UserLevel from the key's fourth part divided by 100, rounded; it returns False only
        ' when that conversion throws.
        Try
            Dim lTemp As Long
            lTemp = ConvertBase36(sCode, 36, 10, 0)
            ' For example "RS" is 27*36 + 28 = 1000 in base 36, which gives level 10.
            UserLevel = lTemp / 100

            'user level is defined by the value of lcode in the last versions

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "DecodeLevel error: " & ex.Message)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts a number written in one base to a string in another, reading and writing digits
    ''' through the same table, and returns "" on an exception.
    ''' </summary>
    Private Function ConvertBase36(ByVal sValue As String, _
                                  ByVal BaseOfValue As Integer, _
                                  ByVal TargBase As Integer, _
                         Optional ByVal ResLenght As Integer = 0) As String
        'Return a String wich represent BaseTarg of sValue number included in base BaseOfValue
        'Optional is the length of the retun value, needed by a fixed Key length

        Try
            Dim Num, Mult, Base36 As String
            Dim Base, i, BaseTarg As Integer
            ' A digit's value is its position in this table, so "1" is 1 and "Z" is 35; "0" and
            ' any character not in the table give InStr 0 and count as zero.
            Base36 = "123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            sValue = Trim$(sValue)
            Base = BaseOfValue
            BaseTarg = TargBase
            i = Len(sValue)
            Dim myval As Object = 0, Start, PuisExp
            For i = 1 To i
                ' Sums each digit times Base raised to its place, so "RS" in base 36 gives 27*36 +
                ' 28 = 1000.
                myval = myval + Base ^ (Len(sValue) - i) * InStr(Base36, Mid$(sValue, i, 1))
            Next i

            Start = 0
            ConvertBase36 = ""
            If myval Then
                ' Starts at power 46, far above any key value, and writes one digit per power;
                ' Start drops leading zeros so that only inner zeros are kept.
                For i = 46 To 0 Step -1
                    PuisExp = Int(myval / BaseTarg ^ i)
                    If PuisExp Then      ' If PuisExp >0 then
                        myval = myval - PuisExp * BaseTarg ^ i
                        ConvertBase36 = ConvertBase36 & Mid$(Base36, PuisExp, 1)
                        Start = 1
                    Else
                        ' Appending the number 0 adds the character "0" through string
                        ' concatenation.
                        If Start Then ConvertBase36 = ConvertBase36 & 0
                    End If
                Next i
            Else
                ' A zero value gives the single digit "0" instead of an empty string.
                ConvertBase36 = 0
            End If
            ' Provide ConvertBase36 a String of fixed length
            If ResLenght > 0 Then
                ' Pads to the fixed width and keeps only the rightmost digits, so 1000 to base 36
                ' with width 4 gives "00RS", and a longer result loses its leading digits.
                If Len(ConvertBase36) < ResLenght Then
                    ConvertBase36 = ConvertBase36.PadLeft(ResLenght, "0"c)
                End If
                ConvertBase36 = Right$(ConvertBase36, ResLenght)
            End If

            Return ConvertBase36



        Catch
            Return ""
        End Try

    End Function


#End Region


End Class
