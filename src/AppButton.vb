Imports System.Drawing.Drawing2D

''' <summary>
''' A tall toolbar button that shows its Image above its Text on a rounded fill, and raises Click.
''' </summary>
Public Class AppButton
    Inherits Control

    ''' <summary>
    ''' Backing fields whose setters call Invalidate, so the button repaints when any of them
    ''' changes; _hover is set only by the mouse enter and leave handlers below.
    ''' </summary>
    Private _image As Image
    Private _checked As Boolean
    Private _hover As Boolean

    Public Sub New()
        ' OnPaint draws every pixel, and double buffering keeps that flicker-free; ResizeRedraw is
        ' needed because the corner radius, image size and caption band all depend on Width and
        ' Height; SupportsTransparentBackColor allows a Transparent BackColor.
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        ForeColor = Color.WhiteSmoke
        Cursor = Cursors.Hand
    End Sub

    Public Property BorderRadius As Integer = 15
    Public Property CheckedFillColor As Color
    Public Property CheckedFillColor2 As Color
    Public Property FillColor As Color = Color.Transparent
    Public Property FillColor2 As Color = Color.Transparent
    Public Property ImageOpacity As Single
    Public Property ImagePadding As Integer = 20
    Public Property Tooltip As String = ""

    Public Property Checked As Boolean
        Get
            Return _checked
        End Get
        Set(value As Boolean)
            _checked = value
            Invalidate()
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The caption is drawn in OnPaint, so new text needs a repaint.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        _hover = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _hover = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' A checked button uses CheckedFillColor only when it has been set; otherwise, like an
        ' unchecked one, it shows a translucent white overlay while hovered (alpha 48 at the top,
        ' 24 at the bottom) and FillColor the rest of the time.
        Dim top As Color = If(_checked AndAlso Not CheckedFillColor.IsEmpty, CheckedFillColor, If(_hover, Color.FromArgb(48, 255, 255, 255), FillColor))
        Dim bottom As Color = If(_checked AndAlso Not CheckedFillColor2.IsEmpty, CheckedFillColor2, If(_hover, Color.FromArgb(24, 255, 255, 255), FillColor2))
        ' The radius is capped at half the shorter side so that opposite arcs cannot overlap, and
        ' kept at least 1 so the arcs have a size; for example, a 60 x 40 button with BorderRadius
        ' 15 keeps 15, while a 20 x 20 one gets 10.
        Dim r As Integer = Math.Max(1, Math.Min(BorderRadius, Math.Min(Width, Height) \ 2))
        Using path As New GraphicsPath, brush As New LinearGradientBrush(ClientRectangle, top, bottom, LinearGradientMode.Vertical)
            path.AddArc(0, 0, r * 2, r * 2, 180, 90)
            ' The arcs run clockwise from the top-left corner; the - 1 keeps the right and bottom
            ' edges inside the client area.
            path.AddArc(Width - r * 2 - 1, 0, r * 2, r * 2, 270, 90)
            path.AddArc(Width - r * 2 - 1, Height - r * 2 - 1, r * 2, r * 2, 0, 90)
            path.AddArc(0, Height - r * 2 - 1, r * 2, r * 2, 90, 90)
            path.CloseFigure()
            g.FillPath(brush, path)
        End Using

        ' Reserves two lines of the font plus 4 pixels at the bottom for the caption, which
        ' WordBreak lets wrap onto a second line.
        Dim textHeight As Integer = Font.Height * 2 + 4
        If _image IsNot Nothing Then
            ' The image is a square that fits both the width less ImagePadding and the height
            ' above the caption less half the padding; for example, with Width 80, Height 100,
            ' Font.Height 15 and ImagePadding 20, textHeight is 34 and side is Min(60, 56) = 56,
            ' drawn at x 12, y 10.
            Dim side As Integer = Math.Max(1, Math.Min(Width - ImagePadding, Height - textHeight - ImagePadding \ 2))
            g.DrawImage(_image, (Width - side) \ 2, ImagePadding \ 2, side, side)
        End If
        TextRenderer.DrawText(g, Text, Font, New Rectangle(0, Height - textHeight, Width, textHeight), ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top Or TextFormatFlags.WordBreak)
    End Sub

End Class
