' Plain stand-in for the framework charting control (System.Windows.Forms.DataVisualization.Charting),
' used where the framework's one is missing (Mono): the chart's elements with the members the program
' calls. A chart area lays out its plot, scales its axes (a range not set runs from zero, or from the
' data's lowest value below zero, to the data's highest, in steps of 1, 2 or 5 times a power of ten)
' and draws grids, ticks, labels and titles. Axis values read after drawing are the ones drawn.

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class ElementPosition
        ''' <summary>
        ''' Setting X, Y, Width or Height leaves Auto true here, so those values are ignored until
        ''' Auto is set false; in the framework class, setting any of them turns Auto off.
        ''' </summary>
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Function ToRectangleF() As RectangleF
            Return New RectangleF(X, Y, Width, Height)
        End Function
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public ReadOnly Property Position As New ElementPosition
        Public ReadOnly Property InnerPlotPosition As New ElementPosition
        Public ReadOnly Property AxisX As New Axis(True)
        Public ReadOnly Property AxisY As New Axis(False)
        Friend Plot As RectangleF

        ' r: the area in pixels; an automatic plot keeps room at the left and bottom for labels and titles.
        Friend Sub Draw(g As Graphics, r As RectangleF, series As IEnumerable(Of Series))
            Dim p = If(InnerPlotPosition.Auto, New RectangleF(10, 5, 85, 80), InnerPlotPosition.ToRectangleF())
            Plot = New RectangleF(r.X + r.Width * p.X / 100, r.Y + r.Height * p.Y / 100, r.Width * p.Width / 100, r.Height * p.Height / 100)
            Dim pts = series.SelectMany(Function(s) s.Points).ToList()
            Dim xs = pts.Select(Function(d) d.XValue).DefaultIfEmpty(0), ys = pts.Select(Function(d) d.YValues(0)).DefaultIfEmpty(0)
            AxisX.Scale(Math.Min(0, xs.Min()), Math.Max(0, xs.Max()), Plot.Left, Plot.Right)
            AxisY.Scale(Math.Min(0, ys.Min()), Math.Max(0, ys.Max()), Plot.Bottom, Plot.Top)
            AxisX.Draw(g, Plot)
            AxisY.Draw(g, Plot)
            g.DrawRectangle(Pens.Black, Plot.X, Plot.Y, Plot.Width, Plot.Height)
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits Collection(Of ChartArea)
        Public Overloads Function Add(name As String) As ChartArea
            Dim a As New ChartArea With {.Name = name}
            Add(a)
            Return a
        End Function
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property LineColor As Color = Color.Black
        Public Property LineWidth As Integer = 1
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Private Own As Double = Double.NaN
        Friend Owner As Axis, Part As Integer = 1
        ' Not set: the axis interval (a fifth of it for the minor grid and ticks).
        Public Property Interval As Double
            Get
                Return If(Double.IsNaN(Own), Owner.Interval / Part, Own)
            End Get
            Set(value As Double)
                Own = value
            End Set
        End Property
    End Class

    Public Class TickMark
        Inherits Grid
    End Class

    Public Class LabelStyle
        Public Property Enabled As Boolean = True
        Public Property Font As Font = Control.DefaultFont
        Public Property Format As String = ""
        Public Property IntervalType As DateTimeIntervalType
        ''' <summary>
        ''' The angle is stored but never read, so labels are always drawn level here, unlike the
        ''' framework axis, which rotates them by it.
        ''' </summary>
        Public Property Angle As Integer
        Private Own As Double = Double.NaN
        Friend Owner As Axis
        Public Property Interval As Double
            Get
                Return If(Double.IsNaN(Own), Owner.Interval, Own)
            End Get
            Set(value As Double)
                Own = value
            End Set
        End Property
    End Class

    Public Class CustomLabelsCollection
        Friend ReadOnly Items As New List(Of KeyValuePair(Of Double, String))
        Public Sub Add(fromPosition As Double, toPosition As Double, text As String, rowIndex As Integer, markStyle As LabelMarkStyle, gridTick As GridTickTypes)
            ' Only the middle of the range and the text are kept; the row, mark style and grid
            ' tick arguments are ignored here, whereas the framework draws label rows and marks by
            ' them.
            Items.Add(New KeyValuePair(Of Double, String)((fromPosition + toPosition) / 2, text))
        End Sub
    End Class

    Public Class Axis
        Public Property Title As String = ""
        Public Property TitleFont As Font = Control.DefaultFont
        Public Property TitleAlignment As StringAlignment = StringAlignment.Center
        ''' <summary>
        ''' Stored only: scaling here adds no margin at the axis ends whatever its value, unlike the
        ''' framework axis, which leaves a margin when it is true.
        ''' </summary>
        Public Property IsMarginVisible As Boolean = True
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property MinorGrid As New Grid With {.Enabled = False, .Part = 5}
        Public ReadOnly Property MajorTickMark As New TickMark
        Public ReadOnly Property MinorTickMark As New TickMark With {.Enabled = False, .Part = 5}
        Public ReadOnly Property CustomLabels As New CustomLabelsCollection
        Private ReadOnly Horizontal As Boolean
        Private SetMin, SetMax, SetInterval, Min, Max, Step_ As Double
        Private P0, P1 As Single

        Friend Sub New(horizontal As Boolean)
            Me.Horizontal = horizontal
            SetMin = Double.NaN : SetMax = Double.NaN : SetInterval = Double.NaN
            Min = Double.NaN : Max = Double.NaN : Step_ = Double.NaN
            For Each g In {MajorGrid, MinorGrid, MajorTickMark, MinorTickMark}
                g.Owner = Me
            Next
            LabelStyle.Owner = Me
        End Sub

        Public Property Minimum As Double
            Get
                Return If(Double.IsNaN(SetMin), Min, SetMin)
            End Get
            Set(value As Double)
                SetMin = value
            End Set
        End Property
        Public Property Maximum As Double
            Get
                Return If(Double.IsNaN(SetMax), Max, SetMax)
            End Get
            Set(value As Double)
                SetMax = value
            End Set
        End Property
        Public Property Interval As Double
            Get
                Return If(Double.IsNaN(SetInterval), Step_, SetInterval)
            End Get
            Set(value As Double)
                ' A value of zero is used here as the interval itself, while the framework axis
                ' treats zero as automatic.
                SetInterval = value
            End Set
        End Property

        ' Pixel position in the chart of a value, as last drawn.
        Public Function ValueToPixelPosition(axisValue As Double) As Double
            Return P0 + (axisValue - Minimum) / (Maximum - Minimum) * (P1 - P0)
        End Function

        ' lo, hi: the data's range; p0, p1: the pixels of the axis ends.
        Friend Sub Scale(lo As Double, hi As Double, p0 As Single, p1 As Single)
            If Not Double.IsNaN(SetMin) Then lo = SetMin
            If Not Double.IsNaN(SetMax) Then hi = SetMax
            If hi <= lo Then hi = lo + 1
            Dim r = (hi - lo) / 5, m = 10 ^ Math.Floor(Math.Log10(r)), f = r / m
            Step_ = m * If(f <= 1, 1, If(f <= 2, 2, If(f <= 5, 5, 10)))
            Min = Math.Floor(lo / Interval) * Interval
            Max = Math.Ceiling(hi / Interval) * Interval
            Me.P0 = p0 : Me.P1 = p1
        End Sub

        Private Iterator Function Values(interval As Double) As IEnumerable(Of Double)
            If Not interval > 0 Then Return
            For k = 0 To CInt(Math.Floor((Maximum - Minimum) / interval + 0.001))
                Yield Minimum + k * interval
            Next
        End Function

        Friend Sub Draw(g As Graphics, plot As RectangleF)
            For Each gr In {MinorGrid, MajorGrid, MinorTickMark, MajorTickMark}
                If Not gr.Enabled Then Continue For
                Dim tick = If(TypeOf gr Is TickMark, 6 \ gr.Part + 2, 0)
                Using pen = Chart.MakePen(gr.LineColor, gr.LineWidth, gr.LineDashStyle)
                    For Each v In Values(gr.Interval)
                        Dim p = CSng(ValueToPixelPosition(v))
                        If Horizontal And tick > 0 Then
                            g.DrawLine(pen, p, plot.Bottom, p, plot.Bottom + tick)
                        ElseIf Horizontal Then
                            g.DrawLine(pen, p, plot.Top, p, plot.Bottom)
                        ElseIf tick > 0 Then
                            g.DrawLine(pen, plot.Left - tick, p, plot.Left, p)
                        Else
                            g.DrawLine(pen, plot.Left, p, plot.Right, p)
                        End If
                    Next
                End Using
            Next
            ' Labels (the custom ones if any), then the title beyond them.
            Dim room As Single = 0
            If LabelStyle.Enabled Then
                Dim labels = If(CustomLabels.Items.Count > 0, CustomLabels.Items, Values(LabelStyle.Interval).Select(Function(v) New KeyValuePair(Of Double, String)(v, v.ToString(LabelStyle.Format))).ToList())
                For Each l In labels
                    Dim sz = g.MeasureString(l.Value, LabelStyle.Font), p = CSng(ValueToPixelPosition(l.Key))
                    If Horizontal Then
                        g.DrawString(l.Value, LabelStyle.Font, Brushes.Black, p - sz.Width / 2, plot.Bottom + 8)
                        room = Math.Max(room, sz.Height)
                    Else
                        g.DrawString(l.Value, LabelStyle.Font, Brushes.Black, plot.Left - 8 - sz.Width, p - sz.Height / 2)
                        room = Math.Max(room, sz.Width)
                    End If
                Next
            End If
            If Title = "" Then Return
            Dim h = g.MeasureString(Title, TitleFont).Height
            Dim sf As New StringFormat With {.Alignment = TitleAlignment}
            Dim state = g.Save()
            If Horizontal Then
                g.TranslateTransform(plot.Left, plot.Bottom + 10 + room)
            Else
                g.TranslateTransform(plot.Left - 10 - room - h, plot.Bottom)
                g.RotateTransform(-90)
            End If
            g.DrawString(Title, TitleFont, Brushes.Black, New RectangleF(0, 0, If(Horizontal, plot.Width, plot.Height), h), sf)
            g.Restore(state)
        End Sub
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Public Sub AddXY(xValue As Double, yValue As Double)
            Add(New DataPoint With {.XValue = xValue, .YValues = {yValue}})
        End Sub
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property LegendText As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property Color As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property IsVisibleInLegend As Boolean = True
        Public Property Tag As Object
        Public ReadOnly Property Points As New DataPointCollection

        Friend Sub Draw(g As Graphics, a As ChartArea)
            Dim pts = Points.Select(Function(d) New PointF(CSng(a.AxisX.ValueToPixelPosition(d.XValue)), CSng(a.AxisY.ValueToPixelPosition(d.YValues(0))))).ToArray()
            If ChartType = SeriesChartType.Point Then
                Using b As New SolidBrush(Color)
                    For Each p In pts
                        g.FillEllipse(b, p.X - 3, p.Y - 3, 6, 6)
                    Next
                End Using
            ElseIf pts.Length > 1 Then
                Using pen = Chart.MakePen(Color, BorderWidth, BorderDashStyle)
                    g.DrawLines(pen, pts)
                End Using
            End If
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Public Overloads Function Add(name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function
    End Class

    Public Class Legend
        Public Property Name As String = ""
    End Class

    Public Class Title
        Public Property Text As String = ""
    End Class

End Namespace
