' User control that paints a filled, outlined rounded shape behind an inner label. Text and Font
' pass straight through to lblText. NotifyBackColor and BorderWidth live in fields here, and their
' setters call Refresh so that the Paint handler redraws with the new values. Each paint picks a
' square corner size from the smaller of width and height, trims the client area by the border
' width, then fills the rounded outline with NotifyBackColor and strokes it with a white pen.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class NotifyLabel

    ''' <summary>
    ''' Serves both as the pen width in pixels and as the amount trimmed from the right and bottom
    ''' of the drawing area.
    ''' </summary>
    Private mBorderWidth As Integer = 5
    Private mNotifyBackColor As Color = System.Drawing.ColorTranslator.FromHtml("#aa0000")

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Bindable(True), EditorBrowsable(EditorBrowsableState.Always)>
    Overrides Property Text() As String
        Get
            Return Me.lblText.Text
        End Get
        Set(ByVal value As String)
            Me.lblText.Text = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Bindable(True)>
    Overrides Property Font() As Font
        Get
            Return Me.lblText.Font
        End Get
        Set(ByVal value As Font)
            Me.lblText.Font = value
            Me.Refresh()
        End Set
    End Property


    Property NotifyBackColor() As Color
        Get
            Return Me.mNotifyBackColor
        End Get
        Set(ByVal value As Color)
            Me.mNotifyBackColor = value
            Me.Refresh()
        End Set
    End Property

    Property BorderWidth() As Integer
        Get
            Return Me.mBorderWidth
        End Get
        Set(ByVal value As Integer)
            Me.mBorderWidth = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Reads ClientRectangle from e through late binding. The origin stays at 0,0 and only the size
    ''' shrinks, so a 100x40 control with border 5 gives a 95x35 rectangle.
    ''' </summary>
    Private Function DisplayRectangle(ByVal e As Object) As Rectangle
        Dim d As Rectangle = e.ClientRectangle
        Return New Rectangle(0, 0, d.Width - Me.mBorderWidth, d.Height - Me.mBorderWidth)
    End Function

    ''' <summary>
    ''' Traces the outline clockwise from the top edge. Each straight segment is inset by half the
    ''' radius, and each corner is a 90-degree arc in a radius-sized box, starting at 270 degrees
    ''' for the top-right corner.
    ''' </summary>
    Private Sub DrawRoundRectangle(ByVal e As Object, ByVal g As Graphics, ByVal pen As Pen, ByVal baseRect As Rectangle, ByVal radius As Size)
        Dim sm As SmoothingMode = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.AntiAlias

        Dim path As GraphicsPath = New GraphicsPath()
        path.AddLine(baseRect.Left + radius.Width \ 2, baseRect.Top, baseRect.Right - radius.Width \ 2, baseRect.Top)
        path.AddArc(baseRect.Right - radius.Width, baseRect.Top, radius.Width, radius.Height, 270, 90)
        path.AddLine(baseRect.Right, baseRect.Top + radius.Height \ 2, baseRect.Right, baseRect.Bottom - radius.Height \ 2)
        path.AddArc(baseRect.Right - radius.Width, baseRect.Bottom - radius.Height, radius.Width, radius.Height, 0, 90)
        path.AddLine(baseRect.Right - radius.Width \ 2, baseRect.Bottom, baseRect.Left + radius.Width \ 2, baseRect.Bottom)
        path.AddArc(baseRect.Left, baseRect.Bottom - radius.Height, radius.Width, radius.Height, 90, 90)
        path.AddLine(baseRect.Left, baseRect.Bottom - radius.Height \ 2, baseRect.Left, baseRect.Top + radius.Height \ 2)
        path.AddArc(baseRect.Left, baseRect.Top, radius.Width, radius.Height, 180, 90)

        ' Both gradient stops use the same colour, so the fill is solid. The brush spans the full
        ' ClientRectangle rather than baseRect.
        Dim br As LinearGradientBrush = New LinearGradientBrush(Me.ClientRectangle, Me.mNotifyBackColor, Me.mNotifyBackColor, LinearGradientMode.Horizontal)
        g.FillPath(br, path)
        br.Dispose()
        path.Dispose()

        ' The outline is stroked segment by segment along the same coordinates as the path,
        ' because the path was already disposed.
        g.DrawLine(pen, baseRect.Left + radius.Width \ 2, baseRect.Top, baseRect.Right - radius.Width \ 2, baseRect.Top)
        g.DrawArc(pen, baseRect.Right - radius.Width, baseRect.Top, radius.Width, radius.Height, 270, 90)
        g.DrawLine(pen, baseRect.Right, baseRect.Top + radius.Height \ 2, baseRect.Right, baseRect.Bottom - radius.Height \ 2)
        g.DrawArc(pen, baseRect.Right - radius.Width, baseRect.Bottom - radius.Height, radius.Width, radius.Height, 0, 90)
        g.DrawLine(pen, baseRect.Right - radius.Width \ 2, baseRect.Bottom, baseRect.Left + radius.Width \ 2, baseRect.Bottom)
        g.DrawArc(pen, baseRect.Left, baseRect.Bottom - radius.Height, radius.Width, radius.Height, 90, 90)
        g.DrawLine(pen, baseRect.Left, baseRect.Bottom - radius.Height \ 2, baseRect.Left, baseRect.Top + radius.Height \ 2)
        g.DrawArc(pen, baseRect.Left, baseRect.Top, radius.Width, radius.Height, 180, 90)

        ' Restores the caller's smoothing mode so that anti-aliasing does not leak into later
        ' drawing on this Graphics.
        g.SmoothingMode = sm
    End Sub

    Private Sub NotifyLabel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub NotifyLabel_Paint(ByVal sender As Object, ByVal e As Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' These two checks leave d and h both equal to the smaller dimension, making the corner
        ' box square. For example, 200x40 gives a 40x40 radius size.
        Dim d As Integer = Me.Width
        Dim h As Integer = Me.Height
        If d > h Then
            d = h
        End If
        If h > d Then
            h = d
        End If
        ' The pen width equals BorderWidth, the same amount DisplayRectangle trims. Using disposes
        ' the pen after drawing.
        Using border As New Pen(Color.White, Me.mBorderWidth)
            DrawRoundRectangle(sender, e.Graphics, border, DisplayRectangle(sender), New Size(d, h))
        End Using
    End Sub
End Class
