' Stand-in for the commercial control library's radial gauge.

Namespace Infragistics.Win.DataVisualization

    Public Class SolidColorBrush
        Public ReadOnly Property Color As Color

        Public Sub New(color As Color)
            Me.Color = color
        End Sub
    End Class

    ''' <summary>A dial from 0 to 100 over three quarters of a circle, with a needle at Value and Value written below.</summary>
    Public Class UltraRadialGauge
        Inherits Control
        Implements ISupportInitialize

        Private _value As Double
        Public Property MinorTickCount As Double
        Public Property NeedleBrush As New SolidColorBrush(Color.Red)
        Public Property NeedlePivotBrush As New SolidColorBrush(Color.DarkRed)
        Public Property ScaleBrush As New SolidColorBrush(Color.Gainsboro)

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Value As Double
            Get
                Return _value
            End Get
            Set(value As Double)
                _value = value
                Invalidate()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim radius As Single = Math.Min(ClientSize.Width, ClientSize.Height) / 2.0F - 12
            If radius <= 0 Then Return
            Dim center As New PointF(ClientSize.Width / 2.0F, ClientSize.Height / 2.0F)
            ' The scale is fixed here at 0 to 100 over 270 degrees, with a labelled major tick
            ' every 10; the library's gauge takes its range and intervals from settings such as
            ' MinimumValue, MaximumValue and Interval.
            Dim pointAt = Function(part As Double, r As Single)
                              Dim angle As Double = (135 + 270 * part) * Math.PI / 180
                              Return New PointF(center.X + r * CSng(Math.Cos(angle)), center.Y + r * CSng(Math.Sin(angle)))
                          End Function
            Using scalePen As New Pen(ScaleBrush.Color, radius / 8)
                g.DrawArc(scalePen, center.X - radius * 0.9F, center.Y - radius * 0.9F, radius * 1.8F, radius * 1.8F, 135, 270)
            End Using
            Dim minorTicks As Integer = CInt(Math.Max(1, MinorTickCount))
            For tick As Integer = 0 To 10 * minorTicks
                Dim major As Boolean = tick Mod minorTicks = 0
                g.DrawLine(Pens.DimGray, pointAt(tick / (10 * minorTicks), radius * If(major, 0.72F, 0.78F)), pointAt(tick / (10 * minorTicks), radius * 0.82F))
                If major Then
                    Dim label As String = (10 * (tick \ minorTicks)).ToString()
                    Dim at As PointF = pointAt(tick / (10 * minorTicks), radius * 0.6F)
                    Dim size As SizeF = g.MeasureString(label, Font)
                    g.DrawString(label, Font, Brushes.DimGray, at.X - size.Width / 2, at.Y - size.Height / 2)
                End If
            Next
            Dim share As Double = If(Double.IsNaN(_value), 0, Math.Max(0, Math.Min(100, _value)) / 100)
            Using needle As New Pen(NeedleBrush.Color, Math.Max(2, radius / 30)) With {.EndCap = LineCap.Triangle}
                g.DrawLine(needle, center, pointAt(share, radius * 0.78F))
            End Using
            Using pivot As New SolidBrush(NeedlePivotBrush.Color)
                g.FillEllipse(pivot, center.X - radius / 12, center.Y - radius / 12, radius / 6, radius / 6)
            End Using
            Using valueFont As New Font(Font.FontFamily, Math.Max(8, radius / 8), FontStyle.Bold)
                Dim text As String = _value.ToString("0.#")
                Dim size As SizeF = g.MeasureString(text, valueFont)
                g.DrawString(text, valueFont, Brushes.Black, center.X - size.Width / 2, center.Y + radius * 0.45F)
            End Using
        End Sub
    End Class

End Namespace
