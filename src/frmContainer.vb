Imports System.Windows.Forms.DragDropEffects
Imports System.Windows.Forms.Control
Imports NGTrace2.modDeclarations
Imports System.IO
Imports System.Data.OleDb

Public Class frmContainer
    Private _BufferList As List(Of DataBuffer) 'Variable that stores the actual list of buffers
    Private _NGTraceChannel As NGTraceConfig 'Connector to the actual NGTrace setting object
    Private _ConfigIsSet As Boolean 'State of the container: False = new container
    Private fDataGrid As frmDataGrid
    Private fXYChart As frmXYChart
    Private fImage As frmImage
    Private xlApp As Object 'Used for EXCEL automation
    Private xlWorkBook As Object
    Private xlWorkSheet As Object
    Private xlVersion As Integer


    Friend ReadOnly Property BufferNumber() As Integer
        Get
            Return _BufferList.Count
        End Get
    End Property

    ''' <summary>
    ''' Without an enabled configuration, the type reads as Standard.
    ''' </summary>
    Friend ReadOnly Property BufferType() As BufferTypes
        Get
            If _ConfigIsSet Then
                Return _NGTraceChannel.Buffer.Type
            Else
                Return BufferTypes.Standard
            End If
        End Get
    End Property

#Region "FORM AND GUI CONTROLS"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ' Initialize defaults
        _BufferList = New List(Of DataBuffer)
        _NGTraceChannel = New NGTraceConfig()

        _ConfigIsSet = False

    End Sub

    Private Sub frmContainer_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            lblBufferCount.Text = "Number of " & DisplayBufferText & "s"
            lblRemanentBuffer.Text = "Remanent " & DisplayBufferText

            'Initialise the three main panels
            init_fDataGrid()
            init_fXYChart()
            init_fImage()

            setGUIBufferNbr()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "frmContainer_Load error: " & ex.Message)
        End Try

    End Sub

    Private Sub init_fDataGrid()
        Try
            'Initialise fDataGrid instance and place into the DataGrid Tab
            fDataGrid = New frmDataGrid()
            fDataGrid.setBufferList(_BufferList)

            'Start Form Setup, similar code for below instances of init_fXXX()
            fDataGrid.Tag = "1000"
            fDataGrid.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            ' A form must stop being top-level before it can get a parent; setting Parent first
            ' would throw.
            fDataGrid.TopLevel = False
            ' The tab page is looked up by its name, so the page must still be in the collection
            ' at this point.
            fDataGrid.Parent = FromHandle(TabCtrlGraphs.TabPages("TabDataGrid").Handle)
            fDataGrid.Dock = DockStyle.Fill
            'End Form Setup

            fDataGrid.Show()
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "init_fDataGrid error: " & ex.Message)
        End Try

    End Sub

    Private Sub init_fXYChart()
        Try
            'Initialise fXYChart instance and place into the XYGraph Tab
            fXYChart = New frmXYChart()

            'Start Form Setup, similar code for above and below instances of init_fXXX()
            fXYChart.Tag = "2000"
            fXYChart.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            fXYChart.TopLevel = False
            fXYChart.Parent = FromHandle(TabCtrlGraphs.TabPages("TabXYGraph").Handle)
            fXYChart.Dock = DockStyle.Fill
            'End Form Setup

            fXYChart.Show()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "init_fXYChart error: " & ex.Message)
        End Try

    End Sub

    Private Sub init_fImage()
        Try
            'Initialise fImage instance and place into the Image Tab
            fImage = New frmImage()

            'Start Form Setup, similar code for above instances of init_fXXX()
            fImage.Tag = "4000"
            fImage.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            fImage.TopLevel = False
            fImage.Parent = FromHandle(TabCtrlGraphs.TabPages("TabImage").Handle)
            fImage.Dock = DockStyle.Fill
            'End Form Setup

            fImage.Show()

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "init_fImage error: " & ex.Message)
        End Try

    End Sub

    Private Sub generateDataGrid()
        Try
            ' Binds the last buffer; with an empty list the index passed is -1.
            fDataGrid.bindDataToGrid(_BufferList.Count - 1, True)
            fDataGrid.setColumnWidth(_NGTraceChannel.Buffer.Columns)
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "generateDataGrid error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row of buffer BufferIndex to the chart series named "ColumnName_BufferIndex" and
    ''' widens the axes to include it.
    ''' </summary>
    Private Sub addRow2XYGraph(ByVal BufferIndex As Integer, ByRef row As DataRow)
        Dim iMaxX As Integer
        Dim iMaxY1 As Integer
        Dim iMaxY2 As Integer

        Dim dBuffer As DataBuffer
        Dim Column As DataColumn
        Dim ColConf As BufferColumnConfig
        Dim i As Integer

        Try
            'if the XYGraph has not been initialised return
            If IsNothing(fXYChart) Then Return

            'if we have no rows return
            If IsNothing(row) Then Return

            ' i counts value columns only and skips the three time columns, so it indexes
            ' Buffer.Columns. The table's value columns must stay in configuration order.
            i = 0
            'for each column (except the first one), add a new point to its corresponding series (identified by ColumnName_BufferIndex)
            dBuffer = _BufferList.Item(BufferIndex)
            For Each Column In dBuffer.Table.Columns
                If String.Compare(Column.ColumnName, "PC-TimeStamp") = 0 Then
                    'do nothing
                ElseIf String.Compare(Column.ColumnName, "TimeOffset") = 0 Then
                    'do nothing
                ElseIf String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                    'do nothing
                Else
                    ColConf = _NGTraceChannel.Buffer.Columns.Item(i)
                    If ColConf.GraphAxis = GraphAxises.Y1 Or ColConf.GraphAxis = GraphAxises.Y2 Then
                        ' Need to handle inconsistent GraphAxis definition versus presence of value to display
                        ' Missing value in buffer will be manipulated through an exception (To be handled in the code below)
                        fXYChart.XYChart.Series(Column.ColumnName & "_" & BufferIndex).Points.AddXY(row(dBuffer.XValueColumn), row(Column.ColumnName))
                    End If
                    i = i + 1
                End If
            Next

            'Set the maximum value for the axis.
            iMaxX = roundUp(Val(row(dBuffer.XValueColumn)))
            fXYChart.XYChart.ChartAreas(0).AxisX.Minimum = 0
            ' The axes only grow: maximums are raised and minimums lowered, never the reverse,
            ' until clearXYGraph resets them. Example: an X value of 1234 stretches the axis to
            ' 2000 through roundUp.
            If fXYChart.XYChart.ChartAreas(0).AxisX.Maximum < iMaxX Then
                fXYChart.XYChart.ChartAreas(0).AxisX.Maximum = iMaxX
            End If

            ' When both Override and Forced are 1, the Y range is left untouched.
            If Not (_NGTraceChannel.ViewSettings.GraphY1Override = 1 And _NGTraceChannel.ViewSettings.GraphY1Forced = 1) Then
                iMaxY1 = roundUp(Convert.ToDouble(dBuffer.Y1Maximum))
                If fXYChart.XYChart.ChartAreas(0).AxisY.Maximum < iMaxY1 Then
                    fXYChart.XYChart.ChartAreas(0).AxisY.Maximum = iMaxY1
                End If
                If fXYChart.XYChart.ChartAreas(0).AxisY.Minimum > Convert.ToDouble(dBuffer.Y1Minimum) Then
                    fXYChart.XYChart.ChartAreas(0).AxisY.Minimum = Convert.ToDouble(dBuffer.Y1Minimum)
                End If
            End If

            If Not (_NGTraceChannel.ViewSettings.GraphY2Override = 1 And _NGTraceChannel.ViewSettings.GraphY2Forced = 1) Then
                iMaxY2 = roundUp(Convert.ToDouble(dBuffer.Y2Maximum))
                If fXYChart.XYChart.ChartAreas(0).AxisY2.Maximum < iMaxY2 Then
                    fXYChart.XYChart.ChartAreas(0).AxisY2.Maximum = iMaxY2
                End If
                If fXYChart.XYChart.ChartAreas(0).AxisY2.Minimum > Convert.ToDouble(dBuffer.Y2Minimum) Then
                    fXYChart.XYChart.ChartAreas(0).AxisY2.Minimum = Convert.ToDouble(dBuffer.Y2Minimum)
                End If
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "addData2XYGraph error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rounds up to a step that grows with the value: 1234 gives 2000, 150 gives 200, 15 gives 20
    ''' and 3.2 gives 4. Exact steps stay as they are, so 10 gives 10 and 1000 gives 1000. Returns
    ''' 100 if anything fails.
    ''' </summary>
    Private Function roundUp(ByVal dIn As Double) As Double
        Try
            If dIn > 1000 Then
                Return Math.Ceiling(dIn / 1000) * 1000
            ElseIf dIn > 100 Then
                Return Math.Ceiling(dIn / 100) * 100
            ElseIf dIn > 10 Then
                Return Math.Ceiling(dIn / 10) * 10
            Else
                Return Math.Ceiling(dIn)
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "roundUp error: " & ex.Message)
            Return 100
        End Try
    End Function

    ''' <summary>
    ''' Replays every row of a buffer into the chart; clearBuffers uses it to redraw the buffer it
    ''' keeps.
    ''' </summary>
    Private Sub addTable2XYGraph(ByVal BufferIndex)
        Dim iMaxX As Integer
        Dim iMaxY1 As Integer
        Dim iMaxY2 As Integer

        Dim dBuffer As DataBuffer
        Dim row As DataRow
        Dim Column As DataColumn
        Dim ColConf As BufferColumnConfig
        Dim i As Integer
        'Table is of the format: Time, Value1, Value2, ...
        'This module adds each table to one separate "series" in the Chart object.
        Try
            'if the XYGraph has not been initialised return
            If IsNothing(fXYChart) Then Return

            dBuffer = _BufferList.Item(BufferIndex)
            'for each row in the table, add a new point to the graph; message rows (Integer.MinValue in the raw table) are not drawn
            For Each row In dBuffer.Table.Rows
                If dBuffer.getRawValue(3, dBuffer.Table.Rows.IndexOf(row)) = Integer.MinValue Then Continue For

                'for each column (except the first one), add a new point to its corresponding series (identified by ColumnName_BufferIndex)
                i = 0
                For Each Column In dBuffer.Table.Columns
                    If String.Compare(Column.ColumnName, "PC-TimeStamp") = 0 Then
                        'do nothing
                    ElseIf String.Compare(Column.ColumnName, "TimeOffset") = 0 Then
                        'do nothing
                    ElseIf String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                        'do nothing
                    Else
                        ColConf = _NGTraceChannel.Buffer.Columns.Item(i)
                        If ColConf.GraphAxis = GraphAxises.Y1 Or ColConf.GraphAxis = GraphAxises.Y2 Then
                            fXYChart.XYChart.Series(Column.ColumnName & "_" & BufferIndex).Points.AddXY(row(dBuffer.XValueColumn), row(Column.ColumnName))
                        End If
                        i = i + 1
                    End If

                Next

                'Set the maximum value for the X axis.
                iMaxX = Math.Ceiling(row(dBuffer.XValueColumn) / 100) * 100
                ' The X maximum comes from the buffer's TimeMS rounded up to the next 100, e.g.
                ' 1234 gives 1300.
                iMaxX = Convert.ToInt32(Math.Ceiling(dBuffer.TimeMS / 100) * 100)
                fXYChart.XYChart.ChartAreas(0).AxisX.Minimum = 0
                If fXYChart.XYChart.ChartAreas(0).AxisX.Maximum < iMaxX Then
                    fXYChart.XYChart.ChartAreas(0).AxisX.Maximum = iMaxX
                End If
            Next

            If Not (_NGTraceChannel.ViewSettings.GraphY1Override = 1 And _NGTraceChannel.ViewSettings.GraphY1Forced = 1) Then
                ' The Y ranges are set once, after all rows, from the buffer's minimum and
                ' maximum. The maximum rounds up to the next 100, e.g. 250 gives 300.
                iMaxY1 = Convert.ToInt32(Math.Ceiling(dBuffer.Y1Maximum / 100) * 100)
                If fXYChart.XYChart.ChartAreas.Item(0).AxisY.Maximum < iMaxY1 Then
                    fXYChart.XYChart.ChartAreas.Item(0).AxisY.Maximum = iMaxY1
                End If
                If fXYChart.XYChart.ChartAreas(0).AxisY.Minimum > Convert.ToDouble(dBuffer.Y1Minimum) Then
                    fXYChart.XYChart.ChartAreas(0).AxisY.Minimum = Convert.ToDouble(dBuffer.Y1Minimum)
                End If
            End If

            If Not (_NGTraceChannel.ViewSettings.GraphY2Override = 1 And _NGTraceChannel.ViewSettings.GraphY2Forced = 1) Then
                iMaxY2 = Convert.ToInt32(Math.Ceiling(dBuffer.Y2Maximum / 100) * 100)
                If fXYChart.XYChart.ChartAreas.Item(0).AxisY2.Maximum < iMaxY2 Then
                    fXYChart.XYChart.ChartAreas.Item(0).AxisY2.Maximum = iMaxY2
                End If
                If fXYChart.XYChart.ChartAreas(0).AxisY2.Minimum > Convert.ToDouble(dBuffer.Y2Minimum) Then
                    fXYChart.XYChart.ChartAreas(0).AxisY2.Minimum = Convert.ToDouble(dBuffer.Y2Minimum)
                End If
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "addTable2XYGraph error: " & ex.Message)
        End Try

    End Sub

    Private Sub clearXYGraph(ByVal BufferIndex As Integer)
        Dim dBuffer As DataBuffer
        Dim Column As DataColumn
        Dim ColConf As BufferColumnConfig
        Dim i As Integer

        Try
            dBuffer = _BufferList.Item(BufferIndex)
            i = 0
            For Each Column In dBuffer.Table.Columns
                If String.Compare(Column.ColumnName, "PC-TimeStamp") = 0 Then
                    'do nothing
                ElseIf String.Compare(Column.ColumnName, "TimeOffset") = 0 Then
                    'do nothing
                ElseIf String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                    'do nothing
                Else
                    ColConf = _NGTraceChannel.Buffer.Columns.Item(i)
                    If ColConf.GraphAxis = GraphAxises.Y1 Or ColConf.GraphAxis = GraphAxises.Y2 Then
                        ' Near equivalent of fXYChart.XYChart.Series(Column.ColumnName & "_" & BufferIndex) = Nothing
                        fXYChart.XYChart.Series.Remove(fXYChart.XYChart.Series(Column.ColumnName & "_" & BufferIndex))
                    End If

                    i = i + 1
                End If
            Next

            ' The axes fall back to 0..10 only when no series of any buffer is left. Otherwise
            ' they keep the range of the removed data.
            If fXYChart.XYChart.Series.Count = 0 Then
                fXYChart.XYChart.ChartAreas(0).AxisX.Minimum = 0
                fXYChart.XYChart.ChartAreas(0).AxisX.Maximum = 10
                fXYChart.XYChart.ChartAreas(0).AxisY.Minimum = 0
                fXYChart.XYChart.ChartAreas(0).AxisY.Maximum = 10
                fXYChart.XYChart.ChartAreas(0).AxisY2.Minimum = 0
                fXYChart.XYChart.ChartAreas(0).AxisY2.Maximum = 10
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "clearXYGraph error: " & ex.Message)
        End Try

    End Sub

    Friend Function getValsForX(ByVal iX As Integer, ByRef tbl As DataTable) As Boolean
        Dim iIndex As Integer
        Dim bFirstRowDone As Boolean

        Try
            iIndex = 0
            ' bFirstRowDone is True until one buffer has returned a row, and False for every
            ' buffer after that.
            bFirstRowDone = True
            For Each buffer As DataBuffer In _BufferList
                If Not buffer.getDataRowForX(iX, tbl, bFirstRowDone) Then
                    ' A failing buffer is logged with its index, and the loop goes on to the next
                    ' one.
                    newLogEvent(Now, EventSeverity.WARN, "getValsForX error: failed to add row " & iIndex)
                Else
                    bFirstRowDone = False
                End If
                iIndex = iIndex + 1
            Next

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getValsForX error: " & ex.Message)
            Return False
        End Try

    End Function

    Friend Sub updateXAnnotation(ByVal iX As Integer)
        Try
            If Not IsNothing(fXYChart) Then
                ' The chart form can be moved into a floating window by a tab detach, and closing
                ' that window disposes it.
                If Not fXYChart.IsDisposed Then
                    fXYChart.drawAnnotation(iX)
                End If
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getValsForX error: " & ex.Message)
        End Try

    End Sub

    Private Sub addRow2Image(ByVal BufferIndex As Integer, ByRef row As DataRow)
        Dim vX As Decimal
        Dim vY As Decimal
        Dim vHSV As Decimal

        Dim dBuffer As DataBuffer
        Dim Column As DataColumn
        Dim ColConf As BufferColumnConfig
        Dim i As Integer

        Try
            'if the Image has not been initialised return
            If IsNothing(fImage) Then Return

            'if we have no rows return
            If IsNothing(row) Then Return

            i = 0
            'for each column (except the first one), add a new point to its corresponding series (identified by ColumnName_BufferIndex)
            dBuffer = _BufferList.Item(BufferIndex)
            ' When ImageSupport is off, this row adds no image point at all.
            If dBuffer.ImageSupport Then
                For Each Column In dBuffer.Table.Columns
                    If String.Compare(Column.ColumnName, "PC-TimeStamp") = 0 Then
                        'do nothing
                    ElseIf String.Compare(Column.ColumnName, "TimeOffset") = 0 Then
                        'do nothing
                    ElseIf String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                        'do nothing
                    Else
                        ColConf = _NGTraceChannel.Buffer.Columns.Item(i)

                        ' A role with no column keeps its value at 0. When several columns share a
                        ' role, the last one wins.
                        If ColConf.ImageRole = ImageRoles.X Then
                            vX = row(Column.ColumnName)
                        ElseIf ColConf.ImageRole = ImageRoles.Y Then
                            vY = row(Column.ColumnName)
                        ElseIf ColConf.ImageRole = ImageRoles.HSV Then
                            vHSV = row(Column.ColumnName)
                        End If

                        i = i + 1
                    End If
                Next

                fImage.addDataPoint(vX, vY, vHSV)
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "addRow2Image error: " & ex.Message)
        End Try
    End Sub

    Private Sub addTable2Image(ByVal BufferIndex As Integer)
        Dim vX As Decimal
        Dim vY As Decimal
        Dim vHSV As Decimal

        Dim dBuffer As DataBuffer
        Dim row As DataRow
        Dim Column As DataColumn
        Dim ColConf As BufferColumnConfig
        Dim i As Integer
        'Table is of the format: Time, Value1, Value2, ...
        'This module adds each table to one separate "series" in the Chart object.
        Try
            'if the Image has not been initialised return
            If IsNothing(fImage) Then Return

            dBuffer = _BufferList.Item(BufferIndex)
            'for each row in the table, add a new point to the graph; message rows (Integer.MinValue in the raw table) are not drawn
            For Each row In dBuffer.Table.Rows
                If dBuffer.getRawValue(3, dBuffer.Table.Rows.IndexOf(row)) = Integer.MinValue Then Continue For

                'for each column (except the first one), add a new point to its corresponding series (identified by ColumnName_BufferIndex)
                i = 0
                If dBuffer.ImageSupport Then
                    For Each Column In dBuffer.Table.Columns
                        If String.Compare(Column.ColumnName, "PC-TimeStamp") = 0 Then
                            'do nothing
                        ElseIf String.Compare(Column.ColumnName, "TimeOffset") = 0 Then
                            'do nothing
                        ElseIf String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                            'do nothing
                        Else
                            ColConf = _NGTraceChannel.Buffer.Columns.Item(i)
                            If ColConf.ImageRole = ImageRoles.X Then
                                vX = row(Column.ColumnName)
                            ElseIf ColConf.ImageRole = ImageRoles.Y Then
                                vY = row(Column.ColumnName)
                            ElseIf ColConf.ImageRole = ImageRoles.HSV Then
                                vHSV = row(Column.ColumnName)
                            End If
                            i = i + 1
                        End If
                    Next

                    fImage.addDataPoint(vX, vY, vHSV)
                End If

            Next

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "addTable2Image error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' DoDragDrop blocks until the drag ends; QueryContinueDrag performs the actual detach.
    ''' </summary>
    Private Sub TabCtrlGraphs_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TabCtrlGraphs.MouseMove
        'Note: this will support only for the currently selected tab
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'If the user drag the tab using the right Mouse-Button, then Drag&Drop to detach the tab to a new window
            TabCtrlGraphs.DoDragDrop(TabCtrlGraphs.SelectedTab, DragDropEffects.Move)

        End If
    End Sub

    Private Sub TabCtrlGraphs_GiveFeedback(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs) Handles TabCtrlGraphs.GiveFeedback
        ' The default drag cursors are turned off so the cursor set in QueryContinueDrag is shown.
        e.UseDefaultCursors = False
    End Sub

    ''' <summary>
    ''' Called repeatedly during the drag. Once the right button is released, the drag is cancelled,
    ''' so no drop target receives the tab, and the page's form is moved into a new floating window
    ''' instead.
    ''' </summary>
    Private Sub TabCtrlGraphs_QueryContinueDrag(sender As Object, e As System.Windows.Forms.QueryContinueDragEventArgs) Handles TabCtrlGraphs.QueryContinueDrag
        Try
            'To validate the Detach condition: Mouse right button released
            If Not (Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Right) Then
                'Mouse Right button released so continue the Detach process
                e.Action = DragAction.Cancel

                'Create the new Window
                Dim WinFloating As New frmFloatingWindow()
                With WinFloating
                    .Size = New Size(660, 360)
                    .Icon = modDeclarations.DisplayIcon
                    .StartPosition = FormStartPosition.Manual
                    ' The window opens where the mouse button was released.
                    .Location = Windows.Forms.Control.MousePosition
                End With
                'Define the config for the new Window containing the detached tab
                'Take the selected tab, read if the control panel is GridView or Chart and delete them in the tab
                For Each ctrl In TabCtrlGraphs.SelectedTab.Controls
                    Dim sParentText As String
                    If ctrl.GetType Is frmDataGrid.GetType Then
                        ' The tab page caption, e.g. "XY graph", becomes the window title.
                        sParentText = ctrl.Parent.Text
                        'Link the control (DatagridView) to the new Window
                        ctrl.Parent = FromHandle(WinFloating.Handle)
                        WinFloating.Text = sParentText

                    ElseIf ctrl.GetType Is frmXYChart.GetType Then
                        sParentText = ctrl.Parent.Text
                        'Link the control (Chart) to the new Window
                        ctrl.Parent = FromHandle(WinFloating.Handle)
                        WinFloating.Text = sParentText
                        ' The tag has the form "XYChart:<TabIndex>:<caption>", e.g. "XYChart:1:XY
                        ' graph".
                        WinFloating.Tag = "XYChart:" & TabCtrlGraphs.SelectedTab.TabIndex & ":" & sParentText

                    ElseIf ctrl.GetType Is frmImage.GetType Then
                        sParentText = ctrl.Parent.Text
                        'Link the control (Image) to the new Window
                        ctrl.Parent = FromHandle(WinFloating.Handle)
                        WinFloating.Text = sParentText
                    End If
                Next

                TabCtrlGraphs.TabPages.Remove(TabCtrlGraphs.SelectedTab)
                WinFloating.Show()

                Me.Cursor = Cursors.Default
            Else
                'Mouse Right button still pressed down
                e.Action = DragAction.Continue
                'Change the cursor to indicate is can't Drop here
                Me.Cursor = Cursors.Help
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "TabCtrlGraphs_QueryContinueDrag error: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "SET CONFIGURATION"
    Friend Function setConfig(ByRef Config As NGTraceConfig) As Boolean
        Try
            ' Columns are defined only while no buffer exists, so stored buffers keep the layout
            ' they were created with. Later calls only replace the channel.
            If _BufferList.Count = 0 Then 'no need to redefine the columns while we have buffers configured
                'Read Buffer format from PG5 file
                Select Case Config.Buffer.Type
                    Case BufferTypes.Standard
                        Dim sNGTDFileName As String
                        'Load application configuration
                        sNGTDFileName = frmControl.SearchNGTFile(Config.DataBlock.ApplicationKey)
                        If Not frmControl.Cryptology.ReadNGTDFile(sNGTDFileName, Config) Then
                            'failed to read the file
                            Config.Enabled = False
                            ' After a failed read the config is disabled, so the method returns
                            ' False and _ConfigIsSet becomes False. The name and header key are
                            ' still set below.
                            MessageBox.Show("Failed to read Standard Buffer Configuration." & vbCrLf & vbCrLf & _
                                            "Do you have sufficient user level to read this buffer?", DisplayName, _
                                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If

                        Config.Name = Config.Buffer.Title
                        Config.Buffer.HeaderKey = Config.DataBlock.ApplicationKey

                        ' The header key is compared without regard to case.
                        If String.Compare(Config.Buffer.HeaderKey, "BEVT", True) = 0 Then
                            newLogEvent(Now, EventSeverity.INFO, "Binary Event buffer is connected: start loading PG5 symbols")
                            frmControl.parseSymbolFile(Path.GetDirectoryName(modDeclarations.SettingFileName))
                        End If
                        ' Standard and public buffers keep only the data grid tab; user buffers
                        ' keep all three tabs.
                        removedUnusedTabs(False, True, True)
                    Case BufferTypes.User
                        'do nothing
                    Case BufferTypes.Public
                        frmControl.SearchTextFiles(Path.GetDirectoryName(modDeclarations.SettingFileName))
                        frmControl.DefinePubEventConfig(Config)
                        removedUnusedTabs(False, True, True)
                End Select
            End If

            _NGTraceChannel = Config
            fDataGrid.setViewConfig(_NGTraceChannel)

            ' _ConfigIsSet mirrors Config.Enabled, and addBuffer creates buffers only while it is
            ' True.
            _ConfigIsSet = Config.Enabled
            txbContainerName.Text = _NGTraceChannel.Name & " (" & _NGTraceChannel.PCD.SystemName & " FW " & _NGTraceChannel.PCD.Firmware & ")"

            Return _ConfigIsSet
        Catch ex As Exception
            ' Exceptions return False without a log entry.
            Return False
        End Try
    End Function

    Private Sub removedUnusedTabs(ByVal bDataGrid As Boolean, ByVal bXYChart As Boolean, ByVal bImage As Boolean)
        Try
            ' Errors such as a page that is already gone are swallowed.
            If bDataGrid Then TabCtrlGraphs.TabPages.Remove(TabCtrlGraphs.TabPages("TabDataGrid"))
            If bXYChart Then TabCtrlGraphs.TabPages.Remove(TabCtrlGraphs.TabPages("TabXYGraph"))
            If bImage Then TabCtrlGraphs.TabPages.Remove(TabCtrlGraphs.TabPages("TabImage"))
        Catch ex As Exception
            'no action
        End Try

    End Sub

#End Region

#Region "HANDLE BUFFER"
    Friend Function addBuffer(ByVal sReason As String) As Boolean
        Try
            ' Without an enabled configuration, no buffer is created and False is returned.
            If _ConfigIsSet Then
                Dim dbuffer As New DataBuffer(_NGTraceChannel.Buffer.Columns.Count, Now, sReason)
                dbuffer.SetConfig(_NGTraceChannel)
                If addBuffer(_NGTraceChannel, dbuffer) Then
                    setGUIBufferNbr()
                    Return True
                End If
            End If
            setGUIBufferNbr()
            Return False
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "addBuffer error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function addBuffer(ByRef Config As NGTraceConfig, newBuffer As DataBuffer) As Boolean
        Try
            ' At most 10 buffers are kept; an 11th is refused and logged.
            If _BufferList.Count < 10 Then
                _BufferList.Add(newBuffer)
                generateDataGrid()
                fXYChart.generateXYGraph(_NGTraceChannel, _BufferList)
                fImage.defineImage(255, 255, 2, 2)
            Else
                newLogEvent(Now, EventSeverity.ERRO, "addBuffer error: Limit of 10 buffers reached!")
                Return False
            End If
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "addBuffer error: " & ex.Message)
            Return False
        Finally
            setGUIBufferNbr()
        End Try


    End Function

    Friend Function selectLastBuffer() As Boolean
        Try
            fDataGrid.selectLastBuffer()
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "selectActiveBuffer error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub setGUIBufferNbr()
        Try
            ' The count turns red once the 10-buffer limit is reached.
            If _BufferList.Count < 10 Then
                lblBufferNbr.Text = _BufferList.Count
                lblBufferNbr.ForeColor = Color.Blue
            Else
                lblBufferNbr.Text = _BufferList.Count
                lblBufferNbr.ForeColor = Color.Red
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "setGUIBufferNbr error: " & ex.Message)
        End Try

    End Sub

