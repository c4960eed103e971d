' Stand-in for the Analog.AnalogClock control (a third-party clock library that can't be had here).
' Paints the current time as a round clock face, ticking once a second; only the members that
' FrmMain's designer sets. Theme, ThemeMask and ThemeImage are kept but draw no different face.
Namespace Global.Analog
    Public Class AnalogClock
        Inherits Global.System.Windows.Forms.Control
        Public Enum Themes
            ClassicWithSoftShading
        End Enum
        Public Enum Masks
            None
        End Enum
        Public Property Theme As Themes
        Public Property ThemeMask As Masks
        Public Property ThemeDotColor As Color = Color.Yellow
        Public Property ThemeImage As Image
        Private WithEvents Tick As New Global.System.Windows.Forms.Timer With {.Interval = 1000, .Enabled = True}

        Public Sub New()
            DoubleBuffered = True
        End Sub

        Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As Global.System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            Dim G As Graphics = e.Graphics, R As Single = Math.Min(Width, Height) / 2.0F - 4, C As New PointF(Width / 2.0F, Height / 2.0F)
            G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            G.DrawEllipse(Pens.White, C.X - R, C.Y - R, 2 * R, 2 * R)
            Using Dot As New SolidBrush(ThemeDotColor)
                For i As Integer = 0 To 11
                    Dim P As PointF = Hand(C, R * 0.9F, i / 12.0)
                    G.FillEllipse(Dot, P.X - 3, P.Y - 3, 6, 6)
                Next
            End Using
            Dim T As Date = Now
            Using HourPen As New Pen(Color.White, 5), MinutePen As New Pen(Color.White, 3)
                G.DrawLine(HourPen, C, Hand(C, R * 0.5F, (T.Hour Mod 12 + T.Minute / 60.0) / 12))
                G.DrawLine(MinutePen, C, Hand(C, R * 0.75F, (T.Minute + T.Second / 60.0) / 60))
            End Using
            G.DrawLine(Pens.Red, C, Hand(C, R * 0.85F, T.Second / 60.0))
        End Sub

        ''' <summary>The point at Length from the centre, Part of a full turn clockwise from twelve.</summary>
        Private Shared Function Hand(ByVal C As PointF, ByVal Length As Single, ByVal Part As Double) As PointF
            Return New PointF(C.X + Length * CSng(Math.Sin(Part * 2 * Math.PI)), C.Y - Length * CSng(Math.Cos(Part * 2 * Math.PI)))
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Tick.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
