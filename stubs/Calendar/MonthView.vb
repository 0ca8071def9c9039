' Stand-in for the MonthView control of the System.Windows.Forms.Calendar library: as many months
' as fit, one under the other, with arrows to page through them. Clicking a day selects it,
' dragging or shift-clicking selects a range, and SelectionChanged follows.
' Only the members that frmCalendar uses are here.
Imports System.Drawing
Imports System.Globalization

Namespace System.Windows.Forms.Calendar

    Public Class MonthView
        Inherits Control

        Public Event SelectionChanged As EventHandler

        Private _month As New Date(Date.Today.Year, Date.Today.Month, 1)
        Private _anchor As Date = Date.Today
        Private _selecting As Boolean

        Public Property ArrowsColor As Color = SystemColors.Window
        Public Property ArrowsSelectedColor As Color = Color.Gold
        Public Property DayBackgroundColor As Color = Color.Empty
        Public Property DayGrayedText As Color = SystemColors.GrayText
        Public Property DaySelectedBackgroundColor As Color = SystemColors.Highlight
        Public Property DaySelectedColor As Color = SystemColors.WindowText
        Public Property DaySelectedTextColor As Color = SystemColors.HighlightText
        Public Property ItemPadding As New Padding(2)
        Public Property MonthTitleColor As Color = SystemColors.ActiveCaption
        Public Property MonthTitleColorInactive As Color = SystemColors.InactiveCaption
        Public Property MonthTitleTextColor As Color = SystemColors.ActiveCaptionText
        Public Property MonthTitleTextColorInactive As Color = SystemColors.InactiveCaptionText
        Public Property TodayBorderColor As Color = Color.Maroon
        Public ReadOnly Property SelectionStart As Date = Date.Today
        Public ReadOnly Property SelectionEnd As Date = Date.Today

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
        End Sub

        Private ReadOnly Property CellSize As Size
            Get
                Return New Size(Math.Max(1, ClientSize.Width \ 7), Font.Height + ItemPadding.Vertical + 4)
            End Get
        End Property

        ''' <summary>Title, weekday names and six weeks.</summary>
        Private ReadOnly Property MonthHeight As Integer
            Get
                Return CellSize.Height * 8
            End Get
        End Property

        Private ReadOnly Property MonthCount As Integer
            Get
                Return Math.Max(1, ClientSize.Height \ MonthHeight)
            End Get
        End Property

        Private Shared Function FirstCell(month As Date) As Date
            Dim first As DayOfWeek = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            Return month.AddDays(-((7 + month.DayOfWeek - first) Mod 7))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim cell As Size = CellSize
            For m As Integer = 0 To MonthCount - 1
                Dim month As Date = _month.AddMonths(m)
                Dim top As Integer = m * MonthHeight
                Dim title As New Rectangle(0, top, cell.Width * 7, cell.Height)
                Using b As New SolidBrush(If(Focused, MonthTitleColor, MonthTitleColorInactive))
                    g.FillRectangle(b, title)
                End Using
                TextRenderer.DrawText(g, month.ToString("MMMM yyyy"), Font, title, If(Focused, MonthTitleTextColor, MonthTitleTextColorInactive),
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Using b As New SolidBrush(ArrowsColor)
                    Dim cy As Integer = top + cell.Height \ 2, h As Integer = cell.Height \ 4
                    If m = 0 Then g.FillPolygon(b, {New Point(6, cy), New Point(6 + h * 2, cy - h * 2), New Point(6 + h * 2, cy + h * 2)})
                    If m = MonthCount - 1 Then
                        Dim x As Integer = title.Right - 6
                        g.FillPolygon(b, {New Point(x, cy), New Point(x - h * 2, cy - h * 2), New Point(x - h * 2, cy + h * 2)})
                    End If
                End Using
                Dim day As Date = FirstCell(month)
                For c As Integer = 0 To 6
                    TextRenderer.DrawText(g, day.AddDays(c).ToString("ddd").Substring(0, 2), Font, New Rectangle(c * cell.Width, top + cell.Height, cell.Width, cell.Height),
                                          DayGrayedText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Next
                For w As Integer = 0 To 5
                    For c As Integer = 0 To 6
                        Dim r As New Rectangle(c * cell.Width, top + (w + 2) * cell.Height, cell.Width, cell.Height)
                        Dim inner As Rectangle = Rectangle.FromLTRB(r.Left + ItemPadding.Left, r.Top + ItemPadding.Top, r.Right - ItemPadding.Right, r.Bottom - ItemPadding.Bottom)
                        Dim selected As Boolean = day >= SelectionStart AndAlso day <= SelectionEnd
                        Dim back As Color = If(selected, DaySelectedBackgroundColor, DayBackgroundColor)
                        If Not back.IsEmpty Then
                            Using b As New SolidBrush(back)
                                g.FillRectangle(b, inner)
                            End Using
                        End If
                        If selected Then
                            Using p As New Pen(DaySelectedColor)
                                g.DrawRectangle(p, inner)
                            End Using
                        End If
                        If day = Date.Today Then
                            Using p As New Pen(TodayBorderColor, 2)
                                g.DrawRectangle(p, inner)
                            End Using
                        End If
                        Dim fore As Color = If(selected, DaySelectedTextColor, If(day.Month = month.Month, ForeColor, DayGrayedText))
                        TextRenderer.DrawText(g, day.Day.ToString(), Font, r, fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                        day = day.AddDays(1)
                    Next
                Next
            Next
        End Sub

        ''' <summary>The day under the point, or Nothing on a title or the weekday names.</summary>
        Private Function DayAt(p As Point) As Date?
            Dim cell As Size = CellSize
            Dim m As Integer = p.Y \ MonthHeight
            Dim row As Integer = (p.Y Mod MonthHeight) \ cell.Height - 2
            Dim col As Integer = p.X \ cell.Width
            If m >= MonthCount OrElse row < 0 OrElse col > 6 Then Return Nothing
            Return FirstCell(_month.AddMonths(m)).AddDays(row * 7 + col)
        End Function

        Private Sub SetSelection(a As Date, b As Date)
            _SelectionStart = If(a < b, a, b)
            _SelectionEnd = If(a < b, b, a)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim cell As Size = CellSize
            If e.Y Mod MonthHeight < cell.Height Then
                ' The arrows sit at the ends of the first and last titles.
                If e.Y < cell.Height AndAlso e.X < cell.Width Then _month = _month.AddMonths(-1)
                If e.Y \ MonthHeight = MonthCount - 1 AndAlso e.X >= cell.Width * 6 Then _month = _month.AddMonths(1)
                Invalidate()
                Exit Sub
            End If
            Dim day As Date? = DayAt(e.Location)
            If Not day.HasValue Then Exit Sub
            If (ModifierKeys And Keys.Shift) = 0 Then _anchor = day.Value
            SetSelection(_anchor, day.Value)
            _selecting = True
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim day As Date? = DayAt(e.Location)
            If _selecting AndAlso day.HasValue Then SetSelection(_anchor, day.Value)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not _selecting Then Exit Sub
            _selecting = False
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub
    End Class

End Namespace
