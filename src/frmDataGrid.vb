' Shows one data buffer at a time in a bound grid, lets the user switch buffers, filter rows by
' one column's value, and inspect a right-clicked cell's value in several numeric and text
' renderings. The host passes view flags through setViewConfig and the shared buffer list through
' setBufferList; bindDataToGrid then binds a buffer's table, rebuilds the buffer combo via
' fillCmbBuffer and re-runs the filter, after which setColumnWidth shapes the generated columns.
' Choosing another buffer in the combo repeats that bind and reapplies the stored column
' configuration, while _CmbLoading stops the combo refill from starting a second bind. Filter
' state lives in the _Filter fields, every row passes through filter, which hides rows and counts
' them in _FilteredRows, and rows added while a filter is on are checked one at a time.
Imports System.Text

Public Class frmDataGrid

    ''' <summary>
    ''' Column visibility flags and the offset header style are read from the view settings in
    ''' setViewConfig and applied by setColumnWidth, so setViewConfig has to run first for them to
    ''' take effect.
    ''' </summary>
    Private _ShowPCTime As Boolean
    Private _ShowPCDTime As Boolean
    Private _ShowTimeOffset As Boolean
    Private _TimeOffsetFormat As OffsetTimeFormat

    ''' <summary>
    ''' Holds the same list object the caller passes to setBufferList; entries in cmbBuffer map one
    ''' to one onto its indices.
    ''' </summary>
    Private _BufferList As List(Of DataBuffer)
    ''' <summary>
    ''' True while fillCmbBuffer rebuilds the combo, so the selection changes it makes do not rebind
    ''' the grid from inside a bind.
    ''' </summary>
    Private _CmbLoading As Boolean
    ''' <summary>
    ''' Index in _BufferList of the buffer on screen; the right-click value lookups and
    ''' updateDGVSelection read it.
    ''' </summary>
    Private _CurrentBufferIndex As Integer
    ''' <summary>
    ''' The column configuration last given to setColumnWidth, applied again after a buffer switch.
    ''' </summary>
    Private _ColumnConfig As List(Of BufferColumnConfig)

    'Filtering
    Friend Enum FilterMethods
        Match
        Contains
    End Enum

    ''' <summary>
    ''' Current filter condition, copied from the controls by UpdateFilterCondition; the read-only
    ''' properties below expose it to filter and the label code.
    ''' </summary>
    Private _FilterMethod As FilterMethods = FilterMethods.Match
    Private _FilterString As String = ""
    Private _FilterColumn As String = ""
    Private _FilterActive As Boolean = False
    ''' <summary>
    ''' Count of rows hidden by the filter; filterRows resets it before a full pass, while filterRow
    ''' only adds to it for newly added rows.
    ''' </summary>
    Private _FilteredRows As Integer = 0

    Friend ReadOnly Property FilterString As String
        Get
            Return _FilterString
        End Get
    End Property
    Friend ReadOnly Property FilterColumn As String
        Get
            Return _FilterColumn
        End Get
    End Property
    Friend ReadOnly Property FilterActive As Boolean
        Get
            Return _FilterActive
        End Get
    End Property
    Friend ReadOnly Property FilteredRows As Integer
        Get
            Return _FilteredRows
        End Get
    End Property
    Friend ReadOnly Property FilterMethod As FilterMethods
        Get
            Return _FilterMethod
        End Get
    End Property

    ''' <summary>
    ''' Selects the first filter method after the designer has created the controls;
    ''' UpdateFilterCondition maps that first entry to Match.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        fillcmbFilterMethod()

    End Sub

    ''' <summary>
    ''' A setting stored as 1 switches the matching column on, and any other value switches it off.
    ''' Also reloads the filter column names and syncs the filter controls with the current filter
    ''' state; errors here are swallowed without logging.
    ''' </summary>
    Friend Sub setViewConfig(ByRef Config As NGTraceConfig)

        Try

            If Config.ViewSettings.DataGridTimeOffset = 1 Then _ShowTimeOffset = True Else _ShowTimeOffset = False
            _TimeOffsetFormat = Config.ViewSettings.DataGridTimeOffsetFormat
            If Config.ViewSettings.DataGridPCDTime = 1 Then _ShowPCDTime = True Else _ShowPCDTime = False
            If Config.ViewSettings.DataGridPC_Time = 1 Then _ShowPCTime = True Else _ShowPCTime = False
            fillcmbFilterCol(Config)
            UpdateFilterButton()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps a reference, not a copy, so buffers the caller adds later appear after the next
    ''' fillCmbBuffer. The reason label shows a placeholder until a buffer is bound.
    ''' </summary>
    Friend Sub setBufferList(ByRef bList As List(Of DataBuffer))

        Try

            _BufferList = bList
            setStartReasonText("No " & DisplayBufferText & " loaded")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' With one or no entries the selection is left as it is; the index is stored either way, so
    ''' with nothing selected it becomes -1.
    ''' </summary>
    Friend Sub selectLastBuffer()
        Try
            If cmbBuffer.Items.Count > 1 Then cmbBuffer.SelectedIndex = cmbBuffer.Items.Count - 1
            _CurrentBufferIndex = cmbBuffer.SelectedIndex
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmDataGrid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            lblSelectBuffer.Text = DisplayBufferText & " to display"

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "frmDataGrid_Load error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Meant to run after binding, once the grid has generated its columns. Returns False and logs
    ''' if any step throws, for example when ConfigList is Nothing or a TimeOffset column exists
    ''' without a TimeOffsetFormatted column.
    ''' </summary>
    Friend Function setColumnWidth(ByRef ConfigList As List(Of BufferColumnConfig)) As Boolean
        Try

            ' Stored so cmbBuffer_SelectedIndexChanged can reapply the same layout after a later
            ' buffer switch.
            _ColumnConfig = ConfigList
            ' Set TimeStamp column format and column width
            Dim bColWidthSet As Boolean = False ' not set
            If dgvValues.Columns.Contains("PC-TimeStamp") Then
                dgvValues.Columns("PC-TimeStamp").HeaderText = "PC Timestamp"
                dgvValues.Columns("PC-TimeStamp").Width = 130
                dgvValues.Columns("PC-TimeStamp").DefaultCellStyle.Format = "dd.MM.yyyy HH:mm:ss"
                dgvValues.Columns("PC-TimeStamp").SortMode = DataGridViewColumnSortMode.NotSortable
                If _ShowPCTime Then dgvValues.Columns("PC-TimeStamp").Visible = True Else dgvValues.Columns("PC-TimeStamp").Visible = False
            End If

            If dgvValues.Columns.Contains("TimeOffset") Then
                ' The raw offset column is always hidden; only its formatted companion can be
                ' shown, with a header naming the unit chosen in the view settings.
                dgvValues.Columns("TimeOffset").Visible = False
                Select Case _TimeOffsetFormat

                    Case OffsetTimeFormat.Milliseconds
                        dgvValues.Columns("TimeOffsetFormatted").HeaderText = "Offset [ms]"
                    Case OffsetTimeFormat.Seconds
                        dgvValues.Columns("TimeOffsetFormatted").HeaderText = "Offset [s]"
                    Case OffsetTimeFormat.HHMMSS
                        dgvValues.Columns("TimeOffsetFormatted").HeaderText = "Offset"

                End Select

                If _ShowTimeOffset Then dgvValues.Columns("TimeOffsetFormatted").Visible = True Else dgvValues.Columns("TimeOffsetFormatted").Visible = False
                dgvValues.Columns("TimeOffsetFormatted").Width = 80
                dgvValues.Columns("TimeOffsetFormatted").SortMode = DataGridViewColumnSortMode.NotSortable
            End If

            If dgvValues.Columns.Contains("PCD-Time") Then
                If _ShowPCDTime Then dgvValues.Columns("PCD-Time").Visible = True Else dgvValues.Columns("PCD-Time").Visible = False
            End If

            ' Configured names missing from the grid are skipped; each match gets its width, a
            ' date-time format when its display format is Time, and sorting switched off so rows
            ' stay in stored order.
            For Each colConf As BufferColumnConfig In ConfigList
                If dgvValues.Columns.Contains(colConf.Name) Then
                    dgvValues.Columns(colConf.Name).Width = colConf.DisplayColWith
                    If colConf.DisplayFormat = DisplayFormat.Time Then dgvValues.Columns(colConf.Name).DefaultCellStyle.Format = "dd.MM.yyyy HH:mm:ss"
                    dgvValues.Columns(colConf.Name).SortMode = DataGridViewColumnSortMode.NotSortable
                    bColWidthSet = True
                End If
            Next

            ' Auto-sizing is only the fallback when no configured column matched, so it never
            ' overrides configured widths.
            If Not bColWidthSet Then dgvValues.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setColumnWidth error: " & ex.Message)
            Return False
        End Try

    End Function

    Private Sub setStartReasonText(ByVal newText As String)
        Try
            'text control is aligned right - keep right edge
            Dim iRight As Integer = lblBufferStartReason.Left + lblBufferStartReason.Width
            lblBufferStartReason.Text = newText
            lblBufferStartReason.Left = iRight - lblBufferStartReason.Width
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combo with one entry per buffer, numbered from 1, then re-runs the filter over
    ''' the rows now in the grid. With bSelectLast the newest buffer is picked; otherwise the
    ''' earlier index is kept if it still exists, e.g. index 3 survives only while at least 4
    ''' buffers remain, else the combo is left unselected.
    ''' </summary>
    Friend Sub fillCmbBuffer(ByVal bSelectLast As Boolean)

        Try

            ' Setting SelectedIndex below raises SelectedIndexChanged; with this flag set the
            ' handler only records the index instead of binding again. Finally clears the flag
            ' even after an error.
            _CmbLoading = True
            Dim iSelected As Integer = 0
            'get current selection
            'allows to keep previously displayed Buffer (and index) after Buffers are removed
            If cmbBuffer.SelectedIndex >= 0 Then iSelected = cmbBuffer.SelectedIndex
            cmbBuffer.Items.Clear()
            Dim iMax As Integer = _BufferList.Count
            For i As Integer = 1 To iMax
                cmbBuffer.Items.Add(DisplayBufferText & " " & CStr(i))
            Next

            'select newly added Buffer in Combobox if flagged
            If bSelectLast Then
                cmbBuffer.SelectedIndex = cmbBuffer.Items.Count - 1
            Else
                If cmbBuffer.Items.Count > iSelected Then cmbBuffer.SelectedIndex = iSelected
            End If

            _FilteredRows = 0
            filterRows()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "fillCmbBuffer error: " & ex.Message)
        Finally
            _CmbLoading = False
        End Try

    End Sub

    ''' <summary>
    ''' An iIndex outside _BufferList, such as -1 when the combo has no selection, throws and is
    ''' logged. Columns are only auto-sized here; configured widths need a separate setColumnWidth
    ''' call.
    ''' </summary>
    Friend Sub bindDataToGrid(ByVal iIndex As Integer, ByVal bSelectLast As Boolean)

        Try

            ' A new BindingSource per bind; setRowVisible later fetches the CurrencyManager for
            ' the grid's DataSource, which is this object.
            Dim BindingSource = New BindingSource()
            BindingSource.DataSource = _BufferList(iIndex).Table
            dgvValues.DataSource = BindingSource
            dgvValues.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            fillCmbBuffer(bSelectLast)
            setStartReasonText(DisplayBufferText & " " & _BufferList(iIndex).StartReason)

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "bindDataToGrid error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fires for user choices and for fillCmbBuffer's programmatic selections alike; during the
    ''' latter only _CurrentBufferIndex is updated.
    ''' </summary>
    Private Sub cmbBuffer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuffer.SelectedIndexChanged
        Try

            If Not _CmbLoading Then
                bindDataToGrid(cmbBuffer.SelectedIndex, False)
                ' Binding another table makes the grid generate its columns anew.
                setColumnWidth(_ColumnConfig)
            End If
            _CurrentBufferIndex = cmbBuffer.SelectedIndex

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "cmbBuffer_SelectedIndexChanged error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the newest row only when the last buffer is displayed, so viewing an older buffer is
    ''' not disturbed. An empty grid makes Rows(-1) throw, which is logged.
    ''' </summary>
    Friend Sub updateDGVSelection()

        Try

            If _CurrentBufferIndex = _BufferList.Count - 1 Then
                dgvValues.ClearSelection()
                dgvValues.Rows(dgvValues.Rows.Count - 1).Selected = True
                dgvValues.FirstDisplayedScrollingRowIndex = dgvValues.Rows.Count - 1
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "updateDGVSelection error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The four ASCII and four Bytes formats return True and are explained from their display
    ''' string; every other format is decoded from the raw integer.
    ''' </summary>
    Private Function isRawData(ByVal format As DisplayFormat) As Boolean
        Try

            If format = DisplayFormat.ASCII0 Or _
               format = DisplayFormat.ASCII1 Or _
               format = DisplayFormat.ASCII2 Or _
               format = DisplayFormat.ASCII3 Then Return True

            If format = DisplayFormat.Bytes0 Or _
               format = DisplayFormat.Bytes1 Or _
               format = DisplayFormat.Bytes2 Or _
               format = DisplayFormat.Bytes3 Then Return True

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' On a right-click, writes details of the clicked cell into the first item of mnuCell;
    ''' CellInfoToolStripMenuItem_Click later copies that text to the clipboard.
    ''' </summary>
    Private Sub dgvValues_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvValues.MouseDown

        Try

            If e.Button = System.Windows.Forms.MouseButtons.Right Then

                Dim info = dgvValues.HitTest(e.X, e.Y)
                dgvValues.ClearSelection()

                Dim sAdd As String
                If info.Type = DataGridViewHitTestType.Cell Then
                    ' A position of Type indicates what portion of the DataGridView is under the mouse, for example a header cell, 
                    ' ColumnIndex and RowIndex returns and set information about the cell under the mouse
                    dgvValues.CurrentCell = dgvValues(info.ColumnIndex, info.RowIndex)
                    ' Column 0 is reported as the timestamp; for other columns the grid's column
                    ' and row indices go straight to the displayed buffer's lookup methods.
                    If info.ColumnIndex > 0 Then
                        Dim iVal As Integer
                        Dim vSize As ValueSizes
                        Dim sVal As String
                        Dim cfg_format As DisplayFormat = _BufferList(_CurrentBufferIndex).getDisplayFormat(info.ColumnIndex)
                        If isRawData(cfg_format) Then
                            sVal = _BufferList(_CurrentBufferIndex).getDisplayValue(info.ColumnIndex, info.RowIndex)
                            sAdd = prepareTextFromString(sVal, cfg_format)
                        Else
                            iVal = _BufferList(_CurrentBufferIndex).getRawValue(info.ColumnIndex, info.RowIndex)
                            vSize = _BufferList(_CurrentBufferIndex).getValueSize(info.ColumnIndex)
                            sAdd = prepareTextFromRaw(iVal, vSize)
                        End If
                    Else
                        sAdd = "Raw value not available for TimeStamp"
                    End If
                    ' The context menu is attached only on a cell hit; for header or empty-area
                    ' hits only the item text changes.
                    dgvValues.ContextMenuStrip = mnuCell
                    mnuCell.Items(0).Text = sAdd
                ElseIf info.Type = DataGridViewHitTestType.RowHeader Then
                    mnuCell.Items(0).Text = String.Format("Please select a cell to get the raw value")
                ElseIf info.Type = DataGridViewHitTestType.ColumnHeader Then
                    mnuCell.Items(0).Text = String.Format("Please select a cell to get the raw value")
                ElseIf info.Type = DataGridViewHitTestType.None Then
                    mnuCell.Items(0).Text = String.Format("Please select a cell to get the raw value")
                End If
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "dgvValues_MouseDown error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a block of fixed-width lines showing one raw value as decimal, FFP, IEEE float, hex,
    ''' binary, IP address, KNX address and ASCII. Each line pads its value so label plus value fill
    ''' iMaxLen characters: 24 for sizes up to Word, 40 for DWord.
    ''' </summary>
    Private Function prepareTextFromRaw(ByVal iValue As Integer, ByVal vSize As ValueSizes) As String
        Try

            Const sLb As String = ControlChars.CrLf
            Const sSpace As String = " "

            ' Integer.MinValue coming from the buffer is treated as a marker for a message row
            ' rather than a number.
            If iValue = Integer.MinValue Then Return ("Message row")

            Dim sIP, sASCII, sKNX As String
            Dim sFFP, sIEEE As String
            Dim iMaxLen As Integer = 40
            Dim sCollect, sVal, sVSize As String

            sCollect = ""
            sVal = ""

            sIP = getIPAddress(iValue)
            sASCII = getASCII(iValue)
            sKNX = getKNXAddress(iValue)

            Dim length As Integer
            ' Float readings are only computed for DWord values; smaller sizes show n/a on those
            ' lines.
            If vSize = ValueSizes.DWord Then
                sIEEE = getIEEE(iValue)
                sFFP = getFFP(iValue)
            Else
                sIEEE = "n/a"
                sFFP = "n/a"
            End If

            ' length is the number of binary digits shown. A size not listed here leaves sVal
            ' empty and length 0, so the block still renders with a blank size and unpadded
            ' binary.
            Select Case vSize
                Case ValueSizes.Bit
                    sVal = "Bit"
                    iMaxLen = 24
                    length = 1
                Case ValueSizes.Nibble
                    sVal = "Nibble"
                    iMaxLen = 24
                    length = 4
                Case ValueSizes.Byte_
                    sVal = "Byte"
                    iMaxLen = 24
                    length = 8
                Case ValueSizes.Word
                    sVal = "Word"
                    iMaxLen = 24
                    length = 16
                Case ValueSizes.DWord
                    sVal = "DWord"
                    iMaxLen = 40
                    length = 32
            End Select

            If iMaxLen < 24 Then iMaxLen = 24

            Dim iLen As Integer
            iLen = iMaxLen - 12 '12 = length("Value size: ")
            ' Example for Byte: iLen = 24 - 12 = 12, so "Byte" is padded to 12 characters and the
            ' line is 24 wide.
            sVSize = "Value size: " & sVal.PadLeft(iLen, sSpace)

            iLen = iMaxLen - 9 '9 = length("Decimal: ")
            Dim sDec As String = "Decimal: " & Convert.ToString(iValue).PadLeft(iLen, sSpace)

            iLen = iMaxLen - 5 '5 = length("FFP: ")
            Dim sFFPVal As String = "FFP: " & sFFP.PadLeft(iLen, sSpace)

            iLen = iMaxLen - 6 '6 = length("IEEE: ")
            Dim sIEEEVal As String = "IEEE: " & sIEEE.PadLeft(iLen, sSpace)

            iLen = iMaxLen - 23
            Dim sHex As String = "Hexadecimal:" & New String(" ", iLen) & getHexRepresentation(iValue)

            ' Example: Byte gives 24 - 8 - 8 = 8 spaces before 8 digits; Word and DWord give 0
            ' spaces because their digits fill the width. The digits are zero-filled, so 5 as a
            ' Byte shows 00000101.
            iLen = iMaxLen - 8 - length '8 = length("Binary: ")
            If iLen < 0 Then iLen = 0
            Dim sBin As String = "Binary: " & New String(" ", iLen) & Convert.ToString(iValue, 2).PadLeft(length, "0"c)

            iLen = iMaxLen - 15 '15 = length("As IP Address: ")
            Dim sIPVal As String = "As IP Address: " & sIP.PadLeft(iLen, sSpace)

            iLen = iMaxLen - 16 '16 = length("As KNX Address: ")
            Dim sKNXVal As String = "As KNX Address: " & sKNX.PadLeft(iLen, sSpace)

            iLen = iMaxLen - 7 '7 = length("ASCII: ")
            Dim sAscVal As String = "ASCII: " & sASCII.PadLeft(iLen, sSpace)

            ' Lines are joined with CRLF and the whole block becomes the text of one menu item.
            sCollect = sVSize & sLb & sDec & sLb & sFFPVal & sLb & sIEEEVal & sLb & sHex & sLb & sBin & sLb & sIPVal & sLb & sKNXVal & sLb & sAscVal

            prepareTextFromRaw = sCollect

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "prepareText error: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' For ASCII formats reports the string length as the device counts it. For Bytes formats
    ''' expects space-separated hex octets, e.g. "41 0A" gives byte count 2, decimal "65 10" and the
    ''' ASCII rendering of each byte. A token that is not hex, including the empty one from an empty
    ''' string or a doubled space, makes Parse throw and the result is "". Other formats give "".
    ''' </summary>
    Private Function prepareTextFromString(ByVal sValue As String, ByVal format As DisplayFormat) As String
        Try

            Const sLb As String = ControlChars.CrLf
            Const sSpace As String = " "


            Dim sText As String = ""
            Dim sASCII As String
            Dim sDec As String
            sASCII = ""
            sDec = ""

            Dim sOctets() As String
            Dim iVal As Integer
            If format = DisplayFormat.ASCII0 Or _
               format = DisplayFormat.ASCII1 Or _
               format = DisplayFormat.ASCII2 Or _
               format = DisplayFormat.ASCII3 Then

                iVal = getASCII_Ctrl_Len(sValue)
                sText = "String length: " & CStr(iVal) & " characters"

            ElseIf format = DisplayFormat.Bytes0 Or _
               format = DisplayFormat.Bytes1 Or _
               format = DisplayFormat.Bytes2 Or _
               format = DisplayFormat.Bytes3 Then
                sOctets = sValue.Split(CChar(sSpace))
                For Each sO As String In sOctets
                    iVal = Int32.Parse(sO, Globalization.NumberStyles.HexNumber)
                    ' D2 pads to at least two digits, so 7 appears as 07 while 255 stays 255.
                    sDec = sDec & sSpace & iVal.ToString("D2")
                    sASCII = sASCII & sSpace & intToASCII(iVal)
                Next
                sASCII = sASCII.Trim
                sDec = sDec.Trim
                sText = "Byte count: " & CStr(sOctets.Length) & sLb & "Decimal:    " & sDec & sLb & "ASCII:      " & sASCII
            End If


            prepareTextFromString = sText

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "prepareTextFromString error: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reinterprets the integer's 32 bits as a single-precision float: the bytes are stored low
    ''' byte first and BitConverter.ToSingle reads them in the machine's byte order, which on a
    ''' little-endian machine gives back the same bit pattern, e.g. &amp;H3F800000 yields 1.
    ''' </summary>
    Private Function getIEEE(ByVal iIn As Integer) As String

        Try
            Dim b() As Byte = New Byte(4) {}
            b(0) = CType(iIn And &HFF, Byte)
            b(1) = CType((iIn >> 8) And &HFF, Byte)
            b(2) = CType((iIn >> 16) And &HFF, Byte)
            b(3) = CType((iIn >> 24) And &HFF, Byte)
            getIEEE = BitConverter.ToSingle(b, 0).ToString
        Catch ex As Exception
            Return "?"
        End Try
    End Function

    ''' <summary>
    ''' Zero returns "0.0" and an integer without bit 31 set returns "?.?"; otherwise the result is
    ''' fraction times 2 to the power of exponent minus 88, negated when bit 7 is set.
    ''' </summary>
    Private Function getFFP(ByVal iIn As Integer) As String

        'BIT 31: SIGN
        'BIT 30 - 24: EXPONENTIAL
        'BIT 23 - 0: FRACTION

        Try
            If iIn = 0 Then Return "0.0"
            Dim lng_sign, lng_exponent, lng_frac As Integer
            Dim dblRes As Double

            lng_sign = iIn >> 31 And 1
            If lng_sign = 1 _
                Then lng_sign = -1 _
            Else : Return "?.?"

            ' The fraction comes from bits 8 to 31 and the exponent from bits 0 to 6, with bit 7
            ' read as the sign of the final result.
            lng_frac = iIn >> 8 And 16777215 '2^24-1 - keeps all bits except for the 8 left most bits...
            lng_exponent = iIn And 127 '2^7-1 - only keeps bits 1-7...
            lng_sign = iIn >> 7 And 1

            'Note that the value of the exponent is Biased values. It means that a biased 88 represents a decimal 0. 
            'If you want to calculate the value of the exponent, you need to decrease it by 88.
            dblRes = lng_frac * System.Math.Pow(2, lng_exponent - 88)

            If lng_sign > 0 Then dblRes = dblRes * -1

            Return dblRes.ToString
        Catch ex As Exception
            Return "?"
        End Try

    End Function

    ''' <summary>
    ''' Counts characters as the device does: each &lt;...&gt; control sequence counts as one
    ''' character and every other character as one. Example "AB&lt;CR&gt;C": A and B give 2, "&lt;"
    ''' opens a sequence, C and R are skipped, "&gt;" adds 1 and the final C makes 4. A "&lt;" with
    ''' no closing "&gt;" drops the rest of the string from the count.
    ''' </summary>
    Private Function getASCII_Ctrl_Len(ByVal sIn As String) As Integer

        'calculates the length of string used by the device
        'does NOT consider <CR> CHR(13) and <LF> as delimiter for end of message
        'CAVE: make sure this aligns with device specific definitions

        Try

            Dim iLen As Integer = 0
            Dim bInCtrl As Boolean = False
            Dim a As Byte()
            Dim c As Char
            ' ASCII encoding turns characters outside ASCII into "?", so each of them still counts
            ' as one.
            a = System.Text.Encoding.ASCII.GetBytes(sIn)
            For Each b As Byte In a

                c = Chr(b)

                If String.Compare(c, "<", True) = 0 Then
                    bInCtrl = True
                ElseIf String.Compare(c, ">", True) = 0 Then
                    bInCtrl = False
                    iLen += 1
                Else
                    If Not bInCtrl Then
                        iLen += 1
                    End If
                End If

            Next

            Return iLen

        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Copies whatever text the last right-click put into the first menu item; clipboard errors are
    ''' ignored.
    ''' </summary>
    Private Sub CellInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CellInfoToolStripMenuItem.Click
        Try
            Clipboard.SetText(mnuCell.Items(0).Text)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A full pass over all grid rows that recounts hidden rows from zero, then logs the total and
    ''' refreshes the status label.
    ''' </summary>
    Private Sub filterRows()

        Try

            _FilteredRows = 0
            For Each row As DataGridViewRow In dgvValues.Rows
                filter(row)
            Next
            dgvValues.Refresh()
            newLogEvent(Now, EventSeverity.INFO, "FilterRows: hidden " & CStr(FilteredRows) & " out of " & CStr(dgvValues.Rows.Count) & " rows")
            UpdatelblFilterState()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "filterRows error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checks one newly added row; the guard skips an index beyond the current row count. filter
    ''' returns False both when it hides the row and when it throws, and the trace line is written
    ''' in either case.
    ''' </summary>
    Private Sub filterRow(ByVal iRowIndex As Integer)

        Try

            If iRowIndex < dgvValues.Rows.Count Then
                Dim row As DataGridViewRow = dgvValues.Rows.Item(iRowIndex)
                If Not filter(row) Then newLogEvent(Now, EventSeverity.TRCE, "FilterRow: hidden 1 row")
            End If

            dgvValues.Refresh()
            UpdatelblFilterState()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "filterRows error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the row stays visible and False when it is hidden or evaluation fails.
    ''' Match compares the whole cell text ignoring case, so filter "on" keeps "ON"; Contains is
    ''' case-sensitive, so "on" hides "ON OFF". A cell whose value is Nothing throws, is logged and
    ''' keeps its visibility. While the filter is off every row is made visible, which is how Cancel
    ''' restores them all.
    ''' </summary>
    Private Function filter(ByRef row As DataGridViewRow) As Boolean

        Try

            If Not FilterActive Then
                setRowVisible(row, True)
            Else
                'mechanism to hidden header row
                If row.Cells(FilterColumn).Value.ToString.IndexOf("---") >= 0 Then
                    setRowVisible(row, True)
                ElseIf FilterMethod = FilterMethods.Match Then
                    If String.Compare(row.Cells(FilterColumn).Value.ToString, FilterString, True) <> 0 Then
                        setRowVisible(row, False)
                        _FilteredRows = FilteredRows + 1
                        Return False
                    Else
                        setRowVisible(row, True)
                    End If
                ElseIf FilterMethod = FilterMethods.Contains Then
                    If row.Cells(FilterColumn).Value.ToString.IndexOf(FilterString) < 0 Then
                        setRowVisible(row, False)
                        _FilteredRows = FilteredRows + 1
                        Return False
                    Else
                        setRowVisible(row, True)
                    End If
                Else
                    setRowVisible(row, True)
                End If
            End If
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "filter error: " & ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' The label shows the hidden count only while a filter is active.
    ''' </summary>
    Private Sub UpdatelblFilterState()

        Try
            If FilterActive Then
                lblFilterState.Text = "Hiding " & CStr(FilteredRows) & " rows"
            Else
                lblFilterState.Text = "Not filtered"
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "UpdatelblFilterState error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the controls into the filter fields. It can switch the filter off, for empty text or
    ''' no selected column, but never on, so callers set _FilterActive before calling. Combo index 0
    ''' means Match and any other index means Contains.
    ''' </summary>
    Private Sub UpdateFilterCondition()

        Try
            If cmbFilterMethod.SelectedIndex = 0 Then
                _FilterMethod = FilterMethods.Match
            Else
                _FilterMethod = FilterMethods.Contains
            End If
            _FilterString = txbFilterText.Text.Trim
            If _FilterString.Length = 0 Then _FilterActive = False
            If cmbFilterCol.SelectedIndex >= 0 Then
                _FilterColumn = cmbFilterCol.SelectedItem.ToString
            Else
                'no valid filter column selected
                _FilterActive = False
                _FilterColumn = ""
                MessageBox.Show("Please select a valid column for filtering.", _
                                DisplayName, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "SetFilterCondition error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A bound DataGridView refuses to hide the row at the CurrencyManager's current position, so
    ''' binding is suspended and the current cell cleared before Visible is changed.
    ''' </summary>
    Private Sub setRowVisible(ByRef row As DataGridViewRow, ByVal bVisible As Boolean)
        Try

            'code trick to update BindingSource - dgvValues.SuspendLayout(), dgvValues.ResumeLayout() 
            'did not work as expected, need to update BindinSource.SuspendBinding() to avoid
            'that empty row stays visible = not updated in DataGridView
            Dim currencyManager1 As CurrencyManager = CType(Me.BindingContext(dgvValues.DataSource), CurrencyManager)
            currencyManager1.SuspendBinding()

            'clear selection to avoid trouble when setting selected row to visible again
            dgvValues.CurrentCell = Nothing
            row.Visible = bVisible

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setRowVisible error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Filter column names come from the configured buffer columns, not from the grid, and the
    ''' first is preselected; filter then uses the chosen name as a grid column key.
    ''' </summary>
    Private Sub fillcmbFilterCol(ByRef Config As NGTraceConfig)

        Try

            cmbFilterCol.Items.Clear()
            For Each col As BufferColumnConfig In Config.Buffer.Columns
                cmbFilterCol.Items.Add(col.Name)
            Next
            If cmbFilterCol.Items.Count > 0 Then cmbFilterCol.SelectedIndex = 0

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "fillcmbFilterCol error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds no items; it only selects the first existing entry, if there is one.
    ''' </summary>
    Private Sub fillcmbFilterMethod()

        Try

            If cmbFilterMethod.Items.Count > 0 Then cmbFilterMethod.SelectedIndex = 0

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "fillcmbFilterMethod error: " & ex.Message)
        End Try

    End Sub

    Private Sub txbFilterText_KeyDown(sender As Object, e As KeyEventArgs) Handles txbFilterText.KeyDown

        Try

            ' Enter always applies the typed condition and never cancels, even when a filter is
            ' already on; UpdateFilterCondition may still switch it off again for empty text or a
            ' missing column.
            If e.KeyCode = Keys.Enter Then
                If Not FilterActive Then _FilterActive = True
                UpdateFilterCondition()
                UpdateFilterButton()
                filterRows()
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "txbFilterText_KeyDown error: " & ex.Message)
        End Try

    End Sub

    Private Sub cmbFilterCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterCol.SelectedIndexChanged

        Try

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "cmbFilterCol_SelectedIndexChanged error: " & ex.Message)
        End Try

    End Sub


    Private Sub btnFilterApply_Click(sender As Object, e As EventArgs) Handles btnFilterApply.Click

        Try

            StartStopFilter()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnFilterApply_Click error: " & ex.Message)
        End Try

    End Sub

    Private Sub StartStopFilter()

        Try

            ' Toggles: Apply switches the filter on and Cancel switches it off, then the condition
            ' is re-read and every row re-evaluated. Because the inputs are disabled while a
            ' filter is active, the condition read on Cancel is the one that was applied.
            If FilterActive Then _FilterActive = False Else _FilterActive = True
            UpdateFilterCondition()
            UpdateFilterButton()
            filterRows()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "StartStopFilter error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Locking the inputs while a filter is active keeps the shown condition identical to the
    ''' applied one until Cancel.
    ''' </summary>
    Private Sub UpdateFilterButton()

        Try

            If FilterActive Then
                btnFilterApply.Text = "Cancel"
                txbFilterText.Enabled = False
                cmbFilterCol.Enabled = False
                cmbFilterMethod.Enabled = False
            Else
                btnFilterApply.Text = "Apply"
                txbFilterText.Enabled = True
                cmbFilterCol.Enabled = True
                cmbFilterMethod.Enabled = True
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "UpdateFilterButton error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rows appended to the bound table are filtered as they arrive, adding to the running hidden
    ''' count without a full pass over the grid.
    ''' </summary>
    Private Sub dgvValues_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvValues.RowsAdded

        Try

            Dim index As Integer = e.RowIndex
            If FilterActive Then filterRow(index)

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnFilterGo_Click error: " & ex.Message)
        End Try

    End Sub

End Class