#End Region

#Region "HANDLE DATA"
    ''' <summary>
    ''' Data is taken only when Config.DataBlock.Address equals this container's address. Must run
    ''' on the UI thread, because it updates the grid, chart and image forms directly.
    ''' </summary>
    Friend Function newData(ByRef Config As NGTraceConfig, ByRef Data As List(Of Integer)) As Boolean
        Try
            'Adds a new value set to the existing buffer
            'Check if buffer is full and if so, adding new value to it is not allowed (UI shall prevent this event)
            'START ---------------------------------------------------------------------------
            'this bit of code may no longer be necessary
            If Me.InvokeRequired Then
                MsgBox("invokerequired !")
            End If
            'END -----------------------------------------------------------------------------

            'check if Cfg is really for this instance of container. If not exit function
            If Config.DataBlock.Address <> _NGTraceChannel.DataBlock.Address Then Return False

            Dim iLastBuffer As Integer
            Dim iRecLenghtElmnts As Integer
            Dim iRecNbr As Integer
            Dim iColNbr As Integer
            Dim iNewValue As Integer

            ' Records always go into the last buffer in the list. With no buffer at all, nothing
            ' is stored. If the last buffer's value count differs from the configured column
            ' count, the data is not stored either.
            If _BufferList.Count > 0 Then
                'check if a buffer has to be created
                iLastBuffer = _BufferList.Count - 1

                'check if buffer is full...
                If _BufferList.Item(iLastBuffer).BufferFull Then
                    'msgbox ...buffer is full
                    newLogEvent(Now, EventSeverity.WARN, "newData failed: Buffer is full")
                    Return False
                End If

                'check if there is a value to add. Check if the buffer setup is screwed  
                If _BufferList.Item(iLastBuffer).ValueNbr = _NGTraceChannel.Buffer.Columns.Count Then

                    'READ FROM CHANNEL DESCRIPTOR
                    iRecLenghtElmnts = _NGTraceChannel.DataBlock.EffRecordLength                                'length to be read from raw data

                    'READ FROM DATA
                    iRecNbr = Data.Count / iRecLenghtElmnts

                    'READ FROM BUFFER SETTING
                    iColNbr = _NGTraceChannel.Buffer.Columns.Count

                    ' iRecNbr expects Data to hold whole records, e.g. 30 elements with
                    ' EffRecordLength 10 give 3 records. An EffRecordLength of 0 makes the
                    ' conversion to Integer overflow, which ends in the catch and returns False.
                    For iRec = 0 To iRecNbr - 1 'par record
                        Dim lstNewValues As New List(Of Integer)
                        lstNewValues.Clear()
                        'Read new value per value
                        For Each column As BufferColumnConfig In _NGTraceChannel.Buffer.Columns
                            Dim iElmntPos As Integer
                            iElmntPos = column.ElementPos
                            ' Each record occupies EffRecordLength elements of Data, so this
                            ' column's element for record iRec sits at ElementPos + iRec *
                            ' EffRecordLength. Example: ElementPos 3 in record 2 with a length of
                            ' 10 is element 23.
                            iNewValue = getVal(Data.Item(iElmntPos + (iRec * _NGTraceChannel.DataBlock.EffRecordLength)), column.DataPos, column.ValueSize)
                            lstNewValues.Add(iNewValue)
                            If column.DisplayFormat = DisplayFormat.ASCII0 Or column.DisplayFormat = DisplayFormat.Bytes0 Then
                                ' Text and byte columns span several elements. The first element
                                ' is read above, then StringLenght0 \ 4 - 1 further whole DWords
                                ' follow it. Example: StringLenght0 = 16 gives loopnbr 2, so
                                ' elements ElementPos+1 to ElementPos+3 are added, four DWords in
                                ' all. A length below 8 adds none.
                                Dim loopnbr As Integer = _NGTraceChannel.DataBlock.StringLenght0 \ 4 - 2
                                Dim jj As Integer = 0
                                For jj = 0 To loopnbr
                                    iNewValue = getVal(Data.Item(iElmntPos + 1 + jj + (iRec * _NGTraceChannel.DataBlock.EffRecordLength)), 0, ValueSizes.DWord)
                                    lstNewValues.Add(iNewValue)
                                Next
                            ElseIf column.DisplayFormat = DisplayFormat.ASCII1 Or column.DisplayFormat = DisplayFormat.Bytes1 Then
                                ' Same rule as for StringLenght0, here with StringLenght1; the two
                                ' blocks below use StringLenght2 and StringLenght3.
                                Dim loopnbr As Integer = _NGTraceChannel.DataBlock.StringLenght1 \ 4 - 2
                                Dim jj As Integer = 0
                                For jj = 0 To loopnbr
                                    iNewValue = getVal(Data.Item(iElmntPos + 1 + jj + (iRec * _NGTraceChannel.DataBlock.EffRecordLength)), 0, ValueSizes.DWord)
                                    lstNewValues.Add(iNewValue)
                                Next
                            ElseIf column.DisplayFormat = DisplayFormat.ASCII2 Or column.DisplayFormat = DisplayFormat.Bytes2 Then
                                Dim loopnbr As Integer = _NGTraceChannel.DataBlock.StringLenght2 \ 4 - 2
                                Dim jj As Integer = 0
                                For jj = 0 To loopnbr
                                    iNewValue = getVal(Data.Item(iElmntPos + 1 + jj + (iRec * _NGTraceChannel.DataBlock.EffRecordLength)), 0, ValueSizes.DWord)
                                    lstNewValues.Add(iNewValue)
                                Next
                            ElseIf column.DisplayFormat = DisplayFormat.ASCII3 Or column.DisplayFormat = DisplayFormat.Bytes3 Then
                                Dim loopnbr As Integer = _NGTraceChannel.DataBlock.StringLenght3 \ 4 - 2
                                Dim jj As Integer = 0
                                For jj = 0 To loopnbr
                                    iNewValue = getVal(Data.Item(iElmntPos + 1 + jj + (iRec * _NGTraceChannel.DataBlock.EffRecordLength)), 0, ValueSizes.DWord)
                                    lstNewValues.Add(iNewValue)
                                Next
                            End If
                        Next

                        ' lstNewValues holds one entry per plain column, plus the extra DWords of
                        ' every text or byte column.
                        _BufferList.Item(iLastBuffer).AddRecordRaw(-1, lstNewValues)

                        'IF FORM IS VISIBLE, update DGV before exiting
                        fDataGrid.updateDGVSelection()  'update visibility of last line, independently of any new row to be added
                        ' Chart and image get each record as soon as it is stored, so they stay in
                        ' step with the grid.
                        addRow2XYGraph(iLastBuffer, _BufferList.Item(iLastBuffer).LastRow)
                        addRow2Image(iLastBuffer, _BufferList.Item(iLastBuffer).LastRow)

                    Next
                    Return True
                End If
            End If
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "newData error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False when there is no buffer to hold the message, or when the last buffer is full
    ''' or does not match the configured column count.
    ''' </summary>
    Friend Function newMessage(ByRef Config As NGTraceConfig, ByVal sMessage As String) As Boolean
        Try
            'Adds a new value set to the existing buffer
            'Check if buffer is full and if so, adding new value to it is not allowed (UI shall prevent this event)
            'check if Cfg is really for this instance of container. If not exit function

            'START ---------------------------------------------------------------------------
            'this bit of code may no longer be necessary
            If Me.InvokeRequired Then
                MsgBox("invokerequired !")
            End If
            'END -----------------------------------------------------------------------------

            If Config.DataBlock.Address <> _NGTraceChannel.DataBlock.Address Then Return False

            Dim iLastBuffer As Integer

            If _BufferList.Count > 0 Then
                'check if the an existing message buffer can be used
                iLastBuffer = _BufferList.Count - 1

                'check if buffer is full...
                If _BufferList.Item(iLastBuffer).BufferFull Then
                    'msgbox ...buffer is full
                    newLogEvent(Now, EventSeverity.WARN, "newMessage failed: Buffer is full")
                    Return False
                End If

                If _BufferList.Item(iLastBuffer).ValueNbr = _NGTraceChannel.Buffer.Columns.Count Then
                    _BufferList.Item(iLastBuffer).AddMessageRecord(-1, _NGTraceChannel.Buffer.Columns.Count, sMessage)
                    Return True
                End If

            End If

            Return False

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "newMessage error: " & ex.Message)
            Return False
        End Try
    End Function

    Friend Function newImportData(ByRef Config As NGTraceConfig, ByRef sData As List(Of String)) As Boolean
        Try
            'Adds a new value set to the existing buffer
            'Check if buffer is full and if so, adding new value to it is not allowed (UI shall prevent this event)
            'check if Cfg is really for this instance of container. If not exit function

            'START ---------------------------------------------------------------------------
            'this bit of code may no longer be necessary
            If Me.InvokeRequired Then
                MsgBox("invokerequired !")
            End If
            'END -----------------------------------------------------------------------------

            If Config.DataBlock.Address <> _NGTraceChannel.DataBlock.Address Then Return False

            Dim iLastBuffer As Integer

            If _BufferList.Count > 0 Then
                'check if the an existing message buffer can be used
                iLastBuffer = _BufferList.Count - 1
                Dim iNbrItems As Integer
                Dim iNbrRecords As Integer
                Dim iTimestamp As Integer
                Dim lstTempString As List(Of String)
                Dim sTempValue As String
                Dim i As Integer
                Dim j As Integer

                If _BufferList.Item(iLastBuffer).ValueNbr = _NGTraceChannel.Buffer.Columns.Count Then

                    ' Each imported record has two leading time cells followed by one cell per
                    ' value column, hence the column count plus 2.
                    iNbrItems = _NGTraceChannel.Buffer.Columns.Count + 2        'nbr of elements per record

                    ' sData holds whole records back to back. Example: 100 rows of 5 value columns
                    ' arrive as 700 strings, giving 100 records.
                    iNbrRecords = sData.Count / iNbrItems  'nbrItems * nbrRecords = total nbr of items

                    For i = 0 To iNbrRecords - 1 'par record
                        lstTempString = New List(Of String)
                        lstTempString.Clear()

                        'Read new value per value
                        For j = 0 To iNbrItems - 1

                            ' Cell 0 is skipped and cell 1 is taken as the time stamp below; only
                            ' cells from index 2 onwards are values.
                            If j > 1 Then
                                sTempValue = sData(i * iNbrItems + j)
                                lstTempString.Add(sTempValue)
                            End If
                        Next
                        ' The implicit string conversion throws on a non-numeric cell. That ends
                        ' this block in the catch with False and a log entry.
                        iTimestamp = sData(i * iNbrItems + 1)

                        Dim bMessage As Boolean = False
                        'Check for Messages
                        Dim sTest As String
                        If lstTempString.Count > 1 Then
                            sTest = lstTempString(1)
                        Else
                            sTest = "---"
                        End If
                        ' A record counts as a message when its second value cell holds "---" or
                        ' it has fewer than two values. The first value is then the message text.
                        ' ImportFileRawData comes from the RawExport key of the imported
                        ' configuration and picks AddRecordIntString for files exported with raw
                        ' values.
                        If String.Compare(sTest, "---") = 0 Then
                            'this is a Message
                            _BufferList.Item(iLastBuffer).AddMessageRecord(iTimestamp, lstTempString.Count, lstTempString(0))
                            bMessage = True
                        ElseIf _NGTraceChannel.Buffer.ImportFileRawData = 0 Then
                            'this is a string value
                            _BufferList.Item(iLastBuffer).AddRecordString(iTimestamp, lstTempString)
                        Else
                            'this is a string value
                            _BufferList.Item(iLastBuffer).AddRecordIntString(iTimestamp, lstTempString)
                        End If


                        'IF FORM IS VISIBLE, update DGV before exiting
                        fDataGrid.updateDGVSelection()  'update visibility of last line, independently of any new row to be added
                        ' Messages are not drawn on the chart or the image.
                        If Not bMessage Then
                            If IsNothing(_BufferList.Item(iLastBuffer).LastRow) Then
                                newLogEvent(Now, EventSeverity.ERRO, "newData error: No data was added")
                            Else
                                addRow2XYGraph(iLastBuffer, _BufferList.Item(iLastBuffer).LastRow)
                                addRow2Image(iLastBuffer, _BufferList.Item(iLastBuffer).LastRow)
                            End If
                        End If
                    Next
                    Return True
                End If
            End If

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "newImportData error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Pos counts in units of Size, so positions 0-31 for Bit, 0-7 for Nibble, 0-3 for Byte_ and
    ''' 0-1 for Word cover one 32-bit element. Example: with &amp;H12345678, Byte_ at pos 1 gives
    ''' &amp;H56 and Word at pos 1 gives &amp;H1234.
    ''' </summary>
    Private Function getVal(iElement As Integer, iPos As Integer, Size As ValueSizes) As Integer
        'This function extracts a value from an element, at a specific pos and of a specific Size
        Try
            Dim iTemp As Integer
            Dim iReturn As Integer = 0
            Select Case Size
                Case ValueSizes.Bit
                    ' The right shift of an Integer copies the sign bit, but the mask removes
                    ' those copied bits, so sub-fields always come back non-negative. DWord
                    ' returns the element unchanged, sign included.
                    iTemp = iElement >> iPos
                    iReturn = iTemp And &H1
                Case ValueSizes.Nibble
                    iTemp = iElement >> iPos * 4
                    iReturn = iTemp And &HF
                Case ValueSizes.Byte_
                    iTemp = iElement >> iPos * 8
                    iReturn = iTemp And &HFF
                Case ValueSizes.Word
                    iTemp = iElement >> iPos * 16
                    iReturn = iTemp And &HFFFF
                Case ValueSizes.DWord
                    iReturn = iElement
                ' An unknown size yields 0 instead of an error.
                Case Else
                    Return 0
            End Select
            Return iReturn
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getVal error: " & ex.Message)
            Return 0
        End Try

    End Function

#End Region

#Region "CLEAR SETTING AND BUFFERS"

    ''' <summary>
    ''' iKeepThisBuffer of 0 or more keeps that index, -1 keeps the first buffer if there is one,
    ''' and anything below -1 keeps none. An index beyond the list throws and returns False.
    ''' </summary>
    Friend Function clearBuffers(ByVal iKeepThisBuffer As Integer) As Boolean
        'if iKeepThisBuffer >= 0 then this buffer is kept
        'is iKeepThisBuffer = -1 then keep the Remanent buffer 
        Try
            Dim i As Integer
            Dim iRemanentBuffer As Integer
            Dim RemanentBuffer As DataBuffer
            'Deleting all buffer content


            'Identify which buffer shall be kept
            If iKeepThisBuffer >= 0 Then
                iRemanentBuffer = iKeepThisBuffer
            ElseIf iKeepThisBuffer = -1 Then
                iRemanentBuffer = getRemanentBufferIndex()
            Else
                iRemanentBuffer = -1
            End If

            'keep the identified buffer
            If iRemanentBuffer > -1 Then
                RemanentBuffer = _BufferList.Item(iRemanentBuffer)
            Else
                RemanentBuffer = Nothing
            End If

            'clear the XYChart from the buffers to be removed
            For i = 0 To _BufferList.Count - 1
                ' Series must be removed while the list still holds every buffer, because
                ' clearXYGraph looks each one up by its index.
                clearXYGraph(i)
            Next

            'clearing the Image
            fImage.clearImage()

            'clear all buffers, except the keeped (remanent) one
            For i = 0 To _BufferList.Count - 1
                If i <> iRemanentBuffer Then
                    _BufferList.Item(i).ClearRows()
                    'Note: The clearRows Function shall not anymore stop the Runmode
                End If
            Next

            'clear the bufferList
            _BufferList.Clear()

            If iRemanentBuffer > -1 Then
                'restore the remaning buffer
                _BufferList.Add(RemanentBuffer)
                ' The kept buffer returns as index 0, so the chart is rebuilt and its rows are
                ' drawn again under the new index.
                generateDataGrid()
                fXYChart.generateXYGraph(_NGTraceChannel, _BufferList)
                addTable2XYGraph(0)
                addTable2Image(0)
            Else
                'nothing to do all buffers are cleared
            End If

            setGUIBufferNbr()

            newLogEvent(Now, EventSeverity.INFO, "Finished clearing buffers")
            frmControl.setAppStatus(MessageTypes.Normal, "Buffers cleared")

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "clearBuffers error: " & ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "EXPORT BUFFERS"

    Friend Function exportBuffers(ByVal iSelection As Integer, ByVal sName As String) As Boolean
        'this function will export one table to ONE excel book sheet.
        Try
            If _BufferList.Count > 0 Then
                Dim sFileName As String

                ' A non-empty sName skips both the dialog and the .xlsx check.
                If sName.Length > 0 Then
                    sFileName = sName
                Else
                    ' The template-based name only presets the dialog; the user can still change
                    ' it.
                    If _NGTraceChannel.ExportFileTemplate.Length > 0 Then
                        SaveFileDialogExport.FileName = _NGTraceChannel.getExportFileName
                    End If
                    Dim Result As DialogResult = SaveFileDialogExport.ShowDialog()
                    Dim sExtension As String
                    If Result = Windows.Forms.DialogResult.OK Then
                        sFileName = SaveFileDialogExport.FileName
                        'Check file extension first
                        sExtension = Path.GetExtension(sFileName).ToLower()
                        ' Only .xlsx is accepted, matching the workbook format used by SaveAs.
                        If String.Compare(sExtension, ".xlsx") <> 0 Then
                            MessageBox.Show("File extension '" & sExtension & "' is not supported for export", _
                                            DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If

                Return exportBuffersToExcel(iSelection, sFileName)
            Else
                MessageBox.Show("No data to export", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "exportBuffer error: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function exportBuffersToExcel(ByVal iSelection As Integer, ByVal sFileName As String) As Boolean
        Try
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim iBufferIndex As Integer
            Dim iSheetIndex As Integer
            Dim lstSheet As List(Of String)
            Dim sSheet As String

            newLogEvent(Now, EventSeverity.INFO, "Start exporting file to '" & sFileName & "'")
            frmControl.setAppStatus(MessageTypes.Normal, "Exporting buffer data...")

            'initialise the excel file
            xlApp = CreateObject("Excel.application")
            ' With alerts off, SaveAs replaces an existing file and the sheet deletions go through
            ' without asking the user.
            xlApp.DisplayAlerts = False
            xlWorkBook = xlApp.Workbooks.Add(misValue)

            'Define the configuration sheet
            xlWorkSheet = xlWorkBook.Sheets(1)
            ' Sheet 1 always holds the configuration. Buffer n goes to sheet n + 2 named
            ' "Buffer_n", which is the name importBuffersFromExcel looks for.
            xlWorkSheet.Name = "Configuration"
            iSheetIndex = 1
            writeConfigurationToExcel(xlWorkSheet)

            If iSelection < 0 Then

                'export all buffers
                For Each buffer In _BufferList
                    iSheetIndex = iSheetIndex + 1

                    If iSheetIndex > 1 Then
                        ' Each new sheet is placed after the previous one, so sheet indexes follow
                        ' buffer order.
                        xlWorkBook.Sheets.Add(After:=xlWorkBook.Worksheets(iSheetIndex - 1))
                    End If

                    iBufferIndex = iSheetIndex - 2
                    xlWorkSheet = xlWorkBook.Sheets(iSheetIndex)
                    xlWorkSheet.Name = "Buffer_" & iBufferIndex
                    writeDataBufferToExcel(xlWorkSheet, buffer, iBufferIndex)
                Next
            Else
                If iSelection < _BufferList.Count Then
                    'only selected buffer is exported
                    iSheetIndex = iSheetIndex + 1

                    If iSheetIndex > 1 Then
                        xlWorkBook.Sheets.Add(After:=xlWorkBook.Worksheets(iSheetIndex - 1))
                    End If

                    ' A single exported buffer is always named Buffer_0, whatever its index in the
                    ' list, so an import brings it back as the first imported buffer. An
                    ' iSelection at or beyond the buffer count leaves only the configuration
                    ' sheet.
                    iBufferIndex = 0
                    xlWorkSheet = xlWorkBook.Sheets(iSheetIndex)
                    xlWorkSheet.Name = "Buffer_" & iBufferIndex
                    writeDataBufferToExcel(xlWorkSheet, _BufferList(iSelection), iBufferIndex)

                End If
            End If

            'the remaining worksheets will be deleted
            lstSheet = New List(Of String)
            ' Names are collected first and deleted afterwards, so the Sheets collection is not
            ' changed while it is being enumerated. This removes any default sheets the new
            ' workbook came with.
            For Each sheet In xlWorkBook.Sheets
                lstSheet.Add(sheet.Name)
            Next
            For Each sSheet In lstSheet
                If String.Compare("Configuration", sSheet, True) = 0 Or sSheet.StartsWith("Buffer_") Then
                    'keep this sheet
                Else
                    'deleting this sheet
                    xlWorkBook.Sheets(sSheet).Delete
                End If
            Next

            Try
                ' 51 is the Excel file format for an .xlsx workbook, and the seventh argument, 3,
                ' is the exclusive access mode.
                xlWorkBook.SaveAs(sFileName, 51, misValue, misValue, misValue, misValue, 3, misValue, misValue, misValue, misValue, misValue)
            Catch ex As Exception
                newLogEvent(Now, EventSeverity.ERRO, "exportBuffer save error: " & ex.Message)
                MessageBox.Show("Error while saving file '" & sFileName & "':" & vbCrLf & ex.Message, DisplayName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            xlWorkBook.Close(True, misValue, misValue)
            xlApp.Quit()

            ' References are released from worksheet up to application, so the Excel process can
            ' end once the last one is gone.
            releaseObject(xlWorkSheet)
            releaseObject(xlWorkBook)
            releaseObject(xlApp)

            newLogEvent(Now, EventSeverity.INFO, "File export to '" & sFileName & "' finished")
            frmControl.setAppStatus(MessageTypes.Normal, "Export done")

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "exportBuffer error: " & ex.Message)
            ' Excel is ended here too, so a failed export leaves no Excel process behind.
            If xlApp IsNot Nothing Then
                xlApp.Quit()
                releaseObject(xlApp)
            End If
            Return False
        End Try
    End Function

    Private Function writeConfigurationToExcel(ByRef xlWorkSheet As Object) As Boolean
        Try
            Dim iRow, iOffset, iColIdx As Integer
            Dim sValue As String
            Dim BufferCfg As BufferConfig = _NGTraceChannel.Buffer

            'write file header and buffer information
            newLogEvent(Now, EventSeverity.INFO, "Start export of buffer configuration for " & BufferCfg.Title)

            iRow = 1
            xlWorkSheet.Cells(iRow, 1) = DisplayName & " configuration for " & BufferCfg.Title
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "File created by " & DisplayName & " version " & DisplayVersion
            iRow = iRow + 1
            ' The apostrophe makes Excel store "---" as text; readers see the cell value without
            ' it.
            xlWorkSheet.Cells(iRow, 1) = "'---"

            iRow = iRow + 1
            ' readConfigurationFromExcel looks for this marker and the three keys below only in
            ' rows 1 to 10.
            xlWorkSheet.Cells(iRow, 1) = "[NGTrace]"
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Version"
            xlWorkSheet.Cells(iRow, 2) = 4
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "UserBuffer"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.Type
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "RawExport"
            xlWorkSheet.Cells(iRow, 2) = _NGTraceChannel.ExportRawData


            'write user buffer definitions
            iRow = iRow + 1
            ' readConfigurationFromExcel reads the 31 rows after this marker, so every key written
            ' below, through "Column", must land within them. For a user buffer, "Column" ends up
            ' on row 28.
            xlWorkSheet.Cells(iRow, 1) = "[USER_BUFFER]"
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Title"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.Title
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "HeaderKey"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.HeaderKey
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "HeaderType"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.HeaderType
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "StartReg"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.StartMedia.FullAddress

            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "RecordInterval"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.RecordIntervalMS
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "RecordChange"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.RecordDelta
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "RecordMemory"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.RecordMemory
            iRow = iRow + 1
            ' The key is spelled "RecordLenght" on both sides; the reader matches "recordlenght".
            xlWorkSheet.Cells(iRow, 1) = "RecordLenght"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.RecordLength
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "RecordNumber"
            xlWorkSheet.Cells(iRow, 2) = BufferCfg.RecordNumber

            iRow = iRow + 1
            ' An empty name cell is skipped by the reader, which ignores names of length 0.
            xlWorkSheet.Cells(iRow, 1) = ""

            iRow = iRow + 1
            If BufferCfg.Type = BufferTypes.User Then
                xlWorkSheet.Cells(iRow, 1) = "RecordEnable"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.AddrRecordEnable.FullAddress
                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "RecordCommand"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.AddrRecordCmd.FullAddress

                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "ClearBuf"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.AddrClearCommand.FullAddress
                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "SerialNr"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.AddrSerialNumer.FullAddress
                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "CloseNgt"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.AddrNGTRCommand.FullAddress

                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "EditDataReg"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.AddrEditDataReg.FullAddress
                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "GraphXLabel"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.GraphXLabel
                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "GraphY1Label"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.GraphY1Label
                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "GraphY2Label"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.GraphY2Label

                iRow = iRow + 1
                xlWorkSheet.Cells(iRow, 1) = "Column"
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.Columns.Count
                ' Column entries go directly below the "Column" row, starting with Column1, which
                ' is where the reader starts its column read.
                iOffset = iRow

                'write column configuration
                iColIdx = 1
                For Each extColumn As BufferColumnConfig In BufferCfg.Columns
                    ' createColumn turns a column configuration into the cell text that the import
                    ' passes to readColumn.
                    sValue = _NGTraceChannel.createColumn(extColumn)
                    xlWorkSheet.Cells(iColIdx + iOffset, 1) = "Column" & iColIdx
                    xlWorkSheet.Cells(iColIdx + iOffset, 2) = sValue
                    iColIdx = iColIdx + 1
                Next
            Else
                'only insert a reference to the automatically generated Buffer
                xlWorkSheet.Cells(iRow, 1) = "Column"
                ' For standard and public buffers only the column count is written. On import, a
                ' standard buffer's columns are loaded again from the NGTD file found by
                ' HeaderKey.
                xlWorkSheet.Cells(iRow, 2) = BufferCfg.Columns.Count
            End If

            newLogEvent(Now, EventSeverity.INFO, "Buffer configuration export finished")
            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeConfigurationToExcel error: " & ex.Message)
            Return False

        End Try

    End Function

    Private Function writeDataBufferToExcel(ByRef xlWorkSheet As Object, ByRef dbuffer As DataBuffer, ByVal iBufferIndex As Integer) As Boolean
        Dim iTimeOffset As Integer
        Dim sTimeOffset As String
        Dim tTimeConverted As Date
        Dim iColumn As Integer
        Dim iValue As Integer

        Try
            Dim BufferCfg As BufferConfig = _NGTraceChannel.Buffer
            Dim ColVal As BufferColumnConfig 'ValueColumnConfiguration of the concerned Value
            Dim iRow As Integer
            Dim rng As Object
            Dim arrValues As String(,)
            Dim bIsDate As Boolean 'indicates if a datetime value is to be displayed
            Dim o As Integer

            Dim sColumnName As String
            Dim table As DataTable

            'write file header and buffer information
            newLogEvent(Now, EventSeverity.INFO, "Start export of data buffer " & iBufferIndex)
            iRow = 1
            xlWorkSheet.Cells(iRow, 1) = "Data buffer " & iBufferIndex
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Name"
            xlWorkSheet.Cells(iRow, 2) = "'Buffer name"
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Buffer date"
            ' Date and time are stored as text, in the dd.MM.yyyy and HH:mm:ss forms that
            ' readBufferDataFromExcel joins and parses back with ParseExact.
            xlWorkSheet.Cells(iRow, 2) = "'" & dbuffer.StartTime.ToString("dd.MM.yyyy")
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Buffer time"
            xlWorkSheet.Cells(iRow, 2) = "'" & dbuffer.StartTime.ToString("HH:mm:ss")
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Buffer start reason"
            xlWorkSheet.Cells(iRow, 2) = "'" & dbuffer.StartReason
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Number of columns"
            xlWorkSheet.Cells(iRow, 2) = dbuffer.ValueNbr
            iRow = iRow + 1
            xlWorkSheet.Cells(iRow, 1) = "Number of rows"
            xlWorkSheet.Cells(iRow, 2) = dbuffer.Rows
            iRow = iRow + 1
            ' readBufferDataFromExcel ends its header scan at this "---" row, which must stay
            ' within rows 1 to 10. The column titles follow on the next row, and the data starts
            ' one row after that.
            xlWorkSheet.Cells(iRow, 1) = "'---"
            iRow = iRow + 1

            'Add header to columns of spreadsheet

            'line with column titles
            iColumn = 0

            iValue = 1
            If _NGTraceChannel.ExportRawData = 0 Then
                table = dbuffer.Table
            Else
                table = dbuffer.TableRaw
            End If

            For Each Column As DataColumn In table.Columns
                If String.Compare(Column.ColumnName, "PC-TimeStamp") = 0 Then
                    sColumnName = "PC-TimeStamp"
                ElseIf String.Compare(Column.ColumnName, "TimeOffset") = 0 Then
                    sColumnName = "TimeOffset"
                ElseIf String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                    'ignore the column containing the Time Offset in MS (added for NGTrace V1 usage)
                    Continue For
                Else
                    ColVal = _NGTraceChannel.Buffer.Columns.Item(iColumn)
                    sColumnName = Column.ColumnName
                    iColumn = iColumn + 1
                End If
                xlWorkSheet.Cells(iRow, iValue) = sColumnName
                iValue = iValue + 1
            Next

            'paste the whole buffer to the excel sheet
            iRow = iRow + 1
            If table.Rows.Count > 0 Then
                iColumn = 0
                o = 0
                ReDim arrValues(table.Rows.Count - 1, table.Columns.Count - 1)

                For Each Column As DataColumn In table.Columns
                    'skip the formatted time offset column; the first column is resolved to the absolute time to be displayed
                    If String.Compare(Column.ColumnName, "TimeOffsetFormatted") = 0 Then
                        ' After the skipped column, every later table column sits one position
                        ' further right than its output column. o shifts the read index by one,
                        ' while iColumn keeps counting output columns.
                        o = 1
                    Else
                        iValue = 0
                        If Column.DataType Is Type.GetType("System.DateTime") Then
                            bIsDate = True
                        Else
                            bIsDate = False
                        End If

                        For Each row As DataRow In table.Rows
                            ' The first output column is rebuilt as a clock time: StartTime plus
                            ' the offset in ms taken from table column 1. Example: a start at
                            ' 10:00:00 with an offset of 1500 gives "10:00:01.500".
                            If iColumn = 0 Then
                                iTimeOffset = row(iColumn + 1)
                                tTimeConverted = dbuffer.StartTime.AddMilliseconds(iTimeOffset)
                                ' The leading apostrophe makes Excel keep the value as text
                                ' instead of turning it into a number or a time.
                                sTimeOffset = "'" & Strings.Format(tTimeConverted, "HH:mm:ss.fff")
                                arrValues(iValue, iColumn) = sTimeOffset
                            Else
                                If bIsDate Then
                                    arrValues(iValue, iColumn) = "'" & Strings.Format(row(iColumn + o), "dd.MM.yyyy HH:mm:ss")
                                Else
                                    arrValues(iValue, iColumn) = (row(iColumn + o)).ToString
                                End If

                            End If

                            iValue = iValue + 1
                        Next
                        iColumn = iColumn + 1
                    End If
                Next

                'write spreadsheet
                rng = xlWorkSheet.Range("A" & CStr(iRow), System.Reflection.Missing.Value)
                ' The block starts at column A of the first data row. It spans Rows.Count ×
                ' Columns.Count cells and is filled by a single Range.Value assignment instead of
                ' one COM call per cell.
                rng = rng.Resize(table.Rows.Count, table.Columns.Count)
                rng.Value = arrValues
                releaseObject(rng)
            End If

            If _NGTraceChannel.ExportRawData = 0 Then
                newLogEvent(Now, EventSeverity.INFO, "Data buffer export of buffer " & iBufferIndex & " (formatted values) finished")
            Else
                newLogEvent(Now, EventSeverity.INFO, "Data buffer export of buffer " & iBufferIndex & " (raw values) finished")
            End If

            Return True
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "writeDataBufferToExcel error: " & ex.Message & " (" & iValue & ", " & iColumn & ")")
            Return False

        End Try
    End Function

#End Region

#Region "IMPORT BUFFERS"
    ''' <summary>
    ''' sFileName receives the file chosen in the dialog; its value on entry is not used.
    ''' </summary>
    Friend Function importBuffersFromExcel(ByRef sFileName As String) As Boolean
        Dim bufferCfg As BufferConfig
        Dim sConfigSheet As String
        Dim dbuffer As DataBuffer
        Dim Conn As OleDbConnection = Nothing
        'FIRST ASK FOR THE FILE:
        Try
            Dim result As DialogResult = OpenImportFileDialog.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                sFileName = OpenImportFileDialog.FileName
                'Check file extension first
                Dim sFileext As String = Path.GetExtension(sFileName).ToLower()
                If String.Compare(sFileext, ".xlsx") <> 0 Then
                    MessageBox.Show("File extension '" & sFileext & "' is not supported for import", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            Else
                Return False
            End If

            If Not File.Exists(sFileName) Then
                Return False
            End If

            newLogEvent(Now, EventSeverity.INFO, "Start importing buffer from file '" & sFileName & "'")
            'Now ANALYSE THE SHEETS

            Dim constr As String, sheetname As String, sheetlist As List(Of String)

            Dim csb As New OleDbConnectionStringBuilder()
            ' ACE reads the .xlsx file directly. HDR=No makes row 1 a data row, so sheet rows map
            ' one to one onto records, and IMEX=1 reads mixed columns as text.
            csb.Provider = "Microsoft.ACE.OLEDB.12.0"
            csb.DataSource = sFileName
            csb("Extended Properties") = "Excel 12.0 Xml;HDR=No;IMEX=1"
            constr = csb.ConnectionString

            Conn = New OleDbConnection(constr)
            Conn.Open()
            'Get All Sheets Name from Excel Workbook
            Dim Cmd As New OleDbCommand
            Cmd.Connection = Conn

            sheetlist = New List(Of String)
            Dim CmdDt As DataTable = Conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
            For Each Row As DataRow In CmdDt.Rows
                sheetname = Row("TABLE_NAME").ToString
                ' Worksheets are listed with a trailing "$"; entries without it are named ranges
                ' and are ignored.
                If sheetname.EndsWith("$") Then
                    sheetlist.Add(sheetname)
                End If

            Next

            If sheetlist.Contains("Configuration$") Then
                bufferCfg = readConfigurationFromExcel(Conn, "Configuration")
            Else
                newLogEvent(Now, EventSeverity.ERRO, "Sheet 'Configuration' not found! Import is aborted.")
                Return False
            End If


            If IsNothing(bufferCfg) Then
                newLogEvent(Now, EventSeverity.ERRO, "Error while reading 'Configuration' sheet. Import is aborted")
                Return False
            End If
            'CLEAR ALL Existing Buffers:
            'determine if there is a remanent buffer 
            clearBuffers(-1)
            ' clearBuffers(-1) keeps the first buffer when one exists, so the imported buffers are
            ' appended after it. For standard buffers, readConfigurationFromExcel has already
            ' loaded the NGTD data into _NGTraceChannel and returned its own Buffer, so this
            ' assignment keeps the same object.
            _NGTraceChannel.Buffer = bufferCfg

            If _NGTraceChannel.Buffer.Type = BufferTypes.Public Then
                frmControl.DefinePubEventConfig(_NGTraceChannel)
            End If

            'Import the buffer sheets Buffer_0 to Buffer_9
            Dim iBufferIdx As Integer
            ' Up to ten sheets are read, matching the ten-buffer limit of addBuffer. Each sheet
            ' found adds its own buffer inside readBufferDataFromExcel.
            For iBufferIdx = 0 To 9
                sConfigSheet = "Buffer_" & iBufferIdx
                If sheetlist.Contains(sConfigSheet & "$") Then
                    dbuffer = readBufferDataFromExcel(Conn, sConfigSheet)
                Else
                    'sheet not found; do nothing
                End If
            Next

            Conn.Close()

            newLogEvent(Now, EventSeverity.INFO, "Buffer import from file '" & sFileName & "' finished")
            Return True

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "importBuffersFromExcel error: " & ex.Message)
            Return False
        Finally
            ' Also on an aborted import, so the workbook is not left locked.
            If Conn IsNot Nothing Then Conn.Close()
        End Try
    End Function

    Private Function readConfigurationFromExcel(ByRef conn As OleDbConnection, ByVal sSheet As String) As BufferConfig
        Try
            newLogEvent(Now, EventSeverity.INFO, "Start reading buffer configuration")
            frmControl.setAppStatus(MessageTypes.Normal, "Reading buffer configuration")

            Dim bufferCfg As BufferConfig

            Dim sValueColumn, sSQL As String

            Dim sVarName As String
            Dim sVarValue As String

            ' The value stays -1 when the "UserBuffer" key is missing, and the BufferConfig is
            ' then created with that type.
            Dim iBufferType As Integer = -1
            Dim iExportRawData As Integer
            Dim iVersion As Integer = -1
            Dim iNbrValueColumns As Integer
            Dim iColumnIdx As Integer
            Dim iValueColIndex As Integer
            Dim iStartofConfig As Integer
            Dim bNGTraceSectionFound As Boolean
            Dim iRowIdx As Integer
            Dim dr As OleDbDataReader
            Dim sColumnName As String

            'Step 1: Read the basic part and establish what kind of buffer is in the file (standard, user or public event buffer)
            iRowIdx = 1
            'The configuration is stored in the columns A and B
            sValueColumn = "B"

            iColumnIdx = 0
            iNbrValueColumns = 0

            'Get the buffer information
            bNGTraceSectionFound = False

            ' Only rows 1 to 10 are scanned, so the [NGTrace] keys and the [USER_BUFFER] marker
            ' must stay inside them. writeConfigurationToExcel puts them on rows 4 to 8.
            sSQL = "Select * From [" & sSheet & "$" & "A1:" & sValueColumn & 10 & "] "
            Dim sVarNameL As String
            Dim cmd As New OleDbCommand(sSQL, conn)
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                Do While dr.Read
                    iRowIdx = iRowIdx + 1
                    sVarName = dr.GetValue(0).ToString
                    sVarValue = dr.GetValue(1).ToString
                    ' Empty names and names of 20 characters or more are ignored, which also skips
                    ' the blank spacer row.
                    If sVarName.Length > 0 And sVarName.Length < 20 Then
                        sVarNameL = sVarName.Trim.ToLower
                        Select Case sVarNameL
                            Case "[ngtrace]"
                                bNGTraceSectionFound = True
                            Case "version"
                                ' Val returns 0 for text that does not start with a number, so a
                                ' malformed value reads as 0 instead of failing.
                                iVersion = Val(sVarValue)
                            Case "userbuffer"
                                iBufferType = Val(sVarValue)
                            Case "rawexport"
                                iExportRawData = Val(sVarValue)
                            Case "[user_buffer]"
                                ' iRowIdx is incremented before use, so it holds the sheet row
                                ' plus one. "[USER_BUFFER]" on row 8 sets iStartofConfig to 9, the
                                ' row of the first key after the marker.
                                iStartofConfig = iRowIdx
                            Case Else

                        End Select
                    End If
                Loop
            End If
            dr.Close()

            If bNGTraceSectionFound = False Then
                newLogEvent(Now, EventSeverity.ERRO, "No [NGTrace] section found in sheet Configuration")
                Return Nothing
            End If
            ' A missing [USER_BUFFER] marker leaves iStartofConfig at 0.
            If iStartofConfig <= 0 Then
                newLogEvent(Now, EventSeverity.ERRO, "No Userbuffer definition found in sheet Configuration")
                Return Nothing
            End If

            bufferCfg = New BufferConfig(iBufferType)
            bufferCfg.ImportFileVersion = iVersion
            bufferCfg.ImportFileRawData = iExportRawData

            'Step 2: read the buffer definitions
            iRowIdx = iStartofConfig

            ' Reads the 31 rows starting at the first key after [USER_BUFFER], e.g. A9:B39. Every
            ' key of this section, including "Column", has to fall inside that window.
            sSQL = "Select * From [" & sSheet & "$" & "A" & iRowIdx & ":" & sValueColumn & iRowIdx + 30 & "] "
            cmd = New OleDbCommand(sSQL, conn)

            dr = cmd.ExecuteReader
            If dr.HasRows Then
                Do While dr.Read
                    iRowIdx = iRowIdx + 1
                    'Read row by row
                    sVarName = dr.GetValue(0).ToString
                    sVarValue = dr.GetValue(1).ToString

                    If sVarName.Length > 0 And sVarName.Length < 20 Then
                        'Insert command here that is capable of recognising all Variable identifiers
                        Select Case sVarName.Trim.ToLower
                            Case "title"
                                'This key is optional; the buffer file name will be used if it is missing or has an empty value assigned
                                bufferCfg.Title = sVarValue.Trim
                            Case "headerkey"
                                bufferCfg.HeaderKey = sVarValue.Trim
                            Case "headertype"
                                'A number is expected here
                                bufferCfg.HeaderType = sVarValue.Trim
                            Case "startreg"
                                bufferCfg.StartMedia = New PCDMedia(sVarValue.Trim)
                            Case "recordinterval"
                                bufferCfg.RecordIntervalMS = Val(sVarValue.Trim)
                            Case "recordchange"
                                bufferCfg.RecordDelta = Val(sVarValue.Trim)
                            Case "recordmemory"
                                bufferCfg.RecordMemory = Val(sVarValue.Trim)
                            Case "recordlenght"
                                bufferCfg.RecordLength = Val(sVarValue.Trim)
                            Case "recordnumber"
                                bufferCfg.RecordNumber = Val(sVarValue.Trim)
                            Case "recordenable"
                                bufferCfg.AddrRecordEnable = New PCDMedia(sVarValue.Trim)
                            Case "recordcommand"
                                bufferCfg.AddrRecordCmd = New PCDMedia(sVarValue.Trim)
                            Case "clearbuf"
                                bufferCfg.AddrClearCommand = New PCDMedia(sVarValue.Trim)
                            Case "serialnr"
                                bufferCfg.AddrSerialNumer = New PCDMedia(sVarValue.Trim)
                            Case "closengt"
                                bufferCfg.AddrNGTRCommand = New PCDMedia(sVarValue.Trim)
                            Case "editdatareg"
                                bufferCfg.AddrEditDataReg = New PCDMedia(sVarValue.Trim)
                            Case "graphxlabel"
                                'This key is optional; So it is set to Space if it is missing or has an empty value assigned
                                bufferCfg.GraphXLabel = sVarValue.Trim
                            Case "graphy1label"
                                'This key is optional; So it is set to Space if it is missing or has an empty value assigned
                                bufferCfg.GraphY1Label = sVarValue.Trim
                            Case "graphy2label"
                                'This key is optional; So it is set to Space if it is missing or has an empty value assigned
                                bufferCfg.GraphY2Label = sVarValue.Trim
                            Case "column"
                                iNbrValueColumns = Val(sVarValue.Trim)
                                ' iRowIdx is one past the current sheet row here, so
                                ' iValueColIndex points at the row right below "Column", which is
                                ' where "Column1" is written.
                                iValueColIndex = iRowIdx
                            Case Else
                                'nothing to do

                        End Select
                    End If

                Loop
            End If
            dr.Close()

            'Step 3: read the column configurations configuration
            If iNbrValueColumns = 0 Then
                '3A: read is a UserBuffer
                If bufferCfg.Type = BufferTypes.User Then
                    'in this case (User Buffer defined in the same Config file), we do not continue here
                    newLogEvent(Now, EventSeverity.ERRO, "No Userbuffer column definition found in sheet Configuration")
                    ' Only user buffers carry their columns in the file, so only they are rejected
                    ' when no column count was read.
                    Return Nothing
                End If
            End If

            'Step 4: read the column configurations configuration
            'read the header record to get the number of columns defined in the sheet
            If bufferCfg.Type = BufferTypes.Standard Then
                'in this case we are going to load the information from the original PG5-Buffer definition file:
                'We do not anymore need to fill the column configuration here
                Dim sNGTDFileName As String
                'Load application configuration
                sNGTDFileName = frmControl.SearchNGTFile(bufferCfg.HeaderKey)
                ' For standard buffers, the NGTD data is read straight into _NGTraceChannel before
                ' the caller has accepted the import. A failed read only disables the channel, and
                ' the import continues with whatever was loaded.
                If Not frmControl.Cryptology.ReadNGTDFile(sNGTDFileName, _NGTraceChannel) Then
                    'failed to read the file
                    _NGTraceChannel.Enabled = False
                    MessageBox.Show("Failed to read Standard Buffer Configuration." & vbCrLf & vbCrLf & _
                                    "Do you have sufficient user level to read this buffer?", DisplayName, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    'we complete the file import, even if not all values are displayed
                End If
                _NGTraceChannel.Buffer.ImportFileVersion = bufferCfg.ImportFileVersion
                _NGTraceChannel.Buffer.ImportFileRawData = bufferCfg.ImportFileRawData

                ' Apart from the version and raw flag copied above, the values read from the sheet
                ' are replaced by the NGTD definition.
                bufferCfg = _NGTraceChannel.Buffer
                newLogEvent(Now, EventSeverity.INFO, "Finished reading buffer configuration: Found " & bufferCfg.Columns.Count & " value columns")

            ElseIf bufferCfg.Type = BufferTypes.User Then
                iRowIdx = iStartofConfig
                ' Reads iNbrValueColumns + 1 rows starting at "Column1". For a user buffer written
                ' by this form with 5 columns this is A29:B34; the extra row fails the name test
                ' below.
                sSQL = "Select * From [" & sSheet & "$" & "A" & iValueColIndex & ":" & sValueColumn & iValueColIndex + iNbrValueColumns & "] "
                cmd = New OleDbCommand(sSQL, conn)

                dr = cmd.ExecuteReader
                iColumnIdx = 1

                If dr.HasRows Then
                    Do While dr.Read
                        iRowIdx = iRowIdx + 1
                        'Read row by row
                        sVarName = dr.GetValue(0).ToString
                        sVarValue = dr.GetValue(1).ToString

                        sColumnName = "Column" & iColumnIdx
                        ' Names must be exactly "Column1", "Column2" and so on, in sheet order and
                        ' with that case. A row out of sequence, or one that readColumn rejects,
                        ' is dropped, while the expected index still advances.
                        If String.Compare(sVarName, sColumnName) = 0 Then
                            Dim colCfg As New BufferColumnConfig(iColumnIdx)
                            If _NGTraceChannel.readColumn(iColumnIdx, sVarValue, colCfg) Then
                                bufferCfg.Columns.Add(colCfg)
                            End If
                        End If

                        iColumnIdx = iColumnIdx + 1
                    Loop
                End If
                dr.Close()

                newLogEvent(Now, EventSeverity.INFO, "Finished reading buffer configuration: Found " & bufferCfg.Columns.Count & " value columns")

            Else
                ' Public buffers return a configuration without columns; importBuffersFromExcel
                ' then calls DefinePubEventConfig for them.
                newLogEvent(Now, EventSeverity.ERRO, "Reading of Public Event Buffer not yet supported.")
            End If

            Return bufferCfg
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readConfigurationFromExcel error:  " & ex.Message)
            Return Nothing
        End Try
    End Function

    Private Function readBufferDataFromExcel(ByVal conn As OleDbConnection, ByVal sSheet As String) As DataBuffer
        Try
            newLogEvent(Now, EventSeverity.INFO, "Start reading data from sheet " & sSheet)
            Dim dBuffer As DataBuffer

            Dim sVarName As String
            Dim sVarValue As String
            Dim sTitle As String
            Dim sDate As String
            Dim sTime As String
            Dim iNbrValueColumns As Integer
            Dim iNbrDataRows As Integer
            Dim iRowIdx As Integer
            Dim iDataStartRow As Integer
            Dim bNGTraceSectionFound As Boolean
            Dim iColCount As Integer
            Dim iReadRows As Integer
            Dim iDefaultReadRows As Integer
            Dim dStartTime As DateTime
            Dim sSQL As String
            Dim cmd As OleDbCommand
            Dim dr As OleDbDataReader
            Dim jdx As Integer
            Dim lstRaw As List(Of String)
            Dim i As Integer
            Dim iCellIndex As Integer
            Dim sCellIndex As String

            'Step 1: Read the basic part and establish what kind of buffer is in the file (standard, user or public event buffer)
            sTitle = "Buffer name"
            sDate = "01.01.2000"
            sTime = "00:00:00"
            iNbrValueColumns = -1
            iNbrDataRows = -1
            bNGTraceSectionFound = False
            iDataStartRow = 0
            iDefaultReadRows = 100
            ' Starting at 2 and incrementing before each test makes sheet row r report r + 2. The
            ' "---" marker that writeDataBufferToExcel puts on row 8 therefore yields 10, the
            ' first data row, and the column title row 9 is skipped.
            iRowIdx = 2

            'Get the buffer information
            sSQL = "Select * From [" & sSheet & "$" & "A1:B10] "
            cmd = New OleDbCommand(sSQL, conn)

            dr = cmd.ExecuteReader
            If dr.HasRows Then
                Do While dr.Read
                    iRowIdx = iRowIdx + 1
                    sVarName = dr.GetValue(0).ToString
                    sVarValue = dr.GetValue(1).ToString
                    If sVarName.Length > 0 And sVarName.Length < 20 Then
                        Select Case sVarName.Trim.ToLower
                            Case "name"
                                sTitle = sVarValue
                            Case "buffer date"
                                sDate = sVarValue
                            Case "buffer time"
                                sTime = sVarValue
                            Case "number of rows"
                                iNbrDataRows = Val(sVarValue)
                            Case "---"
                                iDataStartRow = iRowIdx
                                Exit Do
                        End Select
                    End If
                Loop
            End If
            dr.Close()

            ' "Number of rows" must be at least 1. An empty or missing count stops this sheet
            ' before any buffer is added.
            If iNbrDataRows < 1 Then
                newLogEvent(Now, EventSeverity.ERRO, "No data rows found in sheet " & sSheet)
                Return Nothing
            End If
            ' Nothing as the provider means the current culture is used with this exact pattern.
            dStartTime = DateTime.ParseExact(sDate & " " & sTime, "dd.MM.yyyy HH:mm:ss", Nothing)

            'Create the buffer with given config and matching number of columns
            dBuffer = New DataBuffer(_NGTraceChannel.Buffer.Columns.Count, dStartTime, "Imported from Excel")
            dBuffer.SetConfig(_NGTraceChannel)
            ' The new buffer becomes the last one in the list, and newImportData below always
            ' writes into the last buffer. A buffer refused at the ten-buffer limit ends this sheet.
            If Not addBuffer(_NGTraceChannel, dBuffer) Then Return Nothing

            'Read a block of rows at a time
            frmControl.setAppStatus(MessageTypes.Normal, "Reading buffer data (0/" & iNbrDataRows & ")...")
            ' Two time cells come before the value columns, so 5 value columns are read as columns
            ' A to G.
            iColCount = _NGTraceChannel.Buffer.Columns.Count + 2
            iRowIdx = iDataStartRow
            sCellIndex = getColumnIndication(iColCount)
            iCellIndex = 0
            jdx = 0
            lstRaw = New List(Of String)
            ' Rows are fetched in blocks of at most 100 per query. Example: 250 rows take three
            ' queries, of 100, 100 and 50 rows.
            While iCellIndex < iNbrDataRows

                If iNbrDataRows - iCellIndex >= iDefaultReadRows Then
                    iReadRows = iDefaultReadRows
                Else
                    iReadRows = iNbrDataRows - iCellIndex
                End If

                iCellIndex = iCellIndex + iReadRows
                'Take all cells into account
                sSQL = "Select * From [" & sSheet & "$" & "A" & iRowIdx & ":" & sCellIndex & (iRowIdx + iReadRows - 1) & "] "
                ' Example: with data starting at row 10 and 7 cells per row, the first block reads
                ' A10:G109.
                cmd = New OleDbCommand(sSQL, conn)

                dr = cmd.ExecuteReader
                If dr.HasRows Then

                    lstRaw = New List(Of String)
                    'Index of Row in Excel File
                    While dr.Read
                        ' iRowIdx moves past every row read, so the next block starts right after
                        ' the last one.
                        iRowIdx = iRowIdx + 1
                        'Read row by row cell by cell
                        For i = 0 To iColCount - 1
                            ' Empty cells come back as DBNull, whose text is an empty string.
                            sVarValue = dr.GetValue(i).ToString
                            lstRaw.Add(sVarValue)
                        Next
                    End While

                End If

                dr.Close()

                newImportData(_NGTraceChannel, lstRaw)
                frmControl.setAppStatus(MessageTypes.Normal, "Reading buffer data (" & iCellIndex & "/" & iNbrDataRows & ")...")
                'ADD HERE DoEvents otherwise sequential reading of DGV does not work ?!
                Application.DoEvents()

            End While

            newLogEvent(Now, EventSeverity.INFO, "Finished reading data from sheet '" & sSheet & "', read " & dBuffer.Rows & " rows")
            frmControl.setAppStatus(MessageTypes.Normal, "Buffer import done (" & iNbrDataRows & " rows)")

            Return dBuffer
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "readBufferDataFromExcel error: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Converts a 1-based column number into Excel column letters: 1 gives "A", 26 gives "Z", 27
    ''' gives "AA", 28 gives "AB" and 52 gives "AZ". Zero or a negative number gives an empty
    ''' string.
    ''' </summary>
    Private Function getColumnIndication(ByVal iVal As Integer) As String
        Try
            Dim R As Integer
            Dim n As Integer
            Dim result As String = ""

            n = iVal
            While n > 0
                R = (n - 1) Mod 26
                result = Chr(65 + R) & result
                ' n - R is always one more than a multiple of 26, so the division gives k + 1/26
                ' and the assignment to Integer rounds it back to k. Example: 28 has R = 1, and 27
                ' / 26 becomes 1.
                n = (n - R) / 26
            End While

            Return result
        Catch ex As Exception
            Return ""
        End Try

    End Function

#End Region

#Region "EXCEL FILE HANDLING"
    ''' <summary>
    ''' Releases the COM wrapper of an Excel object. GC.Collect then finalizes any other wrappers
    ''' still alive, so Excel can exit.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

#End Region

#Region "OTHER USEFULL CODE NOT YET USED"

    Private Sub cmbRemanentBuffer_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbRemanentBuffer.SelectedIndexChanged
        Try

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "cmbRemanentBuffer_SelectedIndexChanged error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The remanent buffer is always the first one when any exist.
    ''' </summary>
    Private Function getRemanentBufferIndex() As Integer
        Try
            If _BufferList.Count > 0 Then
                Return 0
            Else
                Return -1
            End If

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "getRemanentBufferIndex error: " & ex.Message)
            Return -1
        End Try

    End Function

    Private Sub btnSetCurrentBufferRemanent_Click(sender As System.Object, e As System.EventArgs) Handles btnSetCurrentBufferRemanent.Click
        Try

        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "btnSetCurrentBufferRemanent_Click error: " & ex.Message)
        End Try

    End Sub

#End Region

    Friend Sub fillCmbBuffer()
        Try

            fDataGrid.fillCmbBuffer(False)
            Return

        Catch ex As Exception
            'no action
        End Try

    End Sub
End Class
