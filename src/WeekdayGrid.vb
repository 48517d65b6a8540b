''' <summary>
''' A clickable weekly schedule grid: seven day rows (Monday to Sunday) by 24 hour columns, where
''' each cell is one on/off hour stored in an HourBit per day. Callers read and write the schedule
''' as per-day bit masks, single cells, or '0'/'1' strings, and every setter repaints the control.
''' The Paint handler lays out cells from the control size minus the label column and header row,
''' and GetHourOrWeekdayFromOffset inverts the same layout to turn mouse points into cells.
''' MouseDown records the start cell, MouseMove builds a clamped drag rectangle, and MouseUp either
''' fills the dragged block or toggles one cell, then raises ValueChanged and clears the mouse
''' state.
''' </summary>
Public Class WeekdayGrid

#Region " Public Properties & Events"

    ''' <summary>
    ''' Raised only from MouseUp after the user changes cells; the programmatic setters below
    ''' repaint but do not raise it.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private bGridLines As Boolean = False
    ''' <summary>
    ''' Entry 0 is Monday through entry 6 for Sunday, because DayOfWeek.Sunday (0) is remapped to 7
    ''' before subtracting 1.
    ''' </summary>
    Private _Hours As New List(Of HourBit) 'for each day of the week

    ''' <summary>
    ''' Width of the day of week column
    ''' </summary>
    Public Property WeekdayWidth() As Single
        Get
            Return _fullDayColumnWidth
        End Get
        Set(value As Single)
            _fullDayColumnWidth = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Left label column; the grid gets the control width minus this value.
    ''' </summary>
    Private _fullDayColumnWidth As Single = 40

    ''' <summary>
    ''' Height of the hours header row
    ''' </summary>
    Public Property HourHeight() As Single
        Get
            Return _fullHourRowHeight
        End Get
        Set(value As Single)
            _fullHourRowHeight = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Top header row; the grid gets the control height minus this value.
    ''' </summary>
    Private _fullHourRowHeight As Single = 18

    ''' <summary>
    ''' Padding size around each hour
    ''' </summary>
    Public Property CellPadding() As Single
        Get
            Return _hourPadding
        End Get
        Set(value As Single)
            _hourPadding = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Subtracted twice from the square cell size to give the dot diameter in Paint.
    ''' </summary>
    Private _hourPadding As Single = 3

    ''' <summary>
    ''' Hours of the given day as a bit mask
    ''' </summary>
    Public Property Hours(ByVal _day As DayOfWeek) As Integer
        Get
            Dim wrk As Integer = 0
            ' Sunday is 0 in DayOfWeek, so it becomes 7 to land on the last entry; a day outside 1
            ' to 7 is ignored and reads as 0.
            If _day = 0 Then _day = 7
            Select Case _day
                Case 1 To 7
                    wrk = _Hours(_day - 1).Value
            End Select
            Return wrk
        End Get
        Set(value As Integer)
            If _day = 0 Then _day = 7
            Select Case _day
                Case 1 To 7
                    _Hours(_day - 1).Value = value
                    Invalidate()
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Single cell of the grid; an hour outside 0 to 23 or an unknown day reads False and is
    ''' ignored on write.
    ''' </summary>
    Public Property Hour(ByVal _day As DayOfWeek, ByVal _hour As Integer) As Boolean
        Get
            Dim ret As Boolean = False
            If _day = 0 Then _day = 7
            Select Case _day
                Case 1 To 7
                    If _hour >= 0 AndAlso _hour <= 23 Then
                        ret = _Hours(_day - 1).BitValue(_hour)
                    End If
            End Select
            Return ret
        End Get
        Set(value As Boolean)
            If _day = 0 Then _day = 7
            Select Case _day
                Case 1 To 7
                    If _hour >= 0 AndAlso _hour <= 23 Then
                        _Hours(_day - 1).BitValue(_hour) = value
                        Me.Invalidate()
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Day to modify. Null to all.
    ''' </summary>
    Public Property HoursString(Optional ByVal _day As DayOfWeek? = Nothing, Optional ByVal _delimit As Boolean = False) As String
        Get
            Dim ret As String = ""
            If _day IsNot Nothing Then
                ' Fallback of 24 zeros is returned when the given day is outside the known range.
                ret = "000000000000000000000000"
                If _day = 0 Then _day = 7
                Select Case _day
                    Case 1 To 7
                        ret = _Hours(_day - 1).ToString
                End Select
            Else
                For i As Integer = 1 To 7
                    ' Days are joined Monday to Sunday, so with delimiting on, the result is seven
                    ' 24-character groups separated by six commas.
                    ret = ret & _Hours(i - 1).ToString & If(i < 7 And _delimit, ",", "")
                Next
            End If
            Return ret
        End Get
        Set(value As String)
            If _day IsNot Nothing Then
                If _day = 0 Then _day = 7
                Select Case _day
                    Case 1 To 7
                        _Hours(_day - 1).String = value
                        Invalidate()
                End Select
            Else
                ' Any comma means the value is split into per-day pieces in Monday-to-Sunday
                ' order; otherwise it is cut into consecutive 24-character chunks.
                If value.IndexOf(","c, 0) > -1 Then
                    Dim index As Integer = 1
                    For Each _str As String In value.Split(","c)
                        _Hours(index - 1).String = _str
                        index += 1
                    Next
                Else
                    Dim index As Integer = 1
                    ' Example: a 168-character string yields seven chunks, starting at positions
                    ' 1, 25, 49 and so on, one per day.
                    For i As Integer = 1 To value.Length Step 24
                        Dim _str As String = Mid(value, i, 24)
                        _Hours(index - 1).String = _str
                        index += 1
                    Next
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property GridLines() As Boolean
        Get
            Return bGridLines
        End Get
        Set(value As Boolean)
            bGridLines = value
            Invalidate()
        End Set
    End Property

    Public Sub AllHoursChecked(_Checked As Boolean)
        On Error Resume Next
        ' &HFFFFFF has the low 24 bits set, one per hour, so every hour is turned on.
        Dim _intvalue As Integer = If(_Checked, &HFFFFFF, 0)
        ' Sunday to Saturday covers DayOfWeek values 0 to 6, so all seven days are written.
        For d As DayOfWeek = DayOfWeek.Sunday To DayOfWeek.Saturday
            Me.Hours(d) = _intvalue
        Next
    End Sub

    ''' <summary>
    ''' Turns a client point into a day and hour through ByRef arguments and returns whether that
    ''' cell is currently checked; if the point is outside the grid, the arguments are left
    ''' untouched and False is returned.
    ''' </summary>
    Private Function GetHourOrWeekdayFromOffset(ByVal _point As Point, ByRef _day As DayOfWeek?, ByRef _hour As Integer?) As Boolean
        On Error Resume Next
        Dim ret As Boolean = False

        Dim usableGridWidth As Single = Me.Width - _fullDayColumnWidth
        Dim usableGridHeight As Single = Me.Height - _fullHourRowHeight
        Dim hourWidth As Single = (usableGridWidth - 1) / 24
        Dim daysHeight As Single = (usableGridHeight - 1) / 7

        If _point.X >= _fullDayColumnWidth AndAlso _point.X <= _fullDayColumnWidth + usableGridWidth Then
            If _point.Y >= _fullHourRowHeight AndAlso _point.Y <= _fullHourRowHeight + usableGridHeight Then
                ' Example: width 520 and the 40 label column give a usable width of 480, so x =
                ' 100 gives floor(60 / 480 * 24) = hour 3; with height 144, y = 40 gives floor(22
                ' / 126 * 7) + 1 = day 2.
                _hour = Math.Floor((_point.X - _fullDayColumnWidth) / usableGridWidth * 24)
                _day = Math.Floor((_point.Y - _fullHourRowHeight) / usableGridHeight * 7) + 1

                ' Row 7 is the Sunday row, stored as DayOfWeek 0 so it matches the mapping used by
                ' Hour.
                If _day = 7 Then _day = DayOfWeek.Sunday

                ' The cell's current state is returned so MouseDown can decide whether a drag sets
                ' or clears cells.
                ret = Hour(_day, _hour)
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Optional image to be used as bullets when checked
    ''' </summary>
    Public Property CheckedImage() As Image
        Get
            Return _CheckedImage
        End Get
        Set
            _CheckedImage = Value
            ' A darkened copy is made once here and drawn instead of the original while the
            ' control is disabled.
            _CheckedImageDimmed = Brightness(Value, -50)
            Invalidate()
        End Set
    End Property
    Private _CheckedImage As Image = Nothing
    Private _CheckedImageDimmed As Image = Nothing

    ''' <summary>
    ''' Color to be used as bullets when checked
    ''' </summary>
    Public Property CheckedColor() As Color
        Get
            Return _CheckedColor
        End Get
        Set
            _CheckedColor = Value
            Invalidate()
        End Set
    End Property
    Private _CheckedColor As Color = ColorTranslator.FromHtml("#00aa00")

    ''' <summary>
    ''' Padding around the image used when checked
    ''' </summary>
    Public Property CheckedImagePadding() As Single
        Get
            Return _CheckedImagePadding
        End Get
        Set
            _CheckedImagePadding = Value
            Invalidate()
        End Set
    End Property
    Private _CheckedImagePadding As Single = 8


    Public Property UnCheckedImage() As Image
        Get
            Return _UnCheckedImage
        End Get
        Set
            _UnCheckedImage = Value
            _UnCheckedImageDimmed = Brightness(Value, -50)
            Invalidate()
        End Set
    End Property
    Private _UnCheckedImage As Image = Nothing
    Private _UnCheckedImageDimmed As Image = Nothing

    ''' <summary>
    ''' Color to be used as bullets when unchecked
    ''' </summary>
    Public Property UnCheckedColor() As Color
        Get
            Return _UnCheckedColor
        End Get
        Set
            _UnCheckedColor = Value
            Invalidate()
        End Set
    End Property
    Private _UnCheckedColor As Color = ColorTranslator.FromHtml("#aa0000")

    ''' <summary>
    ''' Padding around the image used when unchecked
    ''' </summary>
    Public Property UnCheckedImagePadding() As Single
        Get
            Return _UnCheckedImagePadding
        End Get
        Set
            _UnCheckedImagePadding = Value
            Invalidate()
        End Set
    End Property
    Private _UnCheckedImagePadding As Single = 8

#End Region

#Region " Public Members"

    Private _SelectionRectangle As RectangleF? = Nothing
    Private _CanSet As Boolean = False
    Private _MouseOrigin As System.Windows.Forms.MouseEventArgs = Nothing
    Private _selectedDayOfWeek As DayOfWeek? = Nothing
    Private _selectedHour As Integer? = Nothing

    Public Sub New()
        MyBase.new()
        Me.InitializeComponent()

        ' Eight entries are added, and the day mapping only reaches entries 0 to 6.
        For i As Integer = 0 To 7
            _Hours.Add(New HourBit())
        Next
    End Sub

    Private Sub WeekdayGrid_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub WeekdayGrid_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' With this on, any failing drawing statement is skipped and painting carries on.
        On Error Resume Next
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim usableGridWidth As Single = Me.Width - _fullDayColumnWidth
        Dim usableGridHeight As Single = Me.Height - _fullHourRowHeight
        ' One pixel is taken off before dividing so the last grid line stays inside the control.
        Dim hourWidth As Single = (usableGridWidth - 1) / 24
        Dim daysHeight As Single = (usableGridHeight - 1) / 7

        Using _pn As New Pen(Color.FromArgb(100, 255, 255, 255), 1)
            If bGridLines Then
                For _x As Single = 0 To usableGridWidth Step hourWidth
                    e.Graphics.DrawLine(_pn, _fullDayColumnWidth + _x, _fullHourRowHeight, _fullDayColumnWidth + _x, _fullHourRowHeight + usableGridHeight)
                Next
                For _y As Single = 0 To usableGridHeight Step daysHeight
                    e.Graphics.DrawLine(_pn, _fullDayColumnWidth, _fullHourRowHeight + _y, _fullDayColumnWidth + usableGridWidth, _fullHourRowHeight + _y)
                Next
            End If
        End Using

        Dim _day As Integer = 1
        Dim _hour As Integer = 0

        Dim cellWidth As Single = hourWidth
        Dim cellHeight As Single = daysHeight
        ' The smaller of the column width and the row height is used for both, so the dots and
        ' images stay circular and square.
        If cellHeight > cellWidth Then cellHeight = cellWidth
        If cellWidth > cellHeight Then cellWidth = cellHeight


        For _x As Single = 0 To usableGridWidth Step hourWidth
            ' The loop can step once more at about usableGridWidth - 1, and this check skips that
            ' extra column. Example: usable width 480 gives a step of 479/24, so the 25th x is
            ' about 479, and 479 + 3 is not below 480.
            If _x + _hourPadding < usableGridWidth Then
                _day = 1
                For _Y As Single = 0 To usableGridHeight Step daysHeight
                    If _Y + _hourPadding < usableGridHeight Then

                        ' Checked or unchecked color, darkened by half when the control is
                        ' disabled.
                        Using sb As New SolidBrush(If(Hour(_day, _hour),
                                                      If(Me.Enabled, _CheckedColor, ControlPaint.Dark(_CheckedColor, 0.5F)),
                                                      If(Me.Enabled, _UnCheckedColor, ControlPaint.Dark(_UnCheckedColor, 0.5F))))

                            ' The dot is centered in its cell. Example: hourWidth 20 and
                            ' daysHeight 18 give a cell of 18, and padding 3 gives a 12-pixel dot
                            ' at x + 10 - 6.
                            e.Graphics.FillEllipse(sb, _fullDayColumnWidth + _x + (hourWidth / 2) - ((cellWidth - (_hourPadding * 2)) / 2), _fullHourRowHeight + _Y + (daysHeight / 2) - ((cellHeight - (_hourPadding * 2)) / 2), cellWidth - (_hourPadding * 2), cellHeight - (_hourPadding * 2))

                            If Hour(_day, _hour) Then
                                If _CheckedImage IsNot Nothing Then
                                    ' The image is centered the same way but uses its own padding,
                                    ' so it can sit inside or over the colored dot.
                                    e.Graphics.DrawImage(If(Me.Enabled, _CheckedImage, _CheckedImageDimmed), _fullDayColumnWidth + _x + (hourWidth / 2) - ((cellWidth - (_CheckedImagePadding * 2)) / 2), _fullHourRowHeight + _Y + (daysHeight / 2) - ((cellHeight - (_CheckedImagePadding * 2)) / 2), cellWidth - (_CheckedImagePadding * 2), cellHeight - (_CheckedImagePadding * 2))
                                End If
                            Else
                                If _UnCheckedImage IsNot Nothing Then
                                    e.Graphics.DrawImage(If(Me.Enabled, _UnCheckedImage, _UnCheckedImageDimmed), _fullDayColumnWidth + _x + (hourWidth / 2) - ((cellWidth - (_UnCheckedImagePadding * 2)) / 2), _fullHourRowHeight + _Y + (daysHeight / 2) - ((cellHeight - (_UnCheckedImagePadding * 2)) / 2), cellWidth - (_UnCheckedImagePadding * 2), cellHeight - (_UnCheckedImagePadding * 2))
                                End If
                            End If

                        End Using
                        ' Rows are drawn top to bottom as days 1 to 7, matching the layout used by
                        ' GetHourOrWeekdayFromOffset.
                        _day += 1
                    End If
                Next
                _hour += 1
            End If
        Next

        ' Draw the hour and weekday labels
        Dim ampm As Boolean = Me.AMPM()

        Using sb As New SolidBrush(If(Me.Enabled, Me.ForeColor, ControlPaint.Dark(Me.ForeColor, 0.5F)))
            Using _FntWeekdaysText As New Font("Arial", 8, FontStyle.Bold)
                Dim _dt As Date = CDate("1970-1-1 00:00:00")
                For _x As Single = 0 To usableGridWidth - hourWidth Step hourWidth
                    ' Labels come from a clock that starts at midnight and advances one hour per
                    ' column. "ht" gives the hour plus the first letter of the AM/PM designator
                    ' (for example "1A"), "HH" gives "00" to "23", and only the first two
                    ' characters are kept.
                    Dim _str As String = _dt.ToString(If(ampm, "ht", "HH")).Substring(0, 2)
                    Dim measure As SizeF = e.Graphics.MeasureString(_str, _FntWeekdaysText)
                    e.Graphics.DrawString(_str, _FntWeekdaysText, sb, _fullDayColumnWidth + _x + (hourWidth / 2 - measure.Width / 2), 0)
                    _dt = _dt.AddHours(1)
                Next

                _day = 1
                ' Rows start below the header, and the counter guard stops at seven labels even if
                ' the float loop runs one step further.
                For _y As Single = _fullHourRowHeight To _fullHourRowHeight + usableGridHeight Step daysHeight
                    If _day < 8 Then
                        ' With Monday as the first day, day 1 is Monday and day 7 is Sunday,
                        ' matching the row order of the cells.
                        Dim _str As String = WeekdayName(_day, True, FirstDayOfWeek.Monday)
                        Dim measure As SizeF = e.Graphics.MeasureString(_str, _FntWeekdaysText)
                        e.Graphics.DrawString(_str, _FntWeekdaysText, sb, 0, _y + (daysHeight / 2 - measure.Height / 2))
                        _day += 1
                    End If
                Next
            End Using
        End Using

        ' The drag rectangle from MouseMove is drawn last, so it sits over the cells as a faint
        ' white overlay.
        If _SelectionRectangle IsNot Nothing Then
            Using firstRect As New SolidBrush(Color.FromArgb(20, 255, 255, 255))
                e.Graphics.FillRectangle(firstRect, _SelectionRectangle.Value)
                Using outline As New Pen(Color.FromArgb(100, 255, 255, 255), 1)
                    e.Graphics.DrawRectangle(outline, Rectangle.Round(_SelectionRectangle.Value))
                End Using
            End Using
        End If
    End Sub

    Private Sub WeekdayGrid_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Only presses strictly inside the grid start a click or drag; a press on the labels
            ' clears any origin instead.
            If e.X > _fullDayColumnWidth And e.Y > _fullHourRowHeight Then
                _MouseOrigin = e

                Dim _day As DayOfWeek? = Nothing
                Dim _hour As Integer? = Nothing

                ' The pressed cell and its current state are kept until MouseUp; _CanSet holds
                ' whether that cell was checked.
                Dim _canChange As Boolean = GetHourOrWeekdayFromOffset(e.Location, _day, _hour)

                If _day IsNot Nothing AndAlso _hour IsNot Nothing Then
                    _selectedDayOfWeek = _day
                    _selectedHour = _hour
                    _CanSet = _canChange
                    Exit Sub
                End If
            Else
                _MouseOrigin = Nothing
            End If
        End If
    End Sub

    Private Sub WeekdayGrid_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If _MouseOrigin IsNot Nothing Then
            ' A move to the same point as the press builds no rectangle, so a plain click still
            ' reaches the toggle branch in MouseUp.
            If e.Location <> _MouseOrigin.Location Then
                Dim l As Single = _MouseOrigin.Location.X
                Dim w As Single = e.Location.X - _MouseOrigin.X
                Dim t As Single = _MouseOrigin.Location.Y
                Dim h As Single = e.Location.Y - _MouseOrigin.Y

                ' The rectangle is normalized so dragging left or up still gives a positive width
                ' and height.
                If e.Location.X < l Then
                    l = e.Location.X
                    w = _MouseOrigin.Location.X - l
                End If
                If e.Location.Y < t Then
                    t = e.Location.Y
                    h = _MouseOrigin.Location.Y - t
                End If
                ' It is clamped to the grid area on the left and top and kept inside the control
                ' on the right and bottom.
                If l < _fullDayColumnWidth Then
                    l = _fullDayColumnWidth
                    w = _MouseOrigin.Location.X - l
                End If
                If l + w > Me.Width Then
                    w = Me.Width - l - 1
                End If
                If t < _fullHourRowHeight Then
                    t = _fullHourRowHeight
                    h = _MouseOrigin.Location.Y - t
                End If
                If t + h > Me.Height Then
                    h = Me.Height - t - 1
                End If
                _SelectionRectangle = New Rectangle(l, t, w, h)
                ' Refresh repaints at once rather than waiting, so the rectangle follows the
                ' mouse.
                Refresh()
            End If
        End If
    End Sub

    Private Sub WeekdayGrid_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If _SelectionRectangle IsNot Nothing Then
                Dim _day(1) As DayOfWeek, _hour(1) As Integer
                ' The top-left and bottom-right corners of the drag are resolved to cells, and
                ' every cell between them is changed.
                GetHourOrWeekdayFromOffset(New Point(_SelectionRectangle.Value.X, _SelectionRectangle.Value.Y), _day(0), _hour(0))
                GetHourOrWeekdayFromOffset(New Point(_SelectionRectangle.Value.X + _SelectionRectangle.Value.Width, _SelectionRectangle.Value.Y + _SelectionRectangle.Value.Height), _day(1), _hour(1))
                For _i As Integer = 0 To 1
                    ' Sunday is moved from 0 to 7 so the min/max range follows the
                    ' Monday-to-Sunday row order.
                    If _day(_i) = 0 Then _day(_i) = 7
                Next
                Dim _minDayOfWeek As DayOfWeek = Math.Min(_day(0), _day(1))
                Dim _minHour As Integer = Math.Min(_hour(0), _hour(1))
                Dim _maxDayOfWeek As DayOfWeek = Math.Max(_day(0), _day(1))
                Dim _maxHour As Integer = Math.Max(_hour(0), _hour(1))

                For _h As Integer = _minHour To _maxHour
                    For _d As DayOfWeek = _minDayOfWeek To _maxDayOfWeek
                        ' Each cell in the block gets the opposite of the starting cell's state.
                        ' Example: a drag that starts on an unchecked cell checks the whole block.
                        Me.Hour(_d, _h) = Not _CanSet
                    Next
                Next
                RaiseEvent ValueChanged(Me, e)
            Else
                If _selectedDayOfWeek IsNot Nothing AndAlso _selectedHour IsNot Nothing Then
                    ' A press and release with no drag toggles only the pressed cell.
                    Me.Hour(_selectedDayOfWeek, _selectedHour) = Not Me.Hour(_selectedDayOfWeek, _selectedHour)
                    RaiseEvent ValueChanged(Me, e)
                End If
            End If
        End If

        ' All mouse state is cleared on every release, whatever the button, so the next press
        ' starts fresh.
        _selectedDayOfWeek = Nothing
        _selectedHour = Nothing
        _MouseOrigin = Nothing
        _SelectionRectangle = Nothing
        Invalidate()
    End Sub

    Private Sub WeekdayGrid_MouseLeave(sender As Object, e As System.EventArgs) Handles Me.MouseLeave
        ' Leaving the control drops a pending click or drag without changing any cell.
        _selectedDayOfWeek = Nothing
        _selectedHour = Nothing
        _MouseOrigin = Nothing
        _SelectionRectangle = Nothing
        Invalidate()
    End Sub
#End Region

#Region " Misc Functions"

    ''' <summary>
    ''' Same effect as AllHoursChecked: each of the seven days gets all 24 bits or none.
    ''' </summary>
    Public Sub SetAllHours(ByVal Enable As Boolean)
        For _day As DayOfWeek = DayOfWeek.Sunday To DayOfWeek.Saturday
            Me.Hours(_day) = If(Enable, &HFFFFFF, 0)
        Next
    End Sub

    ''' <summary>
    ''' Gets a boolean value that indicates if the system format time enables AM / PM
    ''' </summary>
    Public Function AMPM() As Boolean
        On Error Resume Next
        With Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            ' The current time is formatted with the default pattern, and the check looks for a
            ' non-empty AM or PM designator in it, which shows that the culture uses a 12-hour
            ' clock.
            Return (.AMDesignator <> "" AndAlso Now.ToString.Contains(.AMDesignator)) Or (.PMDesignator <> "" AndAlso Now.ToString.Contains(.PMDesignator))
        End With
    End Function
#End Region

End Class

''' <summary>
''' Holds one day's 24 hours as booleans and converts them to and from a bit mask (bit i is hour i)
''' and a 24-character '0'/'1' string.
''' </summary>
Public Class HourBit
    Private BitValues() As Integer
    Private iBits() As Boolean
    Public Sub New()
        ReDim BitValues(23)
        ReDim iBits(23)

        ' Each entry holds the bit weight of its hour, 2 to the power of the index, from 1 up to
        ' 8388608 for hour 23.
        BitValues(0) = 1
        Dim _value As Integer = 1
        For i As Integer = 1 To 23
            BitValues(i) = _value * 2
            _value *= 2
        Next
    End Sub

    Public Property BitValue(ByVal _Hour As Integer) As Boolean
        Get
            Dim ret As Boolean = False
            If _Hour >= 0 AndAlso _Hour <= 23 Then
                ret = iBits(_Hour)
            End If
            Return ret
        End Get
        Set(value As Boolean)
            If _Hour >= 0 AndAlso _Hour <= 23 Then
                iBits(_Hour) = value
            End If
        End Set
    End Property

    Public Property [String] As String
        Get
            Return Me.ToString
        End Get
        Set(value As String)
            Dim _W As String = value
            For i As Integer = 1 To _W.Length
                If i < 25 Then
                    ' Character i sets hour i - 1. Only "1" checks it and any other character
                    ' clears it; characters past 24 are ignored, and hours past the end of a short
                    ' string keep their old state.
                    iBits(i - 1) = Mid(_W, i, 1) = "1"
                End If
            Next
        End Set
    End Property

    Public ReadOnly Property ToString As String
        Get
            Dim s As String = ""
            For i As Integer = 23 To 0 Step -1
                ' CInt(True) is -1 in VB, so Math.Abs turns each hour into "1" or "0".
                s &= Math.Abs(CInt(iBits(i))).ToString
            Next
            ' The string is built from hour 23 down to hour 0 and then reversed, so the first
            ' character is hour 0. Example: hours 0 and 2 give "101" followed by 21 zeros.
            Return StrReverse(s)
        End Get
    End Property

    Public Property Value() As Integer
        Get
            Dim ires As Integer = 0
            For i As Integer = 0 To 23
                ' Example: hours 0 and 2 checked give 1 Or 4 = 5.
                ires = ires Or If(iBits(i), BitValues(i), 0)
            Next
            Return ires
        End Get
        Set(value As Integer)
            For i As Integer = 0 To 23
                ' Bits above 23 in the value have no hour and are ignored.
                iBits(i) = (value And BitValues(i)) <> 0
            Next
        End Set
    End Property
End Class

Public Module BitmapExtensions
    ''' <summary>
    ''' Returns a new image, a Bitmap clone of the input, changed by a color matrix, or Nothing for
    ''' a null image; a level of 0 returns a plain clone.
    ''' </summary>
    Public Function Brightness(ByVal _Image As Image, ByVal _BrightnessLevel As Single) As Image
        On Error Resume Next
        Dim ret As Bitmap = Nothing
        If _Image IsNot Nothing Then

            Dim c As Single = 0
            If _BrightnessLevel > 0 Then
                c = 1
            ElseIf _BrightnessLevel < 0 Then
                c = -1
                ' For a negative level this gives its absolute value, so -50 becomes 50 with c =
                ' -1.
                _BrightnessLevel = 100 - (100 + _BrightnessLevel)
            End If

            If c = 0 Then
                Return DirectCast(_Image.Clone(), Bitmap)
            Else
                ret = DirectCast(_Image.Clone(), Bitmap)
                Dim _Rectangle As New Rectangle(0, 0, ret.Width, ret.Height)

                'create an Graphics object from the image 
                Using g As Graphics = Graphics.FromImage(ret)

                    'create the color matrix object 
                    Dim imageAttributes As New Imaging.ImageAttributes()

                    ' Only the alpha row is non-zero, so each output channel is c times the source
                    ' alpha and the new alpha is the source alpha times level/100. For -50, that
                    ' draws black at half the source alpha back over the clone.
                    imageAttributes.SetColorMatrix(New Imaging.ColorMatrix(New Single()() _
                    {
                        New Single(4) {}, _
                        New Single(4) {}, New Single(4) {}, _
                        New Single(4) {c, c, c, _BrightnessLevel / 100, 0}, _
                        New Single(4) {}
                    }))

                    'now draw the image 
                    g.DrawImage(ret, _Rectangle, 0, 0, ret.Width, ret.Height, GraphicsUnit.Pixel, imageAttributes)
                    imageAttributes.Dispose()
                End Using
            End If
        End If
        Return ret
    End Function
End Module
