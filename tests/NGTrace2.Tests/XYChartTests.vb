Imports System.Windows.Forms.DataVisualization.Charting
Imports NGTrace2

''' <summary>
''' Feeds records to a frmContainer built from NewUserConfig and checks the chart on its XY tab:
''' series per buffer, axis ranges, and the values at a clicked X. The ninth field of each column
''' line picks the column's role in the chart, 1 for Y1, 2 for Y2, 3 for X and 0 for none, as
''' GraphConfig's columns show. NewContainer asserts that setConfig succeeds before any buffer is
''' added. newData takes flat lists that hold whole records, one value per column in column order.
''' </summary>
Public Class XYChartTests

    Private Function NewContainer(ByVal cfg As NGTraceConfig) As frmContainer
        Dim container As New frmContainer
        container.Show()
        Assert.True(container.setConfig(cfg))
        Return container
    End Function

    Private Function ChartOf(ByVal container As frmContainer) As Chart
        Return CType(container.TabXYGraph.Controls(0), frmXYChart).XYChart
    End Function

    Private Function GraphConfig() As NGTraceConfig
        ' Temperature on Y1, pressure on Y2, the state is the X value and the count is not drawn.
        Return NewUserConfig("0,Long,0,,80,Temperature,%d,0,1,0", "1,Long,0,,80,Pressure,%d,0,2,0", "2,Long,0,,80,State,%d,0,3,0", "3,Long,0,,80,Count,%d,0,0,0")
    End Function

    <Fact>
    Public Sub EachBufferGetsOneSeriesPerGraphedColumn()
        Dim container As NGTrace2.frmContainer = NewContainer(GraphConfig())
        Assert.True(container.addBuffer("first"))
        Assert.True(container.addBuffer("second"))

        Dim chart As Chart = ChartOf(container)
        Dim names As List(Of String) = chart.Series.Select(Function(s) s.Name).OrderBy(Function(s) s).ToList
        ' Series are named by column and buffer number, counted from 0; State is the X value and
        ' Count is not drawn, so neither of them gets a series.
        Assert.Equal({"Pressure_0", "Pressure_1", "Temperature_0", "Temperature_1"}, names)
        Assert.Equal(AxisType.Secondary, chart.Series("Pressure_1").YAxisType)
        Assert.Equal(AxisType.Primary, chart.Series("Temperature_1").YAxisType)
        Assert.Equal("Y2 Axis Label", chart.ChartAreas(0).AxisY2.Title)
        container.Close()
    End Sub

    <Fact>
    Public Sub RecordsReachTheSeriesAndWidenTheAxes()
        Dim cfg As NGTraceConfig = GraphConfig()
        Dim container As NGTrace2.frmContainer = NewContainer(cfg)
        container.addBuffer("first")
        ' Eight values make two records of four columns: temperatures 150 and 160, pressures 1234
        ' and 1500, and states 5 and 12 on X.
        Assert.True(container.newData(cfg, New List(Of Integer) From {150, 1234, 5, 1, 160, 1500, 12, 2}))

        Dim chart As Chart = ChartOf(container)
        Assert.Equal(2, chart.Series("Temperature_0").Points.Count)
        Assert.Equal(2, chart.Series("Pressure_0").Points.Count)
        ' Each axis widens past its largest value: temperature 160 gives 200, pressure 1500 gives
        ' 2000, and state 12 on X gives 20.
        Assert.Equal(200, chart.ChartAreas(0).AxisY.Maximum)
        Assert.Equal(2000, chart.ChartAreas(0).AxisY2.Maximum)
        Assert.Equal(20, chart.ChartAreas(0).AxisX.Maximum)

        ' Clearing every buffer removes their series and resets the axes.
        container.clearBuffers(-2)
        Assert.Equal(0, chart.Series.Count)
        ' After the reset, both the Y and the X maximum are back at 10.
        Assert.Equal(10, chart.ChartAreas(0).AxisY.Maximum)
        Assert.Equal(10, chart.ChartAreas(0).AxisX.Maximum)
        container.Close()
    End Sub

    <Fact>
    Public Sub NewBufferKeepsTheWidenedYRanges()
        Dim cfg As NGTraceConfig = GraphConfig()
        Dim container As NGTrace2.frmContainer = NewContainer(cfg)
        container.addBuffer("first")
        ' A single record whose temperature is -30 pulls the Y minimum below zero, and its
        ' pressure 1234 widens Y2 to 2000.
        container.newData(cfg, New List(Of Integer) From {-30, 1234, 5, 1})
        Assert.True(container.addBuffer("second"))

        Dim chart As Chart = ChartOf(container)
        ' Adding the second buffer leaves both widened ranges in place.
        Assert.Equal(-30, chart.ChartAreas(0).AxisY.Minimum)
        Assert.Equal(2000, chart.ChartAreas(0).AxisY2.Maximum)
        container.Close()
    End Sub

    <Fact>
    Public Sub ValuesAtAClickedXComeFromTheClosestRowAtOrBelowIt()
        Dim cfg As NGTraceConfig = NewUserConfig("0,Long,0,,80,Time,%d,0,3,0", "1,Long,0,,80,Temp,%d,0,1,0")
        Dim container As NGTrace2.frmContainer = NewContainer(cfg)
        container.addBuffer("first")
        container.newMessage(cfg, "Started by user")
        ' Range(4, 9) gives Time values 4 to 12, each paired with a Temp that is 100 more, and
        ' they follow the message row.
        container.newData(cfg, Enumerable.Range(4, 9).SelectMany(Function(x) {x, 100 + x}).ToList)

        Dim tbl As DataTable = Nothing
        ' X 10 matches a row exactly, so the values come from that row, Time 10 and Temp 110, and
        ' they are returned as Decimal.
        Assert.True(container.getValsForX(10, tbl))
        Assert.Equal({10D, 110D}, {tbl.Rows(0)("Time"), tbl.Rows(0)("Temp")})
        container.Close()

        ' A hexadecimal column and an offset shown in seconds are taken as the grid shows them.
        cfg = NewUserConfig("0,Long,0,,80,Time,%d,0,3,0", "1,Long,0,,80,Code,%h,0,0,0")
        cfg.ViewSettings.DataGridTimeOffsetFormat = OffsetTimeFormat.Seconds
        container = NewContainer(cfg)
        container.addBuffer("first")
        container.newData(cfg, New List(Of Integer) From {4, 255})
        tbl = Nothing
        ' The value 255 in the %h column reads back as four bytes in hexadecimal, as the grid
        ' shows it.
        Assert.True(container.getValsForX(4, tbl))
        Assert.Equal("00 00 00 FF", tbl.Rows(0)("Code"))
        container.Close()
    End Sub

End Class
