''' <summary>
''' Draws progress as a pie that fills clockwise from the top, sweeping Value/Maximum of a full
''' circle over a gradient background disk, and repaints whenever either property changes. The arc's
''' opacity follows the same fraction, so a small amount of progress shows faintly. While Animate is
''' on, the timer turns the arc's start point by 5 degrees a tick, but only while progress is
''' strictly between 0 and Maximum.
''' </summary>
Public Class ProgressPie

    Dim val As Single = 0
    Dim max As Single = 100
    Dim midColor As Color = Color.ForestGreen
    Dim outlineColor As Color = Color.GreenYellow
    Dim highColor As Color = Color.Lime
    Dim lowColor As Color = Color.DarkGreen
    
    ''' <summary>
    ''' Degrees added to the -90 start angle (12 o'clock), advanced by Timer1_Tick.
    ''' </summary>
    Dim origin As Integer = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Each paint clears and redraws the whole control, so double buffering keeps that from
        ' flickering.
        SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

#Region "Properties"

    ''' <summary>
    ''' The color setters don't invalidate, so a new color shows only at the next repaint.
    ''' </summary>
    Public Property [PieUpperColor]() As Color
        Get
            Return highColor
        End Get
        Set(ByVal Value As Color)
            highColor = Value
        End Set
    End Property

    Public Property [PieOutlineColor]() As Color
        Get
            Return outlineColor
        End Get
        Set(ByVal Value As Color)
            outlineColor = Value
        End Set
    End Property

    Public Property [PieMiddleColor]() As Color
        Get
            Return midColor
        End Get
        Set(ByVal Value As Color)
            midColor = Value
        End Set
    End Property

    Public Property [PieLowerColor]() As Color
        Get
            Return lowColor
        End Get
        Set(ByVal Value As Color)
            lowColor = Value
        End Set
    End Property

    Public Property [Value]() As Single
        Get
            Return val
        End Get
        Set(ByVal Value As Single)
            ' Value isn't clamped here. OnPaint clamps the field itself, so after a paint, setting
            ' 150 with a Maximum of 100 reads back as 100.
            val = Value
            Invalidate()
        End Set
    End Property

    Public Property [Maximum]() As Single
        Get
            Return max
        End Get
        Set(ByVal Value As Single)
            max = Value
            Invalidate()
        End Set
    End Property

    Public Property [Animate]() As Boolean
        Get
            Return Timer1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Timer1.Enabled = Value
        End Set
    End Property

    Public Property [AnimationSpeed]() As Integer
        Get
            Return Timer1.Interval
        End Get
        Set(ByVal Value As Integer)
            Timer1.Interval = Value
        End Set
    End Property

#End Region 'Properties


    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
        Dim theThickness As Integer = 2

        ' A 2-pixel inset on each side: a 50x50 control gives the rectangle (2,2,46,46).
        Dim theOuterRectangle As New Rectangle(theThickness, theThickness, Me.Width - (theThickness * 2), Me.Height - (theThickness * 2))

        pe.Graphics.Clear(Me.BackColor)
        pe.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim theArcBrush As Drawing2D.LinearGradientBrush
        Dim theBackgroundBrush As Drawing2D.LinearGradientBrush

        Dim theAngle As Single

        If val > max Then val = max
        If val < 0 Then val = 0

        ' For example, 25 of 100 gives a 90-degree sweep.
        theAngle = ((val / max) * 360)
        If theAngle > 360 Then theAngle = 360
        If theAngle < 0 Then theAngle = 0

        ' At zero the background gets alpha 155; otherwise it is opaque. Both ends use the upper
        ' color halved and the lower color divided by three.
        If val = 0 Then
            theBackgroundBrush = New Drawing2D.LinearGradientBrush(theOuterRectangle, Color.FromArgb(155, highColor.R / 2, highColor.G / 2, highColor.B / 2), Color.FromArgb(155, lowColor.R / 3, lowColor.G / 3, lowColor.B / 3), 90.0F, True)
        Else
            theBackgroundBrush = New Drawing2D.LinearGradientBrush(theOuterRectangle, Color.FromArgb(highColor.R / 2, highColor.G / 2, highColor.B / 2), Color.FromArgb(lowColor.R / 3, lowColor.G / 3, lowColor.B / 3), 90.0F, True)
        End If
        ' Arc opacity grows with progress: 50 of 100 gives alpha 128. A Maximum of 0 leaves the
        ' value 0, and so the arc transparent.
        theArcBrush = New Drawing2D.LinearGradientBrush(theOuterRectangle, Color.FromArgb(If(max = 0, 0, val / max) * 255, highColor), Color.FromArgb(If(max = 0, 0, val / max) * 255, Color.FromArgb(midColor.R / 2, midColor.G / 2, midColor.B / 2)), 90.0F, True)

        ' The background always fills the full circle, starting from the top.
        pe.Graphics.FillPie(theBackgroundBrush, theOuterRectangle, -90.0F, 360.0F)
        If theAngle > 0 Then
            pe.Graphics.FillPie(theArcBrush, theOuterRectangle, -90 + origin, theAngle)
        End If

        If theAngle > 0 Then
            ' The outline is drawn only while progress is incomplete.
            If val < max Then
                Using theOutlinePen As New Pen(outlineColor)
                    pe.Graphics.DrawPie(theOutlinePen, theOuterRectangle, -90 + origin, theAngle)
                End Using
            End If
            
        End If
        theArcBrush.Dispose()
        theBackgroundBrush.Dispose()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' At 5 degrees a tick, one revolution takes 72 ticks: an origin of 355 moves to 360 and
        ' wraps to 0.
        If val < max And val > 0 Then
            origin = origin + 5
            If origin >= 360 Then
                origin = 0
            End If
            Invalidate()
        End If
    End Sub

End Class
