''' <summary>
''' Holds the counters, pointers and settings of one trace database, mostly integer properties with
''' zero defaults. StringIndex packs four byte-sized string lengths, which the four StringLenght
''' properties unpack, and EffRecordLength widens RecordLength by those lengths through
''' getEffRecordLen.
''' </summary>
Public Class NGTraceDB
    Property Address As Integer = -1
    Property TraceVersion As String = ""
    Property ApplicationKey As String = ""
    Property ApplicationVersion As Integer = 0
    Property Version As Integer = 0
    Property TotalLength As Integer = 0
    Property TotalLengthInRecords As Integer = 0
    Property TotalRecords As Integer = 0
    Property HeaderLength As Integer = 0
    Property HeaderCount As Integer = 0
    Property HeaderPos As Integer = 0
    Property RecordIndex As Integer = 0
    Property RecordPointer As Integer = 0
    Property StringIndex As Integer = 0
    ''' <summary>
    ''' Low byte of StringIndex; for example, StringIndex &amp;H0C08 gives 8 here and 12 from
    ''' StringLenght1.
    ''' </summary>
    ReadOnly Property StringLenght0 As Integer
        Get
            Return StringIndex And &HFF
        End Get
    End Property
    ReadOnly Property StringLenght1 As Integer
        Get
            Return (StringIndex And &HFF00) >> 8
        End Get
    End Property
    ReadOnly Property StringLenght2 As Integer
        Get
            Return (StringIndex And &HFF0000) >> 16
        End Get
    End Property
    ReadOnly Property StringLenght3 As Integer
        Get
            ' Shifts before masking, so a negative StringIndex, whose arithmetic shift carries
            ' sign bits, still yields 0 to 255.
            Return (StringIndex >> 24) And &HFF
        End Get
    End Property
    Property LastRecordPointer As Integer = 0
    Property LastTotalRecords As Integer = 0
    Property hasTimeOffset As Integer = 0

    Property RecordLength As Integer = 0
    ReadOnly Property EffRecordLength As Integer
        Get
            Return getEffRecordLen()
        End Get
    End Property
    Property DBCount As Integer = 0
    Property DescriptionTextAddress As Integer = -1

    ''' <summary>
    ''' Both timestamps start at the same fixed default, each paired with its own record pointer.
    ''' </summary>
    Property TimeStampMS1 As New DateTime(2000, 1, 1)
    Property TimeStampMS1_RecPtr As Integer = 0
    Property TimeStampMS2 As New DateTime(2000, 1, 1)
    Property TimeStampMS2_RecPtr As Integer = 0

    Property MaxValueX As Integer = 0
    Property MaxValueY1 As Integer = 0
    Property MaxValueY2 As Integer = 0

    Property Reserve1 As Integer = 0
    Property Reserve2 As Integer = 0

    Private Function getEffRecordLen() As Integer
        Try
            Dim len = RecordLength
            ' Each nonzero length adds length \ 4 - 1; with RecordLength 10 and lengths 8 and 12,
            ' the result is 10 + 1 + 2 = 13.
            If StringLenght0 > 0 Then len += StringLenght0 \ 4 - 1
            If StringLenght1 > 0 Then len += StringLenght1 \ 4 - 1
            If StringLenght2 > 0 Then len += StringLenght2 \ 4 - 1
            If StringLenght3 > 0 Then len += StringLenght3 \ 4 - 1
            Return len
        Catch ex As Exception
            Return RecordLength
        End Try
    End Function
End Class
