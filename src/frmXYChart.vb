Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' XY graph of the container's buffers: one line series per graphed column and buffer, and the
''' values of every buffer at a clicked X.
''' </summary>
Public Class frmXYChart

    ''' <summary>
    ''' Makes the missing series "ColumnName_BufferIndex" for each Y1 and Y2 column of each buffer,
    ''' and sets the axis titles and the Y ranges.
    ''' </summary>
    Friend Sub generateXYGraph(ByRef Config As NGTraceConfig, ByRef BufferList As List(Of DataBuffer))
        Try
            With XYChart.ChartAreas(0)
                .AxisX.Title = Config.Buffer.GraphXLabel
                .AxisY.Title = Config.Buffer.GraphY1Label
                .AxisY2.Title = Config.Buffer.GraphY2Label

                ' The view settings override the buffer configuration's ranges. They set a Y range
                ' only on an empty chart (the first buffer, or after clearXYGraph reset the axes) or
                ' when they force that axis; otherwise the range stays as the records widened it.
                Dim bEmpty As Boolean = XYChart.Series.Count = 0
                If bEmpty Or (Config.ViewSettings.GraphY1Override = 1 And Config.ViewSettings.GraphY1Forced = 1) Then
                    If Config.ViewSettings.GraphY1Override = 1 Then
                        .AxisY.Minimum = Config.ViewSettings.GraphY1Min
                        .AxisY.Maximum = Config.ViewSettings.GraphY1Max
                    Else
                        .AxisY.Minimum = Config.Buffer.GraphY1Min
                        .AxisY.Maximum = Config.Buffer.GraphY1Max
                    End If
                End If
                If bEmpty Or (Config.ViewSettings.GraphY2Override = 1 And Config.ViewSettings.GraphY2Forced = 1) Then
                    If Config.ViewSettings.GraphY2Override = 1 Then
                        .AxisY2.Minimum = Config.ViewSettings.GraphY2Min
                        .AxisY2.Maximum = Config.ViewSettings.GraphY2Max
                    Else
                        .AxisY2.Minimum = Config.Buffer.GraphY2Min
                        .AxisY2.Maximum = Config.Buffer.GraphY2Max
                    End If
                End If
            End With

            For i As Integer = 0 To BufferList.Count - 1
                For Each col As BufferColumnConfig In Config.Buffer.Columns
                    If col.GraphAxis = GraphAxises.Y1 Or col.GraphAxis = GraphAxises.Y2 Then
                        Dim sName As String = col.Name & "_" & i
                        If XYChart.Series.IndexOf(sName) < 0 Then
                            Dim newSeries As New Series(sName)
                            newSeries.ChartType = SeriesChartType.Line
                            If col.GraphAxis = GraphAxises.Y2 Then newSeries.YAxisType = AxisType.Secondary
                            XYChart.Series.Add(newSeries)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "generateXYGraph error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A vertical marker at X; it replaces the previous one.
    ''' </summary>
    Friend Sub drawAnnotation(ByVal iX As Integer)
        Try
            Dim marker As New VerticalLineAnnotation()
            marker.AxisX = XYChart.ChartAreas(0).AxisX
            marker.AnchorX = iX
            marker.IsInfinitive = True
            marker.LineColor = Color.Red
            XYChart.Annotations.Clear()
            XYChart.Annotations.Add(marker)
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "drawAnnotation error: " & ex.Message)
        End Try
    End Sub

    Private Sub XYChart_MouseClick(sender As Object, e As MouseEventArgs) Handles XYChart.MouseClick
        Try
            Dim iX As Integer = CInt(XYChart.ChartAreas(0).AxisX.PixelPositionToValue(e.X))
            Dim tbl As DataTable = Nothing
            If frmControl.ActiveContainer.getValsForX(iX, tbl) Then
                dgvValuesForX.DataSource = tbl
            End If
            frmControl.ActiveContainer.updateXAnnotation(iX)
        Catch ex As Exception
            newLogEvent(Now, EventSeverity.ERRO, "XYChart_MouseClick error: " & ex.Message)
        End Try
    End Sub

End Class
