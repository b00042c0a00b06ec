' Plain stand-in for the framework charting control (System.Windows.Forms.DataVisualization.Charting),
' used where the framework's one is missing (Mono, whose own assembly throws NotImplementedException):
' the Chart control with the members the program calls. It draws plainly: titles, chart areas with
' grids, ticks, labels and axis titles, each series as a line or points in its colour, legends; then
' it raises PostPaint for each series and for the chart, with a ChartGraphics whose coordinate
' conversions match the drawing. SaveImage writes a PNG image whatever the format asked: Mono's
' drawing library can neither record nor draw a metafile.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        Line
    End Enum
    Public Enum ChartImageFormat
        Emf
    End Enum
    Public Enum ChartDashStyle
        NotSet
        Solid
    End Enum
    Public Enum AntiAliasingStyles
        None
        All
    End Enum
    Public Enum TextAntiAliasingQuality
        Normal
        High
    End Enum
    Public Enum DateTimeIntervalType
        Auto
        Number
    End Enum
    Public Enum AxisName
        X
        Y
    End Enum
    Public Enum LabelMarkStyle
        LineSideMark
    End Enum
    Public Enum GridTickTypes
        All
    End Enum

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Legends As New Collection(Of Legend)
        Public ReadOnly Property Titles As New Collection(Of Title)
        ''' <summary>
        ''' Annotations added here are kept but never drawn, whereas the framework chart draws each
        ''' annotation in its collection.
        ''' </summary>
        Public ReadOnly Property Annotations As New Collection(Of Object)
        Public Property AntiAliasing As AntiAliasingStyles = AntiAliasingStyles.All
        Public Property TextAntiAliasingQuality As TextAntiAliasingQuality = TextAntiAliasingQuality.High
        Public Property BorderColor As Color = Color.Black
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public Property BorderWidth As Integer = 1
        Public Event PostPaint As EventHandler(Of ChartPaintEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Render(e.Graphics, ClientSize)
            MyBase.OnPaint(e)
        End Sub

        Public Sub SaveImage(imageStream As IO.Stream, format As ChartImageFormat)
            Using b As New Bitmap(Math.Max(1, Width), Math.Max(1, Height)), g = Graphics.FromImage(b)
                Render(g, b.Size)
                b.Save(imageStream, ImageFormat.Png)
            End Using
        End Sub

        Friend Shared Function MakePen(c As Color, width As Single, style As ChartDashStyle) As Pen
            ' Every style but Solid, NotSet included, gives a dashed pen here, whereas the
            ' framework chart draws no line or border at all for a NotSet dash style.
            Return New Pen(c, width) With {.DashStyle = If(style = ChartDashStyle.Solid, DashStyle.Solid, DashStyle.Dash)}
        End Function

        Private Function AreaOf(s As Series) As ChartArea
            Return If(ChartAreas.FirstOrDefault(Function(a) a.Name = s.ChartArea), ChartAreas.FirstOrDefault())
        End Function

        Private Sub Render(g As Graphics, size As Size)
            If AntiAliasing = AntiAliasingStyles.All Then g.SmoothingMode = SmoothingMode.AntiAlias
            If AntiAliasing = AntiAliasingStyles.All AndAlso TextAntiAliasingQuality = TextAntiAliasingQuality.High Then g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.Clear(BackColor)
            If BorderDashStyle <> ChartDashStyle.NotSet AndAlso BorderWidth > 0 Then
                Using p = MakePen(BorderColor, BorderWidth, BorderDashStyle)
                    g.DrawRectangle(p, 0, 0, size.Width - 1, size.Height - 1)
                End Using
            End If
            Dim top As Single = 0
            For Each t In Titles
                Dim sz = g.MeasureString(t.Text, Font)
                g.DrawString(t.Text, Font, Brushes.Black, (size.Width - sz.Width) / 2, top)
                top += sz.Height
            Next
            ' Areas placed automatically share the height below the titles.
            For i = 0 To ChartAreas.Count - 1
                Dim a = ChartAreas(i), h = (size.Height - top) / ChartAreas.Count
                Dim r = If(a.Position.Auto, New RectangleF(0, top + i * h, size.Width, h), Absolute(a.Position.ToRectangleF(), size))
                a.Draw(g, r, Series.Where(Function(s) AreaOf(s) Is a))
            Next
            Dim palette = {Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple, Color.Teal}
            For i = 0 To Series.Count - 1
                Dim s = Series(i), a = AreaOf(s)
                If s.Color.IsEmpty Then s.Color = palette(i Mod palette.Length)
                If a Is Nothing Then Continue For
                g.SetClip(a.Plot)
                s.Draw(g, a)
                g.ResetClip()
            Next
            ' Legends: one line per series shown in it, at the top right corner.
            Dim y As Single = top + 4
            For Each lg In Legends
                For Each s In Series.Where(Function(x) x.IsVisibleInLegend AndAlso (x.Legend = lg.Name OrElse x.Legend = ""))
                    Dim txt = If(s.LegendText = "", s.Name, s.LegendText), sz = g.MeasureString(txt, Font)
                    Using p As New Pen(s.Color, 3)
                        g.DrawLine(p, size.Width - sz.Width - 30, y + sz.Height / 2, size.Width - sz.Width - 10, y + sz.Height / 2)
                    End Using
                    g.DrawString(txt, Font, Brushes.Black, size.Width - sz.Width - 6, y)
                    y += sz.Height
                Next
            Next
            Dim cg As New ChartGraphics(Me, g, size)
            For Each s In Series.ToList()
                RaiseEvent PostPaint(Me, New ChartPaintEventArgs(Me, cg, s))
            Next
            RaiseEvent PostPaint(Me, New ChartPaintEventArgs(Me, cg, Me))
        End Sub

        Friend Shared Function Absolute(r As RectangleF, size As SizeF) As RectangleF
            Return New RectangleF(r.X * size.Width / 100, r.Y * size.Height / 100, r.Width * size.Width / 100, r.Height * size.Height / 100)
        End Function
    End Class

    Public Class ChartPaintEventArgs
        Inherits EventArgs
        Public ReadOnly Property Chart As Chart
        Public ReadOnly Property ChartGraphics As ChartGraphics
        Public ReadOnly Property ChartElement As Object
        Friend Sub New(chart As Chart, graphics As ChartGraphics, element As Object)
            Me.Chart = chart : ChartGraphics = graphics : ChartElement = element
        End Sub
    End Class

    ' Relative positions are percentages of the chart's size, as ElementPosition holds them.
    Public Class ChartGraphics
        Public ReadOnly Property Graphics As Graphics
        Private ReadOnly Chart As Chart, Size As SizeF
        Friend Sub New(chart As Chart, g As Graphics, size As SizeF)
            Me.Chart = chart : Graphics = g : Me.Size = size
        End Sub

        Public Function GetAbsolutePoint(point As PointF) As PointF
            Return New PointF(point.X * Size.Width / 100, point.Y * Size.Height / 100)
        End Function
        Public Function GetAbsoluteRectangle(rectangle As RectangleF) As RectangleF
            Return Chart.Absolute(rectangle, Size)
        End Function
        Public Function GetPositionFromAxis(chartAreaName As String, axis As AxisName, axisValue As Double) As Double
            Dim a = Chart.ChartAreas.First(Function(c) c.Name = chartAreaName)
            If axis = AxisName.X Then Return a.AxisX.ValueToPixelPosition(axisValue) * 100 / Size.Width
            Return a.AxisY.ValueToPixelPosition(axisValue) * 100 / Size.Height
        End Function
    End Class

End Namespace
