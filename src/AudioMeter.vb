Imports System.Drawing.Drawing2D

''' <summary>
''' Selects the axis the meter fills along; Horizontal is the default because it is the first
''' member.
''' </summary>
Public Enum EnumOrientation
    Horizontal
    Vertical
End Enum

''' <summary>
''' A segmented level bar. Value is 0..100; the lower 60% of the segments take ColorLower, up to 80%
''' ColorMiddle, up to 95% ColorJustOver and the rest ColorPeak.
''' </summary>
Public Class AudioMeter
    Inherits Control

    ''' <summary>
    ''' Always within 0..100 because the Value setter clamps it.
    ''' </summary>
    Private _value As Single
    Private _colorLower As Color = Color.Green
    Private _colorMiddle As Color = Color.GreenYellow
    Private _colorJustOver As Color = Color.Orange
    Private _colorPeak As Color = Color.Red

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        BackColor = Color.FromArgb(16, 16, 16)
    End Sub

    Public Property Border As Boolean
    Public Property Gloss As Boolean
    Public Property Rails As Boolean
    Public Property RailsReversed As Boolean
    Public Property RailsWidth As Integer
    Public Property ReduceGraphicUsage As Boolean
    Public Property Segments As Boolean = True
    Public Property SolidSegments As Boolean
    Public Property SegmentCount As Integer = 15
    Public Property DampLevel As Single
    Public Property Orientation As EnumOrientation

    Public Property Value As Single
        Get
            Return _value
        End Get
        Set(value As Single)
            ' Out-of-range levels are clamped, so 120 draws a full bar and -5 an empty one.
            _value = Math.Max(0, Math.Min(100, value))
            Invalidate()
        End Set
    End Property

    Public Property ColorLower As Color
        Get
            Return _colorLower
        End Get
        Set(value As Color)
            _colorLower = value
            Invalidate()
        End Set
    End Property

    Public Property ColorMiddle As Color
        Get
            Return _colorMiddle
        End Get
        Set(value As Color)
            _colorMiddle = value
            Invalidate()
        End Set
    End Property

    Public Property ColorJustOver As Color
        Get
            Return _colorJustOver
        End Get
        Set(value As Color)
            _colorJustOver = value
            Invalidate()
        End Set
    End Property

    Public Property ColorPeak As Color
        Get
            Return _colorPeak
        End Get
        Set(value As Color)
            _colorPeak = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' With Segments off, the bar is a single block whose share is 1, so it takes ColorPeak and
        ' is fully lit for any Value above 0.
        Dim count As Integer = If(Segments, Math.Max(1, SegmentCount), 1)
        Dim horizontal As Boolean = Orientation = EnumOrientation.Horizontal
        Dim length As Integer = If(horizontal, Width, Height)
        ' The number of lit segments as a fraction; for example, 15 segments at Value 50 gives
        ' 7.5, so segments 0 to 7 are lit and 8 to 14 are dimmed.
        Dim lit As Single = count * _value / 100.0F
        For i As Integer = 0 To count - 1
            ' Each segment's colour comes from the fraction of the bar at its far end; with 15
            ' segments that gives nine lower, three middle, two just-over and one peak segment.
            Dim share As Single = (i + 1) / CSng(count)
            Dim c As Color = If(share <= 0.6F, _colorLower, If(share <= 0.8F, _colorMiddle, If(share <= 0.95F, _colorJustOver, _colorPeak)))
            ' Unlit segments keep their band's hue at alpha 40, so the scale stays faintly visible
            ' against the dark background.
            If i >= lit Then c = Color.FromArgb(40, c)
            ' Pixel bounds come from the segment's share of the length, so rounding spreads any
            ' remainder across segments; in segment mode 1 pixel is taken off the end to leave a
            ' gap, so width 150 with 15 segments gives segment 0 the span from 0 to 9.
            Dim a As Integer = CInt(length * i / count), b As Integer = CInt(length * (i + 1) / count) - If(Segments, 1, 0)
            ' Vertical meters fill upward, so segment 0 sits at the bottom.
            Dim rect As Rectangle = If(horizontal, New Rectangle(a, 0, b - a, Height), New Rectangle(0, Height - b, Width, b - a))
            Using brush As New SolidBrush(c)
                e.Graphics.FillRectangle(brush, rect)
            End Using
        Next
        ' Width - 1 and Height - 1 keep the outline's right and bottom edges visible.
        If Border Then e.Graphics.DrawRectangle(Pens.Black, 0, 0, Width - 1, Height - 1)
    End Sub

End Class
