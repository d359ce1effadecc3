' Stand-in for System.Windows.Forms.DataVisualization (the chart control of .NET Framework), which
' Mono implements only as NotImplementedException. It holds the types and members that NGTrace2
' calls, with the real signatures, and draws the chart area's axes, each series as a line from
' its points, the axis titles and the vertical line annotations. Legends are not drawn.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line = 3
    End Enum

    Public Enum AxisType
        Primary = 0
        Secondary = 1
    End Enum

    Public MustInherit Class ChartElement
        ' Counts every change, so that a chart repaints only when something changed.
        Friend Shared Changes As Integer
    End Class

    Public MustInherit Class ChartNamedElement
        Inherits ChartElement
        Public Overridable Property Name As String = ""
    End Class

    Public MustInherit Class ChartElementCollection(Of T As ChartElement)
        Inherits Collection(Of T)
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            ChartElement.Changes += 1
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            ChartElement.Changes += 1
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            ChartElement.Changes += 1
        End Sub
    End Class

    Public MustInherit Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits ChartElementCollection(Of T)

        Public Function IndexOf(name As String) As Integer
            For i As Integer = 0 To Count - 1
                If Me(i).Name = name Then Return i
            Next
            Return -1
        End Function

        ' An unknown name throws, as in the real chart.
        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Throw New ArgumentException("No element named '" & name & "'.")
                Return Me(i)
            End Get
        End Property
    End Class

    Public Class Axis
        Inherits ChartNamedElement
        Private _Minimum As Double
        Private _Maximum As Double
        Private _Title As String = ""
        ' Pixel positions of Minimum and Maximum at the last layout.
        Friend PixelMin As Single
        Friend PixelMax As Single

        Public Property Minimum As Double
            Get
                Return _Minimum
            End Get
            Set(value As Double)
                _Minimum = value
                Changes += 1
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return _Maximum
            End Get
            Set(value As Double)
                _Maximum = value
                Changes += 1
            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                _Title = value
                Changes += 1
            End Set
        End Property

        Public Function PixelPositionToValue(position As Double) As Double
            If PixelMax = PixelMin Then Return Minimum
            Return Minimum + (position - PixelMin) * (Maximum - Minimum) / (PixelMax - PixelMin)
        End Function

        Friend Function ValueToPixel(value As Double) As Single
            If Maximum = Minimum Then Return PixelMin
            Return CSng(PixelMin + (value - Minimum) * (PixelMax - PixelMin) / (Maximum - Minimum))
        End Function
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        ''' <summary>
        ''' Axes start at a fixed range of 0 to 100 and keep it until code sets Minimum and Maximum.
        ''' The real chart leaves them unset (NaN) and scales them to the data automatically.
        ''' </summary>
        Public ReadOnly Property AxisX As New Axis With {.Maximum = 100}
        Public ReadOnly Property AxisY As New Axis With {.Maximum = 100}
        Public ReadOnly Property AxisY2 As New Axis With {.Maximum = 100}

        Public Overrides Property Name As String
            Get
                Return MyBase.Name
            End Get
            Set(value As String)
                MyBase.Name = value
            End Set
        End Property
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)
    End Class

    Public Class DataPoint
        Inherits ChartElement
        Friend X As Double
        Friend Y As Double
    End Class

    Public Class DataPointCollection
        Inherits ChartElementCollection(Of DataPoint)

        ' Only the first Y value is drawn. A value that is no number ends in an exception.
        Public Function AddXY(xValue As Object, ParamArray yValue As Object()) As Integer
            Add(New DataPoint With {.X = Convert.ToDouble(xValue), .Y = Convert.ToDouble(yValue(0))})
            Return Count - 1
        End Function
    End Class

    Public Class Series
        Inherits ChartNamedElement
        Public ReadOnly Property Points As New DataPointCollection
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property YAxisType As AxisType = AxisType.Primary

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)
    End Class

    Public MustInherit Class Annotation
        Inherits ChartNamedElement
        Public Property AxisX As Axis
        Public Property AnchorX As Double
        Public Property LineColor As Color = Color.Black
    End Class

    Public Class LineAnnotation
        Inherits Annotation
        Public Property IsInfinitive As Boolean
    End Class

    Public Class VerticalLineAnnotation
        Inherits LineAnnotation
    End Class

    Public Class AnnotationCollection
        Inherits ChartNamedElementCollection(Of Annotation)
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly Palette() As Color = {Color.RoyalBlue, Color.OrangeRed, Color.ForestGreen, Color.DarkViolet, Color.Goldenrod, Color.Teal, Color.Brown, Color.DeepPink}
        Private WithEvents RepaintTimer As New Timer With {.Interval = 250, .Enabled = True}
        Private _PaintedChanges As Integer = -1

        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Annotations As New AnnotationCollection

        Public Shadows Property Size As Size
            Get
                Return MyBase.Size
            End Get
            Set(value As Size)
                MyBase.Size = value
            End Set
        End Property

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' A change reaches the screen only on the next tick, up to 250 ms later, when the change
        ''' counter differs from the one last painted. The real chart invalidates itself as soon as
        ''' a property changes.
        ''' </summary>
        Private Sub RepaintTimer_Tick(sender As Object, e As EventArgs) Handles RepaintTimer.Tick
            If _PaintedChanges <> ChartElement.Changes Then Invalidate()
        End Sub

        Private Function PlotArea() As Rectangle
            Return New Rectangle(60, 20, Math.Max(1, Width - 120), Math.Max(1, Height - 60))
        End Function

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            _PaintedChanges = ChartElement.Changes
            If ChartAreas.Count = 0 Then Return
            Dim g As Graphics = e.Graphics
            Dim area As ChartArea = ChartAreas(0)
            Dim r As Rectangle = PlotArea()
            area.AxisX.PixelMin = r.Left : area.AxisX.PixelMax = r.Right
            area.AxisY.PixelMin = r.Bottom : area.AxisY.PixelMax = r.Top
            area.AxisY2.PixelMin = r.Bottom : area.AxisY2.PixelMax = r.Top

            g.DrawRectangle(Pens.Black, r)
            Dim f As Font = Font
            ' Only the minimum and maximum of each axis are written as labels, with no tick labels
            ' or grid lines, which the real chart draws by default.
            g.DrawString(area.AxisX.Minimum.ToString, f, Brushes.Black, r.Left, r.Bottom + 2)
            drawRight(g, area.AxisX.Maximum.ToString, f, r.Right, r.Bottom + 2)
            drawRight(g, area.AxisY.Maximum.ToString, f, r.Left - 2, r.Top)
            drawRight(g, area.AxisY.Minimum.ToString, f, r.Left - 2, r.Bottom - f.Height)
            g.DrawString(area.AxisY2.Maximum.ToString, f, Brushes.Black, r.Right + 2, r.Top)
            g.DrawString(area.AxisY2.Minimum.ToString, f, Brushes.Black, r.Right + 2, r.Bottom - f.Height)
            g.DrawString(area.AxisX.Title, f, Brushes.Black, r.Left + (r.Width - g.MeasureString(area.AxisX.Title, f).Width) / 2, r.Bottom + 4 + f.Height)
            g.DrawString(area.AxisY.Title, f, Brushes.Black, 2, 2)
            drawRight(g, area.AxisY2.Title, f, Width - 2, 2)

            Dim oldClip As Region = g.Clip
            g.SetClip(r)
            For i As Integer = 0 To Series.Count - 1
                Dim s As Series = Series(i)
                Dim yAxis As Axis = If(s.YAxisType = AxisType.Secondary, area.AxisY2, area.AxisY)
                Using p As New Pen(Palette(i Mod Palette.Length), 2)
                    Dim pts As New List(Of PointF)
                    For Each pt As DataPoint In s.Points
                        pts.Add(New PointF(area.AxisX.ValueToPixel(pt.X), yAxis.ValueToPixel(pt.Y)))
                    Next
                    If pts.Count > 1 Then g.DrawLines(p, pts.ToArray)
                    If pts.Count = 1 Then g.DrawEllipse(p, pts(0).X - 2, pts(0).Y - 2, 4, 4)
                End Using
            Next
            ' Every annotation is drawn as a line over the full plot height, whether IsInfinitive
            ' is set or not. The real chart draws a line of the annotation's height when
            ' IsInfinitive is False.
            For Each a As Annotation In Annotations
                Dim ax As Axis = If(a.AxisX, area.AxisX)
                Dim x As Single = ax.ValueToPixel(a.AnchorX)
                Using p As New Pen(a.LineColor, 1)
                    g.DrawLine(p, x, r.Top, x, r.Bottom)
                End Using
            Next
            g.Clip = oldClip
        End Sub

        Private Sub drawRight(g As Graphics, s As String, f As Font, xRight As Single, y As Single)
            g.DrawString(s, f, Brushes.Black, xRight - g.MeasureString(s, f).Width, y)
        End Sub
    End Class

End Namespace
