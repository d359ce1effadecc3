' Holds one named field of a record and turns a raw integer into display text according to its
' DisplayFormat. SetValue stores the integer and formats it, asking the DataBuffer and the column
' config for dates, text lists and PG5 symbols. For the ASCII and Bytes formats it calls
' AppendValue, which adds to Value on each call instead of replacing it, so the integers of one
' value must arrive in order on the same instance. UsedIndexLength and AddedIndexBytes carry that
' progress between calls. Both methods return False instead of throwing when an exception occurs.
Option Explicit On
Imports System
Imports System.Text
Public Class RecordItem

    Public Property Name() As String
    Public Property Format() As DisplayFormat
    Public Property IntVal() As Integer
    Public Property Value() As String
    Public Property UsedIndexLength() As Integer
    Public Property AddedIndexBytes() As Integer

    ''' <summary>
    ''' True for the formats whose Value SetValue writes as a plain decimal number or a scaled
    ''' decimal number from IntVal.
    ''' </summary>
    Public ReadOnly Property IsInteger() As Boolean
        Get
            If Format = DisplayFormat.Milliseconds Or Format = DisplayFormat.Dec_0 Or _
                Format = DisplayFormat.Dec_1 Or Format = DisplayFormat.Dec_2 Or _
                Format = DisplayFormat.Dec_3 Or Format = DisplayFormat.Dec_s0 Or _
                Format = DisplayFormat.Dec_s1 Or Format = DisplayFormat.Dec_s2 Or _
                Format = DisplayFormat.Dec_s3 Or Format = DisplayFormat.PG5SymAddr Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub New(ByVal sName As String, ByVal dispFormat As DisplayFormat)
        Me.Name = sName
        Me.Format = dispFormat
        Me.IntVal = 0
        Me.Value = ""
        ' -1 means no length is known yet; AppendValue treats any negative value as "still
        ' collecting".
        Me.UsedIndexLength = -1
        Me.AddedIndexBytes = 0
    End Sub
    ''' <summary>
    ''' Appends text for the multi-integer formats. ASCII formats read characters MSB first until a
    ''' zero byte; Bytes formats read a byte count first, then hex pairs. Returns False for any
    ''' other format.
    ''' </summary>
    Friend Function AppendValue(ByVal iVal As Integer) As Boolean
        Try
            If Format = DisplayFormat.ASCII0 Or Format = DisplayFormat.ASCII1 Or Format = DisplayFormat.ASCII2 Or Format = DisplayFormat.ASCII3 Then
                Dim b0 As Integer = iVal And &HFF 'LSB (&H000000FF)
                Dim b1 As Integer = (iVal And &HFF00) >> 8
                Dim b2 As Integer = (iVal And &HFF0000) >> 16
                ' Shifting before masking keeps b3 in 0 to 255 even for negative iVal, because >>
                ' on Integer copies the sign bit.
                Dim b3 As Integer = (iVal >> 24) And &HFF  'MSB
                For iEl As Integer = 0 To 3
                    ' A zero byte sets UsedIndexLength, which ends collection for this call and
                    ' all later calls. Example: &H41420000 appends two characters. At iEl 2,
                    ' UsedIndexLength becomes 2 and AddedIndexBytes becomes 3, and nothing more is
                    ' ever added.
                    If UsedIndexLength < 0 Then
                        Select Case iEl
                            Case 0   'MSB else nothing (IN CASE OF)
                                If b3 = 0 Then 'end condition
                                    UsedIndexLength = AddedIndexBytes
                                Else
                                    ' A non-zero count here means an earlier integer was already
                                    ' processed, so each later group of four characters is set off
                                    ' by a space.
                                    If AddedIndexBytes = 0 Then
                                        Value = Value & modDeclarations.intToASCII(b3)
                                    Else
                                        Value = Value & " " & modDeclarations.intToASCII(b3)
                                    End If
                                End If
                            Case 1
                                If b2 = 0 Then 'end condition
                                    UsedIndexLength = AddedIndexBytes
                                Else
                                    Value = Value & modDeclarations.intToASCII(b2)
                                End If
                            Case 2
                                If b1 = 0 Then 'end condition
                                    UsedIndexLength = AddedIndexBytes
                                Else
                                    Value = Value & modDeclarations.intToASCII(b1)
                                End If
                            Case 3   'LSB
                                If b0 = 0 Then 'end condition
                                    UsedIndexLength = AddedIndexBytes
                                Else
                                    Value = Value & modDeclarations.intToASCII(b0)
                                End If
                        End Select
                        AddedIndexBytes = AddedIndexBytes + 1
                    End If
                Next iEl 'array index
                Return True
            ElseIf Format = DisplayFormat.Bytes0 Or Format = DisplayFormat.Bytes1 Or Format = DisplayFormat.Bytes2 Or Format = DisplayFormat.Bytes3 Then
                ' The first integer is the byte count, not data. Example: count 6, then &H01020304
                ' and &H05060708, gives "01 02 03 04 05 06". A negative count keeps
                ' UsedIndexLength negative, so the next integer is taken as a count again. A count
                ' of 0 adds nothing.
                If UsedIndexLength < 0 Then  'start condition
                    UsedIndexLength = iVal
                Else
                    Dim s As String
                    Dim sB0, sB1, sB2, sB3 As String
                    Dim i As Integer
                    ' Convert.ToString with base 16 gives a negative Integer as its eight-digit
                    ' two's complement, so s always has eight characters and sB0 is the most
                    ' significant byte.
                    s = System.Convert.ToString(iVal, 16).PadLeft(8, "0"c).ToUpper
                    sB0 = s.Substring(0, 2)
                    sB1 = s.Substring(2, 2)
                    sB2 = s.Substring(4, 2)
                    sB3 = s.Substring(6, 2)
                    For i = 0 To 3
                        If AddedIndexBytes < UsedIndexLength Then
                            Select Case i
                                Case 0   'MSB else nothing (IN CASE OF)
                                    If AddedIndexBytes = 0 Then
                                        Value = Value & sB0
                                    Else
                                        Value = Value & " " & sB0
                                    End If
                                Case 1
                                    Value = Value & " " & sB1
                                Case 2
                                    Value = Value & " " & sB2
                                Case 3   'LSB
                                    Value = Value & " " & sB3
                            End Select
                            AddedIndexBytes = AddedIndexBytes + 1
                        End If
                    Next i
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Stores iVal in IntVal before formatting. If a lookup throws, False is returned and Value
    ''' keeps its previous text.
    ''' </summary>
    Friend Function SetValue(ByVal iVal As Integer _
                             , ByRef cnf As BufferColumnConfig _
                             , ByRef buf As DataBuffer) As Boolean
        Try
            Me.IntVal = iVal
            Select Me.Format
                Case DisplayFormat.Time
                    ' The buffer turns the integer into a date and time, with the year of
                    ' StartTime passed alongside it.
                    Me.Value = buf.getDateTime(buf.StartTime.Year, iVal).ToString("dd.MM.yyyy HH:mm:ss")
                Case DisplayFormat.Milliseconds
                    ' The Integer is stored as its decimal text through Visual Basic's implicit
                    ' conversion.
                    Me.Value = Me.IntVal
                Case DisplayFormat.Hexa
                    Me.Value = getHexRepresentation(Me.IntVal)
                Case DisplayFormat.Binary
                    Me.Value = System.Convert.ToString(Me.IntVal, 2).ToUpper
                Case DisplayFormat.TextList
                    If buf.IsPublicEventBuffer Then
                        ' Public event buffers are looked up with the column index plus 2.
                        Me.Value = buf.getPublicText(Me.IntVal, cnf.Index + 2, buf.PublicAppID)
                    Else
                        Me.Value = buf.getText(Me.IntVal, cnf.DisplayTextList)
                    End If

                Case DisplayFormat.IPAddress
                    Me.Value = getIPAddress(Me.IntVal)
                Case DisplayFormat.KNXAddress
                    Me.Value = getKNXAddress(Me.IntVal)
                Case DisplayFormat.Dec_0, DisplayFormat.Dec_s0      'display decimal with 0 decimal
                    Me.Value = Me.IntVal
                Case DisplayFormat.Dec_1, DisplayFormat.Dec_s1
                    ' Integer / gives a Double. Example: 1234 becomes "123.4", with the decimal
                    ' separator of the current culture.
                    Me.Value = (Me.IntVal / 10).ToString("F1")
                Case DisplayFormat.Dec_2, DisplayFormat.Dec_s2
                    Me.Value = (Me.IntVal / 100).ToString("F2")
                Case DisplayFormat.Dec_3, DisplayFormat.Dec_s3
                    Me.Value = (Me.IntVal / 1000).ToString("F3")
                Case DisplayFormat.PG5SymMedia
                    ' Bits 16 to 23 are kept and IntVal is overwritten, so it no longer holds the
                    ' raw input. Example: &H00050010 gives 5, which is then looked up in the text
                    ' list.
                    Dim i1 As Integer = Me.IntVal And &HFF0000
                    i1 = i1 >> 16
                    Me.IntVal = i1
                    Me.Value = buf.getText(Me.IntVal, cnf.DisplayTextList)
                Case DisplayFormat.PG5SymAddr
                    ' Only the low 16 bits are kept, and they replace IntVal.
                    Me.IntVal = Me.IntVal And &HFFFF
                    Me.Value = Me.IntVal
                Case DisplayFormat.StateList
                    Dim s As String
                    If buf.IsBinaryEventBuffer Then
                        ' For binary event buffers only the sign bit counts: negative gives "1",
                        ' anything else gives "0".
                        If Me.IntVal < 0 Then s = "1" Else s = "0"
                    Else
                        If buf.IsPublicEventBuffer Then
                            s = buf.getPublicText(Me.IntVal, cnf.Index + 2, buf.PublicAppID)
                        Else
                            s = buf.getText(Me.IntVal, cnf.DisplayTextList)
                        End If
                    End If
                    Me.Value = s
                Case DisplayFormat.StateListLimited
                    Dim s As String
                    If buf.IsBinaryEventBuffer Then
                        If Me.IntVal < 0 Then s = "1" Else s = "0"
                    Else
                        If buf.IsPublicEventBuffer Then
                            s = buf.getPublicText(Me.IntVal, cnf.Index + 2, buf.PublicAppID)
                        Else
                            ' Same lookup as StateList, but the configured minimum and maximum are
                            ' passed along with the list.
                            s = buf.getTextLimited(Me.IntVal, cnf.DisplayTextList, cnf.DisplayTextListMin, cnf.DisplayTextListMax)
                        End If
                    End If
                    Me.Value = s
                Case DisplayFormat.PG5SymName
                    Dim dwMedia, wOff As Integer
                    ' Splits the integer into media (bits 16 to 23) and offset (low 16 bits).
                    ' Example: &H00030100 gives media 3 and offset 256.
                    dwMedia = Me.IntVal And &HFF0000
                    dwMedia = dwMedia >> 16
                    wOff = Me.IntVal And &HFFFF
                    Me.Value = buf.getPG5BVSymbolName(dwMedia, wOff)
                Case DisplayFormat.PG5SymComment
                    Dim dwMedia, wOff As Integer
                    dwMedia = Me.IntVal And &HFF0000
                    dwMedia = dwMedia >> 16
                    wOff = Me.IntVal And &HFFFF
                    Me.Value = buf.getPG5BVSymbolComment(dwMedia, wOff)
                Case DisplayFormat.ASCII0, DisplayFormat.ASCII1, DisplayFormat.ASCII2, DisplayFormat.ASCII3
                    ' Value grows across calls instead of being replaced. The Boolean from
                    ' AppendValue is not used, so SetValue still returns True.
                    AppendValue(iVal)
                Case DisplayFormat.Bytes0, DisplayFormat.Bytes1, DisplayFormat.Bytes2, DisplayFormat.Bytes3
                    AppendValue(iVal)
            End Select
            ' DisplayFormat.ASCII has no case, so for it only IntVal changes.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
