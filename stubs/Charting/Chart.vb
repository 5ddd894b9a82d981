' Stand-in for the framework's chart control (System.Windows.Forms.DataVisualization), whose Mono build
' throws NotImplementedException. It holds only the members BridaDex calls and paints each series
' as a spline scaled to its area's axes; points are spaced by their index, as the real chart does when
' all X values are 0 (frmMain adds every point with X = 0).
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Spline = 4
    End Enum

    Public Enum ChartDashStyle
        NotSet = 0
    End Enum

    Public Class Chart
        Inherits Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Public Property BorderlineWidth As Integer = 1
        Public ReadOnly Property ChartAreas As New ChartAreaCollection(Me)
        Public ReadOnly Property Legends As New Collection(Of Legend)
        Public ReadOnly Property Series As New Collection(Of Series)

        Public Sub New()
            DoubleBuffered = True
        End Sub

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' Every series is drawn as a steel-blue spline whatever its ChartType, and AxisX, grids,
        ''' tick marks, labels, legends and IsValueShownAsLabel are never drawn or read here,
        ''' whereas the real chart renders them.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim plot As Rectangle = ClientRectangle
            plot.Inflate(-BorderlineWidth - 4, -BorderlineWidth - 4)
            For Each area As ChartArea In ChartAreas
                For Each s As Series In area.SeriesOfArea()
                    If s.Points.Count < 2 Then Continue For
                    Dim yMin As Double = If(Double.IsNaN(area.AxisY.Minimum), 0, area.AxisY.Minimum)
                    Dim yMax As Double = area.AxisY.Maximum
                    If Double.IsNaN(yMax) OrElse yMax <= yMin Then yMax = yMin + 1
                    Dim pts(s.Points.Count - 1) As PointF
                    For i As Integer = 0 To pts.Length - 1
                        Dim y As Double = (s.Points(i).Y - yMin) / (yMax - yMin)
                        pts(i) = New PointF(plot.Left + CSng(plot.Width * i / (pts.Length - 1)), plot.Bottom - CSng(plot.Height * y))
                    Next
                    e.Graphics.DrawCurve(Pens.SteelBlue, pts)
                Next
            Next
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits Collection(Of ChartArea)

        Private ReadOnly owner As Chart

        Friend Sub New(owner As Chart)
            Me.owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ChartArea)
            item.Chart = owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Friend Chart As Chart

        Friend Iterator Function SeriesOfArea() As Collections.Generic.IEnumerable(Of Series)
            For Each s As Series In Chart.Series
                If s.ChartArea = Name OrElse (s.ChartArea = "" AndAlso Chart.ChartAreas.IndexOf(Me) = 0) Then Yield s
            Next
        End Function

        ' Sets AxisY.Maximum from the Y values of this area's series, rounded up to the axis interval.
        Public Sub RecalculateAxesScale()
            Dim yMin As Double = If(Double.IsNaN(AxisY.Minimum), 0, AxisY.Minimum)
            Dim step1 As Double = If(AxisY.Interval > 0, AxisY.Interval, 1)
            Dim top As Double = yMin
            For Each s As Series In SeriesOfArea()
                For Each p As PointF In s.Points
                    top = Math.Max(top, p.Y)
                Next
            Next
            AxisY.Maximum = Math.Max(Math.Ceiling((top - yMin) / step1), 1) * step1 + yMin
            Chart.Invalidate()
        End Sub
    End Class

    Public Class Axis
        Public Property Interval As Double
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property LineWidth As Integer = 1
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property MinorGrid As New Grid
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorTickMark As New TickMark
        Public ReadOnly Property MinorTickMark As New TickMark
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
    End Class

    Public Class TickMark
        Inherits Grid
    End Class

    Public Class LabelStyle
        Public Property Enabled As Boolean = True
    End Class

    Public Class Legend
        Public Property Name As String = ""
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property ChartType As SeriesChartType
        Public Property Legend As String = ""
        Public Property IsValueShownAsLabel As Boolean
        Public Property IsVisibleInLegend As Boolean = True
        Public Property LabelBorderDashStyle As ChartDashStyle
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of PointF)

        ''' <summary>
        ''' Points are kept as PointF, so X and Y are rounded to Single, while the real collection
        ''' keeps DataPoint objects with Double values.
        ''' </summary>
        Public Sub AddXY(x As Double, y As Double)
            Add(New PointF(CSng(x), CSng(y)))
        End Sub
    End Class

End Namespace
