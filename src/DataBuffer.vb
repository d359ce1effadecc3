''' <summary>
''' Container for data received from the controller
''' - max. 255 values possible
''' - max. 100.000 data rows possible
''' </summary>
Public Class DataBuffer
    ''' <summary>
    ''' _DataTable holds display values, and _DataTableRaw holds the integers as sent by the
    ''' controller, one row each per record.
    ''' </summary>
    Private _DataTable As DataTable
    Private _DataTableRaw As DataTable
    ''' <summary>
    ''' BufferFull: 100.000 data records
    ''' </summary>
    Private Const BufferMaxRows As Integer = 100000
    ''' <summary>
    ''' Max duration, Y1 and Y2 values
    ''' </summary>
    Private _DurationInMS As Decimal
    ''' <summary>
    ''' These start at 0, so every axis range includes 0 unless set through the properties.
    ''' </summary>
    Private _minY1Val As Decimal
    Private _maxY1Val As Decimal
    Private _minY2Val As Decimal
    Private _maxY2Val As Decimal
    ''' <summary>
    ''' Optional configuration: name of column showing X values
    ''' </summary>
    Private _XColName As String
    ''' <summary>
    ''' Configuration which is valid for this buffer
    ''' </summary>
    Private _ColConfigList As List(Of BufferColumnConfig)
    Private _IsPEB As Boolean
    Private _PublicAppID As Integer
    Private _IsBEvent As Boolean
    Private _StringIndex As Integer
    ''' <summary>
    ''' parameter defining format of the Time Offset column in the data grid
    ''' </summary>
    Private _OffsetTimeFormat As OffsetTimeFormat

    Private _ImgSupport As Boolean
    Private _ImgXColName As String
    Private _ImgYColName As String
    Private _ImgColorColName As String

    ''' <summary>
    ''' Symbol list for PG5
    ''' </summary>
    Private _PG5Symbols As SymbolContainer

    ''' <summary>
    ''' Initialize new buffer with the defined number of values
    ''' </summary>
    ''' <param name="ValNbr">Number of values per data record (1 to 255)</param>
    Private Sub New(ByVal ValNbr As Integer)
        'initialize value nbr (1..255)
        If ValNbr > 0 And ValNbr < 255 Then
            ' Values 1 to 254 are kept. 0, negative numbers and 255 or more all become 255.
            _ValueNbr = ValNbr
        Else
            _ValueNbr = 255
        End If

        ' message needs to be provided by started public event buffer
        _StartReason = ""

        'Initialize a empty datatable
        Dim i As Integer
        ' Both tables share one layout: 0 PC timestamp, 1 offset, 2 formatted offset, values from
        ' index 3. Rows are always added in pairs, and index 3 is the first value column in every
        ' method.
        _DataTable = New DataTable
        'first add the general time columns. Allow to identify the data row
        _DataTable.Columns.Add("PC-TimeStamp", GetType(DateTime))  'pooled data collection time + forced correction
        _DataTable.Columns.Add("TimeOffset", GetType(Integer))     'time from designated start on. Milliseconds
        _DataTable.Columns.Add("TimeOffsetFormatted", GetType(String))     'time from designated start on. Milliseconds
        'then add the values
        For i = 0 To ValueNbr - 1
            _DataTable.Columns.Add("Value_" & i, GetType(Integer))
        Next

        'default
        _OffsetTimeFormat = OffsetTimeFormat.Milliseconds

        'The same for the datatable with raw data
        _DataTableRaw = New DataTable
        'first add the general time columns. Allow to identify the data row
        _DataTableRaw.Columns.Add("PC-TimeStamp", GetType(DateTime))  'pooled data collection time + forced correction
        _DataTableRaw.Columns.Add("TimeOffset", GetType(Integer))     'time from designated start on. Milliseconds
        _DataTableRaw.Columns.Add("TimeOffsetFormatted", GetType(String))     'time from designated start on. Milliseconds
        'then add the values
        For i = 0 To ValueNbr - 1
            _DataTableRaw.Columns.Add("Value_" & i, GetType(Integer))
        Next

        'initialize X values column name variable (default, valid without default configuration)
        _XColName = "TimeOffset"

        'initialize columns config collection
        _ColConfigList = New List(Of BufferColumnConfig)

        'initialize symbol container 
        _PG5Symbols = New SymbolContainer
        'No string index by default
        _StringIndex = 0

        _ImgSupport = False
        _ImgXColName = ""
        _ImgYColName = ""
        _ImgColorColName = ""
    End Sub

    ''' <summary>
    ''' StartTime is the base for each row timestamp and for negative offsets; it can be replaced
    ''' with SetStartTime.
    ''' </summary>
    Public Sub New(ByVal ValNbr As Integer, ByVal Start As DateTime, ByVal StartReason As String)
        Me.New(ValNbr)

        _StartTime = Start
        _StartReason = StartReason
    End Sub

    ''' <summary>
    ''' Rows already added keep their timestamps; only later records use the new start.
    ''' </summary>
    Public Sub SetStartTime(ByVal Start As DateTime)
        _StartTime = Start
    End Sub


    Public Property Name As String
    Public ReadOnly Property ValueNbr As Integer
    ''' <summary>
    ''' True only once Rows.Count exceeds BufferMaxRows. The check in the Add methods therefore lets
    ''' row 100001 in and stops the next one. AddRecordString and AddRecordIntString don't check it.
    ''' </summary>
    Public ReadOnly Property BufferFull As Boolean
        Get
            If _DataTable.Rows.Count > BufferMaxRows Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property StartTime As DateTime
    Public ReadOnly Property StartReason As String

    ''' <summary>
    ''' Specific indicating a public event buffer configuration issue
    ''' </summary>
    Friend ReadOnly Property IsPublicEventBuffer As Boolean
        Get
            Return _IsPEB
        End Get
    End Property

    ''' <summary>
    ''' AppID ( = value 1)
    ''' </summary>
    Friend ReadOnly Property PublicAppID As Integer
        Get
            Return _PublicAppID
        End Get
    End Property

    ''' <summary>
    ''' Specific buffer for binary event configuration issue
    ''' </summary>
    Friend ReadOnly Property IsBinaryEventBuffer As Boolean
        Get
            Return _IsBEvent
        End Get
    End Property

    Public ReadOnly Property Table As DataTable
        Get
            Return _DataTable
        End Get
    End Property

    Public ReadOnly Property TableRaw As DataTable
        Get
            Return _DataTableRaw
        End Get
    End Property

    ''' <summary>
    ''' Duration of the data collection in milliseconds
    ''' </summary>
    Public ReadOnly Property TimeMS As Decimal
        Get
            Return _DurationInMS
        End Get
    End Property

    Public Property Y1Minimum As Decimal
        Get
            Return _minY1Val
        End Get
        Set(ByVal value As Decimal)
            _minY1Val = value
        End Set
    End Property
    Public Property Y1Maximum As Decimal
        Get
            Return _maxY1Val
        End Get
        Set(ByVal value As Decimal)
            _maxY1Val = value
        End Set
    End Property

    Public Property Y2Minimum As Decimal
        Get
            Return _minY2Val
        End Get
        Set(ByVal value As Decimal)
            _minY2Val = value
        End Set
    End Property
    Public Property Y2Maximum As Decimal
        Get
            Return _maxY2Val
        End Get
        Set(ByVal value As Decimal)
            _maxY2Val = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing when the table is empty.
    ''' </summary>
    Public ReadOnly Property LastRow As DataRow
        Get
            Dim dataRows As IEnumerable(Of DataRow) = _DataTable.Rows.Cast(Of DataRow)
            Return dataRows.LastOrDefault
        End Get
    End Property

    Public ReadOnly Property Rows As Integer
        Get
            Return _DataTable.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Configuration: column name used for X value
    ''' Default: no config -> TimeOffset column (first column)
    ''' </summary>
    Public ReadOnly Property XValueColumn As String
        Get
            Return _XColName
        End Get
    End Property

    'Camera image support
    Public ReadOnly Property ImageSupport As Boolean
        Get
            Return _ImgSupport
        End Get
    End Property
    Public ReadOnly Property ImgXColumn As String
        Get
            Return _ImgXColName
        End Get
    End Property
    Public ReadOnly Property ImgYColumn As String
        Get
            Return _ImgYColName
        End Get
    End Property
    Public ReadOnly Property ImgColorColumn As String
        Get
            Return _ImgColorColName
        End Get
    End Property

    ''' <summary>
    ''' Length for indexed string nbr. 0. Provided by controller per buffer
    ''' </summary>
    Friend ReadOnly Property StringLen0 As Integer
        Get
            ' _StringIndex packs four byte lengths, e.g. &H00100804 gives lengths 4, 8 and 16 for
            ' strings 0 to 2 and 0 for string 3.
            Return _StringIndex And &HFF
        End Get
    End Property
    ''' <summary>
    ''' Length for indexed string nbr. 1. Provided by controller per buffer
    ''' </summary>
    Friend ReadOnly Property StringLen1 As Integer
        Get
            Return (_StringIndex And &HFF00) >> 8
        End Get
    End Property
    ''' <summary>
    ''' Length for indexed string nbr. 2. Provided by controller per buffer
    ''' </summary>
    Friend ReadOnly Property StringLen2 As Integer
        Get
            Return (_StringIndex And &HFF0000) >> 16
        End Get
    End Property
    ''' <summary>
    ''' Length for indexed string nbr. 3. Provided by controller per buffer
    ''' </summary>
    Friend ReadOnly Property StringLen3 As Integer
        Get
            Return (_StringIndex >> 24) And &HFF
        End Get
    End Property

    Friend Sub SetConfig(ByRef Config As NGTraceConfig)
        Try
            'Fill in PG5Symbol object from the config file
            _PG5Symbols = Config.PG5Symbols

            'Fill in buffer configuration
            _ColConfigList = Config.Buffer.Columns

            'move to public event buffer ?
            If Config.Buffer.Type = BufferTypes.Public Then
                _IsPEB = True
            Else
                _IsPEB = False
            End If

            'move to binary event buffer ?
            _IsBEvent = False
            'Add fields defined in configuration
            Dim valueCol As Integer = 3
            Dim valueNbr As Integer = 1
            _OffsetTimeFormat = Config.ViewSettings.DataGridTimeOffsetFormat

            _StringIndex = Config.DataBlock.StringIndex

            'Name buffer columns using their config values
            For Each col As BufferColumnConfig In _ColConfigList
                ' DataTable column names must be unique, and renaming onto an existing name
                ' throws. A clashing config name therefore gets a "(n)" suffix. One counter serves
                ' all clashes, so a second "Temp" becomes "Temp(1)" and a later clashing "Level"
                ' becomes "Level(2)". The check covers only the display table, including its time
                ' and "Value_k" columns.
                If _DataTable.Columns.Contains(col.Name) Then
                    col.Name = col.Name & "(" & valueNbr & ")"
                    valueNbr = valueNbr + 1
                End If

                'Set column name in datatable
                _DataTable.Columns(valueCol).Caption = col.Name
                _DataTable.Columns(valueCol).ColumnName = col.Name
                _DataTableRaw.Columns(valueCol).Caption = col.Name
                _DataTableRaw.Columns(valueCol).ColumnName = col.Name

                'Flag binary event buffers
                If col.DisplayFormat = DisplayFormat.PG5SymAddr Then
                    _IsBEvent = True
                End If

                Dim C As DisplayFormat = col.DisplayFormat
                Select Case C
                    Case DisplayFormat.Time
                        ' Both branches give the display column the String type, so any formatted
                        ' text fits. ADO.NET refuses to change a DataType once the column holds
                        ' data, so SetConfig has to run before the first row is added. The raw
                        ' table keeps its Integer columns.
                        _DataTable.Columns(valueCol).DataType = Type.GetType("System.String")
                    Case Else
                        _DataTable.Columns(valueCol).DataType = Type.GetType("System.String")
                End Select

                ' If several columns are on the X axis, the last one wins.
                If col.GraphAxis = GraphAxises.X Then
                    _XColName = col.Name
                End If

                Select Case col.ImageRole
                    Case ImageRoles.X
                        _ImgXColName = col.Name

                    Case ImageRoles.Y
                        _ImgYColName = col.Name

                    Case ImageRoles.HSV
                        _ImgColorColName = col.Name
                End Select

                ' Image support is switched on once X, Y and color roles all have a column, and it
                ' is never switched back off.
                If _ImgXColName.Length > 0 And _ImgYColName.Length And _ImgColorColName.Length > 0 Then
                    _ImgSupport = True
                End If

                valueCol = valueCol + 1
            Next

        Catch ex As Exception
            ' On failure the configuration stays applied up to the failing column, and later
            ' columns keep their "Value_k" names.
            newLogEvent(Now, EventSeverity.ERRO, "SetConfig error: " & ex.Message)
        End Try
    End Sub


    Friend Function getStringLen(ByVal iIndexNr As Integer) As Integer
        Dim functionReturnValue As Integer = 0

        Try
            ' Indexes outside 0 to 3 give length 0.
            Select Case iIndexNr
                Case 0
                    functionReturnValue = StringLen0
                Case 1
                    functionReturnValue = StringLen1
                Case 2
                    functionReturnValue = StringLen2
                Case 3
                    functionReturnValue = StringLen3
                Case Else
                    functionReturnValue = 0
            End Select
        Catch ex As Exception
            functionReturnValue = 0
        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Add a new row in raw format (values provided as integers, value provided by the controller)
    ''' </summary>
    ''' <param name="timeOffsetMS">Time offset in ms related to the device startup</param>
    ''' <param name="values">Values provided by the controller and converted to integers</param>
    Friend Sub AddRecordRaw(ByVal timeOffsetMS As Long, ByVal values As List(Of Integer))

        Try
            If Not BufferFull Then
                Dim AddWithoutTime As Boolean = False
                Dim AddRecord As Boolean = True

                'Verify buffer state.
                'If TimeOffset < 0, this means that this is the first record
                'we then use current time in ms as timeOffset
                Dim lngTimeoffsetMS As Long

                If timeOffsetMS < 0 Then
                    ' A negative offset means "use the PC clock". TotalMilliseconds is a Double
                    ' and is rounded into the Long, e.g. start plus 2.5004 s gives 2500.
                    lngTimeoffsetMS = Now.Subtract(_StartTime).TotalMilliseconds
                Else
                    lngTimeoffsetMS = timeOffsetMS
                End If

                'Prepare datarow for datatable
                Dim W As DataRow = _DataTable.NewRow
                Dim WR As DataRow = _DataTableRaw.NewRow
                'we assume that all datarows are related to the same start time
                Dim timeOffsetFormatted As String
                ' All rows share one start time, so the formatted text depends only on the offset.
                Select Case _OffsetTimeFormat
                    Case OffsetTimeFormat.Milliseconds
                        timeOffsetFormatted = lngTimeoffsetMS
                    Case OffsetTimeFormat.Seconds
                        ' String.Format uses the current culture, so 2500 ms shows as "2.500" or
                        ' "2,500" depending on the decimal separator.
                        timeOffsetFormatted = String.Format("{0:0.000}", (lngTimeoffsetMS / 1000))
                    Case OffsetTimeFormat.HHMMSS
                        timeOffsetFormatted = getHHMMSS(lngTimeoffsetMS)
                    Case Else
                        timeOffsetFormatted = lngTimeoffsetMS
                End Select

                W.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
                ' TimeOffset is an Integer column, so an offset above Integer.MaxValue (about 24.8
                ' days in ms) fails on assignment and the row is dropped through the Catch.
                W.Item(1) = lngTimeoffsetMS
                W.Item(2) = timeOffsetFormatted
                WR.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
                WR.Item(1) = lngTimeoffsetMS
                WR.Item(2) = timeOffsetFormatted

                'Add values
                Dim valueCol As Integer = 3   'first value location in datarow
                ' The AppID is read from the second value before the loop. A public event record
                ' with fewer than two values throws and is dropped.
                If Me.IsPublicEventBuffer Then
                    _PublicAppID = values(1)
                End If

                Dim stringIndexObsCount As Integer = 0
                Dim curItem As New RecordItem("", DisplayFormat.Dec_0)
                Dim curCol As BufferColumnConfig = Nothing
                Dim iStringLen As Integer = 0
                For Each value As Integer In values
                    AddRecord = True
                    'Using string index
                    If stringIndexObsCount > 0 Then

                        curItem.AppendValue(value)
                        ' iStringLen \ 4 is the word count compared here, e.g. a length of 12
                        ' gives 3.
                        If (stringIndexObsCount < ((iStringLen \ 4) - 1)) Then
                            AddRecord = False
                        Else
                            stringIndexObsCount = 0
                        End If
                    Else
                        'set value fromvalue returned by controller
                        curCol = _ColConfigList(valueCol - 3)
                        curItem = New RecordItem(curCol.Name, curCol.DisplayFormat)
                        curItem.SetValue(value, curCol, Me)
                        'if this value requires a string index to be filled in, set adapted flag
                        If curCol.IsStringIndexed Then
                            AddRecord = False
                            iStringLen = getStringLen(curCol.StringIndexNumber)

                        End If
                    End If

                    'Detect variable starting indexing
                    If curCol.IsStringIndexed And Not AddRecord Then
                        stringIndexObsCount = stringIndexObsCount + 1
                    End If

                    'Update Y1 ans Y2 min max values
                    If curItem.IsInteger Then
                        If curCol.GraphAxis = GraphAxises.Y1 Then
                            If curItem.IntVal > _maxY1Val Then
                                _maxY1Val = curItem.IntVal
                            End If
                            If curItem.IntVal < _minY1Val Then
                                _minY1Val = curItem.IntVal
                            End If
                        ElseIf curCol.GraphAxis = GraphAxises.Y2 Then
                            If curItem.IntVal > _maxY2Val Then
                                _maxY2Val = curItem.IntVal
                            End If
                            If curItem.IntVal < _minY2Val Then
                                _minY2Val = curItem.IntVal
                            End If
                        ElseIf curCol.GraphAxis = GraphAxises.X Then
                            If curItem.IntVal > _DurationInMS Then
                                _DurationInMS = curItem.IntVal
                            End If
                            ' When a column is on the X axis, its largest value becomes the
                            ' duration, and the row time offset below is not used for it.
                            AddWithoutTime = True
                        End If
                    End If
                    ' valueCol moves only when a value is written. Continuation words of a
                    ' string-indexed column therefore go into curItem and don't take a column of
                    ' their own, and later values shift left by that many words.
                    If AddRecord Then
                        W.Item(valueCol) = curItem.Value
                        WR.Item(valueCol) = curItem.IntVal
                        valueCol = valueCol + 1
                    End If
                Next
                'do not add data if last added row time is higher
                If Not AddWithoutTime Then
                    ' _DurationInMS only grows. It is the largest offset or X value seen, not the
                    ' offset of the last row.
                    If lngTimeoffsetMS > _DurationInMS Then
                        _DurationInMS = lngTimeoffsetMS
                    End If
                End If

                _DataTable.Rows.Add(W)
                _DataTableRaw.Rows.Add(WR)

            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "AddRecordRaw error: " & ex.Message)
        End Try
    End Sub

    Friend Sub AddMessageRecord(ByVal timeOffsetMS As Long, ByVal iRows As Integer, sMessage As String)

        Try
            If Not BufferFull Then
                Dim AddWithoutTime As Boolean = False
                Dim i As Integer

                'Verify buffer state.
                'If TimeOffset < 0, this means that this is the first record
                'we then use current time in ms as timeOffset
                Dim lngTimeoffsetMS As Long

                If timeOffsetMS < 0 Then
                    lngTimeoffsetMS = Now.Subtract(_StartTime).TotalMilliseconds
                Else
                    lngTimeoffsetMS = timeOffsetMS
                End If

                'Prepare datarow for datatable
                Dim W As DataRow = _DataTable.NewRow
                Dim WR As DataRow = _DataTableRaw.NewRow
                'we assume that all datarows are related to the same start time
                Dim timeOffsetFormatted As String
                Select Case _OffsetTimeFormat
                    Case OffsetTimeFormat.Milliseconds
                        timeOffsetFormatted = lngTimeoffsetMS
                    Case OffsetTimeFormat.Seconds
                        timeOffsetFormatted = String.Format("{0:0.000}", (lngTimeoffsetMS / 1000))
                    Case OffsetTimeFormat.HHMMSS
                        timeOffsetFormatted = getHHMMSS(lngTimeoffsetMS)
                    Case Else
                        timeOffsetFormatted = lngTimeoffsetMS
                End Select

                W.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
                W.Item(1) = lngTimeoffsetMS
                W.Item(2) = timeOffsetFormatted
                WR.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
                WR.Item(1) = lngTimeoffsetMS
                WR.Item(2) = timeOffsetFormatted


                'Add values
                Dim valueCol As Integer = 3   'first value location in datarow
                Dim firstColumnFilled As Boolean = True
                ' The message goes into the first value column and "---" into the next iRows - 1
                ' columns. iRows = 0 adds a row with the time columns only. iRows above ValueNbr
                ' throws and drops the row. The display columns must be Strings (SetConfig),
                ' otherwise "---" can't be stored.
                For i = 0 To iRows - 1
                    If firstColumnFilled Then
                        W.Item(valueCol + i) = sMessage
                        firstColumnFilled = False
                    Else
                        W.Item(valueCol + i) = "---"
                    End If
                    ' Integer.MinValue in the raw table marks a message row, so code reading raw
                    ' values can tell it from a measurement.
                    WR.Item(valueCol + i) = Integer.MinValue
                Next
                'do not add data if last added row time is higher
                If Not AddWithoutTime Then
                    ' AddWithoutTime is never set in this method, so a message row always feeds
                    ' its offset to the duration.
                    If lngTimeoffsetMS > _DurationInMS Then
                        _DurationInMS = lngTimeoffsetMS
                    End If
                End If

                _DataTable.Rows.Add(W)
                _DataTableRaw.Rows.Add(WR)

            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "AddMessageRecord error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Return symbolic name defined for a PG5 Binary address (if any)
    ''' </summary>
    Friend Function getPG5BVSymbolName(ByVal iMedia As Integer, ByVal iAddr As Integer) As String
        Dim functionReturnValue As String

        Try
            functionReturnValue = _PG5Symbols.getBVSymbolName(iMedia, iAddr)
        Catch ex As Exception
            ' Any failure in the lookup shows as "???" rather than stopping the row.
            functionReturnValue = "???"
        End Try

        Return functionReturnValue
    End Function
    ''' <summary>
    ''' Return symbol defined comment for a PG5 Binary address (if any)
    ''' </summary>
    Friend Function getPG5BVSymbolComment(ByVal iMedia As Integer, ByVal iAddr As Integer) As String
        Dim functionReturnValue As String

        Try
            functionReturnValue = _PG5Symbols.getBVSymbolComment(iMedia, iAddr)
        Catch ex As Exception
            ' Any failure in the lookup shows as "---".
            functionReturnValue = "---"
        End Try

        Return functionReturnValue
    End Function

    Private Function getHHMMSS(ByRef lMS As Long)
        Try

            Dim lSeconds As Integer = lMS \ 1000

            Dim lSecs As Integer = lSeconds Mod 60
            lSeconds = lSeconds \ 60

            Dim lMins As Integer = lSeconds Mod 60

            ' Hours don't wrap at 24 and milliseconds are dropped, e.g. 3723456 gives "01:02:03"
            ' and 90000000 gives "25:00:00".
            Dim lHours As Integer = lSeconds \ 60
            Dim sText As String = lHours.ToString("D2") & ":" & _
                                  lMins.ToString("D2") & ":" & _
                                  lSecs.ToString("D2")
            Return sText
        Catch ex As Exception
            Return "??:??:??"
        End Try
    End Function

    ''' <summary>
    ''' Add a new row in a string format (values provided as strings, date, text...)
    ''' </summary>
    ''' <param name="timeOffsetMS">Time Offset in ms related to the controller startup or adjusted</param>
    ''' <param name="sValues">String values which need to be extracted and converted by the class</param>
    Friend Sub AddRecordString(ByVal timeOffsetMS As Long, ByVal sValues As List(Of String))

        Try

            'DataBuffer containing a string structure has already been qualified as not BufferFull
            'no need to test it here.

            Dim AddWithoutTime As Boolean = False

            'Verify buffer state.
            'If TimeOffset < 0, this means that this is the first record
            'we then use current time in ms as timeOffset
            Dim lngTimeoffsetMS As Long

            If timeOffsetMS < 0 Then
                lngTimeoffsetMS = Now.Subtract(_StartTime).TotalMilliseconds
            Else
                lngTimeoffsetMS = timeOffsetMS
            End If

            ' Too many values are rejected before any row is built, so nothing partial is added.
            ' Fewer values leave the remaining cells empty.
            If sValues.Count > ValueNbr Then
                newLogEvent(Now, EventSeverity.ERRO, "AddRecord error: too many values (" & sValues.Count & " > " & ValueNbr & ")")
                Exit Sub
            End If

            'Prepare datarow for datatable
            Dim W As DataRow = _DataTable.NewRow
            'we assume that all datarows are related to the same start time
            W.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
            W.Item(1) = lngTimeoffsetMS
            ' This method stores the plain millisecond number in column 2; _OffsetTimeFormat is
            ' not applied here.
            W.Item(2) = lngTimeoffsetMS

            'The same for the raw datable
            Dim WR As DataRow = _DataTableRaw.NewRow
            WR.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
            WR.Item(1) = lngTimeoffsetMS
            WR.Item(2) = lngTimeoffsetMS

            'values received as strings (text, integers, decimals...). 
            Dim lngValue As Decimal
            Dim valueCol As Integer = 3   'first value location in datarow
            Dim flgGraphValue As Boolean = False
            For Each sValue As String In sValues
                'sets Dataset values to display
                Select Case _ColConfigList(valueCol - 3).DisplayFormat
                    Case DisplayFormat.Time
                        ' ParseExact with a Nothing provider uses the current culture. Text not
                        ' matching "dd.MM.yyyy HH:mm:ss" throws and drops the whole row.
                        W.Item(valueCol) = DateTime.ParseExact(sValue, "dd.MM.yyyy HH:mm:ss", Nothing)
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.Hexa
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.Binary
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.TextList
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.StateList
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.StateListLimited
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.IPAddress
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.KNXAddress
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.Dec_0, DisplayFormat.Dec_s0
                        W.Item(valueCol) = CDec(sValue)
                        lngValue = W.Item(valueCol)
                        WR.Item(valueCol) = lngValue
                        flgGraphValue = True

                    Case DisplayFormat.Dec_1, DisplayFormat.Dec_s1
                        W.Item(valueCol) = CDec(sValue)
                        lngValue = W.Item(valueCol)
                        ' The raw table keeps the controller integer form, e.g. "12.3" with Dec_1
                        ' is stored as 123. CDec reads the separator from the current culture.
                        WR.Item(valueCol) = lngValue * 10
                        flgGraphValue = True

                    Case DisplayFormat.Dec_2, DisplayFormat.Dec_s2
                        W.Item(valueCol) = CDec(sValue)
                        lngValue = W.Item(valueCol)
                        WR.Item(valueCol) = lngValue * 100
                        flgGraphValue = True

                    Case DisplayFormat.Dec_3, DisplayFormat.Dec_s3
                        W.Item(valueCol) = CDec(sValue)
                        lngValue = W.Item(valueCol)
                        WR.Item(valueCol) = lngValue * 1000
                        flgGraphValue = True

                    Case DisplayFormat.PG5SymMedia
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.PG5SymAddr
                        W.Item(valueCol) = CDec(sValue)
                        lngValue = W.Item(valueCol)
                        WR.Item(valueCol) = lngValue
                        flgGraphValue = True

                    Case DisplayFormat.PG5SymName
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                    Case DisplayFormat.PG5SymComment
                        W.Item(valueCol) = sValue
                        WR.Item(valueCol) = 0
                        flgGraphValue = False

                End Select

                ' Axis ranges use the scaled display value (12.3), not the raw integer (123).
                If flgGraphValue Then
                    If _ColConfigList(valueCol - 3).GraphAxis = GraphAxises.Y1 Then
                        If lngValue > _maxY1Val Then
                            _maxY1Val = lngValue
                        End If
                        If lngValue < _minY1Val Then
                            _minY1Val = lngValue
                        End If

                    ElseIf _ColConfigList(valueCol - 3).GraphAxis = GraphAxises.Y2 Then
                        If lngValue > _maxY2Val Then
                            _maxY2Val = lngValue
                        End If
                        If lngValue < _minY2Val Then
                            _minY2Val = lngValue
                        End If

                    ElseIf _ColConfigList(valueCol - 3).GraphAxis = GraphAxises.X Then
                        If lngValue > _DurationInMS Then
                            _DurationInMS = lngValue
                        End If
                        AddWithoutTime = True
                    End If
                End If

                valueCol = valueCol + 1
            Next

            'do not add data if last added row time is higher
            If Not AddWithoutTime Then
                If lngTimeoffsetMS > _DurationInMS Then
                    _DurationInMS = lngTimeoffsetMS
                End If
            End If

            _DataTable.Rows.Add(W)
            _DataTableRaw.Rows.Add(WR)

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "AddRecordString error: " & ex.Message)
        End Try
    End Sub

    Friend Sub AddRecordIntString(ByVal timeOffsetMS As Long, ByVal sValues As List(Of String))

        Try

            'DataBuffer containing a string structure has already been qualified as not BufferFull
            'no need to test it here.

            Dim AddWithoutTime As Boolean = False

            'Verify buffer state.
            'If TimeOffset < 0, this means that this is the first record
            'we then use current time in ms as timeOffset
            Dim lngTimeoffsetMS As Long

            If timeOffsetMS < 0 Then
                lngTimeoffsetMS = Now.Subtract(_StartTime).TotalMilliseconds
            Else
                lngTimeoffsetMS = timeOffsetMS
            End If

            If sValues.Count > ValueNbr Then
                newLogEvent(Now, EventSeverity.ERRO, "AddRecord error: too many values (" & sValues.Count & " > " & ValueNbr & ")")
                Exit Sub
            End If

            'Prepare datarow for datatable
            Dim W As DataRow = _DataTable.NewRow
            'we assume that all datarows are related to the same start time
            W.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
            W.Item(1) = lngTimeoffsetMS
            W.Item(2) = lngTimeoffsetMS

            'The same for the raw datable
            Dim WR As DataRow = _DataTableRaw.NewRow
            WR.Item(0) = StartTime.AddMilliseconds(lngTimeoffsetMS)
            WR.Item(1) = lngTimeoffsetMS
            WR.Item(2) = lngTimeoffsetMS

            Dim intAppLayerPEBAppID As Integer
            If _IsPEB Then
                ' Val returns 0 for non-numeric text instead of throwing, and stops at the first
                ' non-numeric character, e.g. "12abc" gives 12.
                intAppLayerPEBAppID = Val(sValues(1))
            End If

            'values received as strings (text, integers, decimals...). 
            Dim intValue As Integer
            Dim lngValue As Decimal
            Dim valueCol As Integer = 3   'first value location in datarow
            Dim flgGraphValue As Boolean = False
            For Each sValue In sValues
                ' An empty or non-numeric string becomes 0 here, and the row is still added.
                intValue = Val(sValue)
                'sets Dataset values to display
                Select Case _ColConfigList(valueCol - 3).DisplayFormat
                    Case DisplayFormat.Time
                        W.Item(valueCol) = getDateTime(StartTime.Year, intValue)
                        flgGraphValue = False


                    Case DisplayFormat.Milliseconds
                        W.Item(valueCol) = intValue
                        lngValue = W.Item(valueCol)
                        flgGraphValue = True

                    Case DisplayFormat.Hexa
                        ' Convert.ToString with base 16 gives two's complement for negatives, e.g.
                        ' 255 gives "0xFFh" and -1 gives "0xFFFFFFFFh".
                        W.Item(valueCol) = "0x" & Convert.ToString(intValue, 16).ToUpper & "h"
                        flgGraphValue = False

                    Case DisplayFormat.Binary
                        W.Item(valueCol) = Convert.ToString(intValue, 2).ToUpper
                        flgGraphValue = False

                    Case DisplayFormat.TextList
                        If _IsPEB Then
                            W.Item(valueCol) = getPublicText(intValue, valueCol - 1, intAppLayerPEBAppID)
                        Else

                            W.Item(valueCol) = getText(intValue, _ColConfigList(valueCol - 3).DisplayTextList)
                        End If
                        flgGraphValue = False

                    Case DisplayFormat.StateList
                        W.Item(valueCol) = getText(intValue, _ColConfigList(valueCol - 3).DisplayTextList)
                        flgGraphValue = False

                    Case DisplayFormat.StateListLimited
                        W.Item(valueCol) = getTextLimited(intValue, _ColConfigList(valueCol - 3).DisplayTextList, _ColConfigList(valueCol - 3).DisplayTextListMin, _ColConfigList(valueCol - 3).DisplayTextListMax)
                        flgGraphValue = False

                    Case DisplayFormat.IPAddress
                        W.Item(valueCol) = getIPAddress(intValue)
                        flgGraphValue = False

                    Case DisplayFormat.KNXAddress
                        W.Item(valueCol) = getKNXAddress(intValue)
                        flgGraphValue = False

                    Case DisplayFormat.Dec_0, DisplayFormat.Dec_s0
                        W.Item(valueCol) = intValue
                        lngValue = W.Item(valueCol)
                        flgGraphValue = True

                    Case DisplayFormat.Dec_1, DisplayFormat.Dec_s1
                        ' "/" yields a Double, e.g. 123 with Dec_1 shows as 12.3.
                        W.Item(valueCol) = intValue / 10
                        lngValue = W.Item(valueCol)
                        flgGraphValue = True

                    Case DisplayFormat.Dec_2, DisplayFormat.Dec_s2
                        W.Item(valueCol) = intValue / 100
                        lngValue = W.Item(valueCol)
                        flgGraphValue = True

                    Case DisplayFormat.Dec_3, DisplayFormat.Dec_s3
                        W.Item(valueCol) = intValue / 1000
                        lngValue = W.Item(valueCol)
                        flgGraphValue = True

                    Case DisplayFormat.PG5SymMedia
                        W.Item(valueCol) = "Media"
                        flgGraphValue = False

                    Case DisplayFormat.PG5SymAddr
                        W.Item(valueCol) = intValue
                        lngValue = W.Item(valueCol)
                        flgGraphValue = True

                    Case DisplayFormat.PG5SymName
                        W.Item(valueCol) = "Name"
                        flgGraphValue = False

                    Case DisplayFormat.PG5SymComment
                        W.Item(valueCol) = "comment"
                        flgGraphValue = False

                End Select

                'The Raw table stores the integer defined by the controller
                WR.Item(valueCol) = intValue


                If flgGraphValue Then
                    If _ColConfigList(valueCol - 3).GraphAxis = GraphAxises.Y1 Then
                        If lngValue > _maxY1Val Then
                            _maxY1Val = lngValue
                        End If
                        If lngValue < _minY1Val Then
                            _minY1Val = lngValue
                        End If

                    ElseIf _ColConfigList(valueCol - 3).GraphAxis = GraphAxises.Y2 Then
                        If lngValue > _maxY2Val Then
                            _maxY2Val = lngValue
                        End If
                        If lngValue < _minY2Val Then
                            _minY2Val = lngValue
                        End If

                    ElseIf _ColConfigList(valueCol - 3).GraphAxis = GraphAxises.X Then
                        If lngValue > _DurationInMS Then
                            _DurationInMS = lngValue
                        End If
                        AddWithoutTime = True
                    End If
                End If

                valueCol = valueCol + 1
            Next

            'do not add data if last added row time is higher
            If Not AddWithoutTime Then
                If lngTimeoffsetMS > _DurationInMS Then
                    _DurationInMS = lngTimeoffsetMS
                End If
            End If

            _DataTable.Rows.Add(W)
            _DataTableRaw.Rows.Add(WR)

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "AddRecordIntString error: " & ex.Message)
        End Try
    End Sub

    Friend Function getDateTime(ByVal year As Integer, ByVal reg As Long) As DateTime

        Try


            'test for negative register
            If reg < 0 Then
                ' CDate of this text throws, so a negative register ends in the Catch fallback,
                ' like any impossible date.
                Return CDate("Invalid time")
            End If

            ' Decode Date and Time values.
            Dim regArray(5) As Long

            ' The decimal digits are read from the left as month, day, hour, minute, second, e.g.
            ' 312143005 splits into 3, 12, 14, 30, 5. The year comes from the caller.
            regArray(0) = reg \ 100000000
            reg = reg Mod 100000000     '  Get rid of stuff we no longer need.

            regArray(1) = reg \ 1000000
            reg = reg Mod 1000000     '  Get rid of stuff we no longer need.

            regArray(2) = reg \ 10000
            reg = reg Mod 10000     '  Get rid of stuff we no longer need.

            regArray(3) = reg \ 100
            regArray(4) = reg Mod 100

            ' Out-of-range parts (month 13, minute 60) make the constructor throw and return the
            ' fallback.
            Return New Date(year, regArray(0), regArray(1), regArray(2), regArray(3), regArray(4))
        Catch ex As Exception
            Return New DateTime(2000, 1, 1)
        End Try

    End Function

    Friend Function getText(ByVal reg As Long, ByRef TextList As Dictionary(Of Integer, String)) As String

        Try


            Dim sRes As String = ""
            'Verify if value available
            Dim intValue As Integer = reg
            'If text list corresponding to buffer is available, use it.

            If TextList.ContainsKey(intValue) Then
                sRes = TextList(intValue)
            Else
                sRes = "<" & intValue & ">"
            End If
            Return sRes

        Catch ex As Exception
            Return "Error getting text"
        End Try

    End Function

    Friend Function getTextLimited(ByVal reg As Long, ByRef TextList As Dictionary(Of Integer, String), ByVal iLimitMin As Integer, ByVal iLimitMax As Integer) As String

        Try


            Dim sRes As String = ""
            'Verify if value available
            Dim intValue As Integer = reg
            ' The limits are inclusive. A value outside them shows as "<n>", and a value inside
            ' them without a text shows as the bare number.
            If intValue < iLimitMin Or intValue > iLimitMax Then
                sRes = "<" & intValue & ">"
            Else
                'If text list corresponding to buffer is available, use it.
                If TextList.ContainsKey(intValue) Then
                    sRes = TextList(intValue)
                Else
                    sRes = intValue
                End If
            End If
            Return sRes

        Catch ex As Exception
            Return "Error getting text limited"
        End Try

    End Function

    Friend Function getPublicText(ByVal reg As Long, ByVal iIndex As Integer, ByVal iAppID As Integer) As String

        Dim intValue As Integer
        Dim sRes As String = ""

        Try


            'Verify if value available
            intValue = reg


            For Each it As ClassApplicationTexts In frmControl.PublicEventBufferTexts
                If it.ID = iAppID Then
                    ' iIndex is the column's index plus 2: 3 gives the application name (column 1),
                    ' and 4, 5 and 6 look up the Instance, Function and Error sections. Any other
                    ' column keeps sRes empty.
                    If iIndex = 3 Then
                        sRes = it.Name
                    ElseIf iIndex = 4 Then
                        If it.Sections.ContainsKey("Instance") Then
                            If it.Sections("Instance").ContainsKey(intValue) Then
                                sRes = it.Sections("Instance")(intValue)
                            End If
                        End If
                    ElseIf iIndex = 5 Then
                        If it.Sections.ContainsKey("Function") Then
                            If it.Sections("Function").ContainsKey(intValue) Then
                                sRes = it.Sections("Function")(intValue)
                            End If
                        End If
                    ElseIf iIndex = 6 Then
                        If it.Sections.ContainsKey("Error") Then
                            If it.Sections("Error").ContainsKey(intValue) Then
                                sRes = it.Sections("Error")(intValue)
                            End If
                        End If
                    End If
                    ' Only the first application with a matching ID is searched.
                    Exit For
                End If
            Next

            'not found: return value index
            If sRes.Length > 0 Then
                Return sRes
            Else
                Return "<" & intValue & ">"
            End If
        Catch ex As Exception
            intValue = reg
            Return "<" & intValue & ">"
        End Try

    End Function

    Friend Sub ClearRows()

        Try


            ' Only rows are cleared. Column names, config, axis ranges and duration stay as they
            ' were.
            _DataTable.Rows.Clear()
            _DataTableRaw.Rows.Clear()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Verify last line related to a X value and create a datatable for the DataGrid update
    ''' </summary>
    ''' <param name="iX">X value provided as iX variable</param>
    ''' <param name="tbl">Datatable updated with the last data related to a X value</param>
    Friend Function getDataRowForX(ByVal iX As Integer, ByRef tbl As DataTable, ByVal bCreateTable As Boolean) As Boolean

        Try

            'checks for rows matching position on the x axis
            If _XColName.Length > 0 Then

                ' The loop body returns or repeats the same Select, so in effect it only makes an
                ' empty table return False.
                For Each row As DataRow In _DataTable.Rows
                    ' Selects rows whose X value lies in (iX - 5, iX], newest X first, so
                    ' derRows(0) is the closest at or below iX. With iX = 100, X values 96 to 100
                    ' match. The X texts are compared as numbers; message rows (Integer.MinValue in
                    ' the raw table) are passed over.
                    Dim derRows As DataRow() = _DataTable.Rows.Cast(Of DataRow).Where(Function(r, n) getRawValue(3, n) <> Integer.MinValue AndAlso CDec(r(_XColName)) <= iX AndAlso CDec(r(_XColName)) > iX - 5).OrderByDescending(Function(r) CDec(r(_XColName))).ToArray
                    If derRows.Length > 0 Then

                        'Return Data Row found as table (incl. structure & first row)
                        If bCreateTable Then

                            'Add object with standard columns
                            tbl = New DataTable
                            tbl.Columns.Add("PC-TimeStamp", GetType(DateTime))  'pooled data collection time + forced correction
                            tbl.Columns.Add("TimeOffset", GetType(Integer))     'time from designated start on. Milliseconds
                            tbl.Columns.Add("TimeOffsetFormatted", GetType(String))     'time from designated start on, as formatted for the data grid


                            'Add dataset defined by config. If no config -> nothing as we want to keep only the TimeOffset column
                            For Each it As BufferColumnConfig In _ColConfigList
                                'calculate column name for dataset
                                Dim sColName As String = it.Name

                                Select Case it.DisplayFormat
                                    Case DisplayFormat.Dec_0, DisplayFormat.Dec_1,
                                        DisplayFormat.Dec_2, DisplayFormat.Dec_3
                                        tbl.Columns.Add(sColName, Type.GetType("System.Decimal"))

                                    Case DisplayFormat.Dec_s0, DisplayFormat.Dec_s1,
                                        DisplayFormat.Dec_s2, DisplayFormat.Dec_s3
                                        tbl.Columns.Add(sColName, Type.GetType("System.Decimal"))

                                    Case DisplayFormat.Hexa
                                        tbl.Columns.Add(sColName, Type.GetType("System.String"))


                                    Case DisplayFormat.Milliseconds
                                        tbl.Columns.Add(sColName, Type.GetType("System.Int64"))

                                    Case DisplayFormat.TextList
                                        tbl.Columns.Add(sColName, Type.GetType("System.String"))

                                    Case DisplayFormat.StateList
                                        tbl.Columns.Add(sColName, Type.GetType("System.String"))

                                    Case DisplayFormat.StateListLimited
                                        tbl.Columns.Add(sColName, Type.GetType("System.String"))

                                    Case DisplayFormat.Time
                                        tbl.Columns.Add(sColName, Type.GetType("System.DateTime"))

                                    Case Else
                                        tbl.Columns.Add(sColName, Type.GetType("System.String"))
                                End Select
                            Next
                        End If
                        ' With bCreateTable False, tbl must already exist with matching columns. A
                        ' Nothing tbl throws, is logged and returns False.
                        tbl.Rows.Add()
                        tbl.Rows(tbl.Rows.Count - 1).ItemArray = derRows(0).ItemArray
                        Return True
                    End If
                Next
            Else
                Return False
            End If

            Return False


        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "AddRecordString error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Provides raw value for corresponding x axis point
    ''' </summary>
    ''' <param name="iCol">column index</param>
    ''' <param name="iRow">row index</param>
    Friend Function getRawValue(ByVal iCol As Integer, ByVal iRow As Integer) As Integer

        Try
            Dim iValue As Integer = 0
            ' Column 0 is excluded. An index equal to Count passes these checks, fails on access
            ' and comes back as 0 through the Catch, as does an empty cell.
            If iCol > 0 And _DataTableRaw.Columns.Count >= iCol Then
                If _DataTableRaw.Rows.Count >= iRow Then
                    iValue = _DataTableRaw.Rows(iRow).Item(iCol)
                End If
            End If
            Return iValue

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Provides displayed value for corresponding x axis point (internal format)
    ''' </summary>
    ''' <param name="iCol">column index</param>
    ''' <param name="iRow">row index</param>
    Friend Function getDisplayValue(ByVal iCol As Integer, ByVal iRow As Integer) As String

        Try
            Dim sValue As String = ""
            ' Same bounds rule as getRawValue; any failure returns "".
            If iCol > 0 And _DataTable.Columns.Count >= iCol Then
                If _DataTable.Rows.Count >= iRow Then
                    sValue = _DataTable.Rows(iRow).Item(iCol).ToString
                End If
            End If
            Return sValue

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Provide the value size which need to be used to display the result in the diagram
    ''' </summary>
    Friend Function getValueSize(ByVal iCol As Integer) As ValueSizes
        Try
            'Note: first real data column = 3
            Dim iIndex As Integer = iCol - 3
            ' Columns without a config entry get DWord.
            If iIndex >= 0 And iIndex < _ColConfigList.Count Then
                Return _ColConfigList(iIndex).ValueSize
            Else
                Return ValueSizes.DWord
            End If
        Catch ex As Exception
            Return ValueSizes.DWord
        End Try
    End Function

    ''' <summary>
    ''' Provide the display format which need to be used to display the result in the diagram
    ''' </summary>
    Friend Function getDisplayFormat(ByVal iCol As Integer) As DisplayFormat
        Try
            'Note: first real data column = 3
            Dim iIndex As Integer = iCol - 3
            ' Columns without a config entry get Dec_0.
            If iIndex >= 0 And iIndex < _ColConfigList.Count Then
                Return _ColConfigList(iIndex).DisplayFormat
            Else
                Return DisplayFormat.Dec_0
            End If
        Catch ex As Exception
            Return DisplayFormat.Dec_0
        End Try
    End Function

End Class
