' Stand-in for the Calendar control of the System.Windows.Forms.Calendar library: a day/week grid
' of time slots with the items in their slots. Items are selected, clicked, double clicked,
' moved or resized by dragging (ItemDatesChanged), edited in place, deleted with the Delete key,
' and created by selecting a range of empty slots and typing or double clicking (AllowNew).
' Only the members that frmCalendar uses are here.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq
' Inside class Calendar the name CalendarItem is the nested interface below.
Imports CalItem = System.Windows.Forms.Calendar.CalendarItem

Namespace System.Windows.Forms.Calendar

    Public Class Calendar
        Inherits ScrollableControl

        Public Event DayHeaderClick As EventHandler(Of CalendarDayEventArgs)
        Public Event ItemClick As EventHandler(Of CalendarItemEventArgs)
        Public Event ItemDoubleClick As EventHandler(Of CalendarItemEventArgs)
        Public Event ItemSelected As EventHandler(Of CalendarItemEventArgs)
        Public Event ItemMouseHover As EventHandler(Of CalendarItemEventArgs)
        Public Event ItemDatesChanged As EventHandler(Of CalendarItemEventArgs)
        Public Event ItemDeleted As EventHandler(Of CalendarItemEventArgs)
        Public Event ItemCreated As EventHandler(Of CalendarItemCancelEventArgs)
        Public Event ItemDeleting As EventHandler(Of CalendarItemCancelEventArgs)
        Public Event ItemTextEdited As EventHandler(Of CalendarItemCancelEventArgs)
        Public Event ItemsPositioned As EventHandler
        Public Event LoadItems As EventHandler(Of CalendarLoadEventArgs)

        Private Shared ReadOnly OffHoursColor As Color = Color.FromArgb(230, 237, 247)
        Private Shared ReadOnly SelectionColor As Color = Color.FromArgb(170, 200, 240)

        Private _viewStart As Date = Date.Today
        Private _viewEnd As Date = Date.Today
        Private _timeScale As CalendarTimeScale = CalendarTimeScale.ThirtyMinutes
        Private _offset As Integer
        Private ReadOnly _bounds As New List(Of KeyValuePair(Of CalItem, Rectangle))
        Private _selecting As Boolean
        Private _hoverItem As CalItem
        Private _dragItem As CalItem
        Private _dragResize As Boolean
        Private _dragFrom As Date
        Private _dragStart, _dragEnd As Date
        Private _editBox As TextBox
        Private _editItem As CalItem
        Private _editIsNew As Boolean

        Public ReadOnly Property Items As CalendarItemCollection
        Public Property HighlightRanges As CalendarHighlightRange() = {}
        ''' <summary>Whether a selected range of slots can become a new item.</summary>
        Public Property AllowNew As Boolean = True
        ''' <summary>The first and last slot of the selected range, Nothing when none is selected.</summary>
        Public Property SelectedElementStart As Date?
        Public Property SelectedElementEnd As Date?

        Public Sub New()
            Items = New CalendarItemCollection(Me)
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
        End Sub

        Public Property ViewStart As Date
            Get
                Return _viewStart
            End Get
            Set(value As Date)
                _viewStart = value.Date
                UpdateRedraw()
            End Set
        End Property

        Public Property ViewEnd As Date
            Get
                Return _viewEnd
            End Get
            Set(value As Date)
                _viewEnd = value.Date
                UpdateRedraw()
            End Set
        End Property

        Public Property TimeScale As CalendarTimeScale
            Get
                Return _timeScale
            End Get
            Set(value As CalendarTimeScale)
                _timeScale = value
                ExternalScroll(0)
                Invalidate()
            End Set
        End Property

        ''' <summary>Rows scrolled past the top of the day, as a negative count (0 = midnight on top).</summary>
        Public ReadOnly Property TimeUnitsOffset As Integer
            Get
                Return _offset
            End Get
        End Property

        Public Sub SetViewRange(dateStart As Date, dateEnd As Date)
            _viewStart = dateStart.Date
            _viewEnd = dateEnd.Date
            UpdateRedraw()
        End Sub

        ''' <summary>Empties Items and raises LoadItems so the owner adds the items of the view again.</summary>
        Public Sub UpdateRedraw()
            EndEdit(True)
            Items.Clear()
            RaiseEvent LoadItems(Me, New CalendarLoadEventArgs())
            Invalidate()
        End Sub

        Public Function ViewIntersects(item As CalItem) As Boolean
            Return item.StartDate < _viewStart.AddDays(DayCount) AndAlso EndOf(item) > _viewStart
        End Function

        Public Function GetSelectedItems() As IEnumerable(Of CalItem)
            Return Items.Where(Function(i) i.Selected).ToList()
        End Function

        ''' <summary>
        ''' Only the argument differs from the library here: this stub ignores the item and repaints
        ''' the whole control, while the library's Invalidate(CalendarItem) repaints only the area
        ''' that the item covers.
        ''' </summary>
        Public Overloads Sub Invalidate(item As CalendarItem)
            Invalidate()
        End Sub

        ''' <summary>Scrolls the day grid by a number of rows; positive scrolls towards midnight.</summary>
        Public Sub ExternalScroll(units As Integer)
            Dim old As Integer = _offset
            _offset = Math.Max(Math.Min(_offset + units, 0), Math.Min(0, VisibleRows - UnitsPerDay))
            If _offset = old Then Exit Sub
            EndEdit(True)
            Invalidate()
            OnScroll(New ScrollEventArgs(ScrollEventType.ThumbPosition, -old, -_offset, ScrollOrientation.VerticalScroll))
        End Sub

        ''' <summary>Edits the text of the first selected item in place.</summary>
        Public Sub ActivateEditMode()
            Dim item As CalItem = GetSelectedItems().FirstOrDefault()
            If item IsNot Nothing Then BeginEdit(item, False, item.Text)
        End Sub

        ''' <summary>Selects the item alone and scrolls its start into view.</summary>
        Public Sub ActivateSelectMode(item As CalItem)
            ClearItemSelection()
            item.Selected = True
            Dim row As Integer = CInt(Math.Floor(item.StartDate.TimeOfDay.TotalMinutes / Minutes))
            If row < -_offset OrElse row >= -_offset + VisibleRows Then ExternalScroll(-row - _offset)
            Invalidate()
        End Sub

        ''' <summary>
        ''' The calendar item as frmCalendar names it in some handlers (Calendar.CalendarItem, where Calendar
        ''' is this class): the members those handlers use. The CalendarItem class implements it.
        ''' </summary>
        Public Interface CalendarItem
            Property Image As Image
            Property ImageAlign As CalendarItemImageAlign
            Property Pattern As HatchStyle
            Property PatternColor As Color
            Sub ApplyColor(color As Color)
        End Interface

#Region "Geometry"

        Private ReadOnly Property Minutes As Integer
            Get
                Return CInt(_timeScale)
            End Get
        End Property

        Private ReadOnly Property UnitsPerDay As Integer
            Get
                Return 1440 \ Minutes
            End Get
        End Property

        Private ReadOnly Property DayCount As Integer
            Get
                Return Math.Max(1, (_viewEnd - _viewStart).Days + 1)
            End Get
        End Property

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        Private ReadOnly Property RowHeight As Integer
            Get
                Return Font.Height + 4
            End Get
        End Property

        Private ReadOnly Property TimeWidth As Integer
            Get
                Return TextRenderer.MeasureText("00:00", Font).Width + 8
            End Get
        End Property

        Private ReadOnly Property DayWidth As Single
            Get
                ' The owner's scroll bar sits on the right edge.
                Return Math.Max(1, ClientSize.Width - TimeWidth - SystemInformation.VerticalScrollBarWidth) / CSng(DayCount)
            End Get
        End Property

        Private ReadOnly Property VisibleRows As Integer
            Get
                Return Math.Max(1, (ClientSize.Height - HeaderHeight) \ RowHeight)
            End Get
        End Property

        Private Function YOf(minutesOfDay As Double) As Integer
            Return HeaderHeight + CInt((minutesOfDay / Minutes + _offset) * RowHeight)
        End Function

        Private Function DayAt(x As Integer) As Integer
            If x < TimeWidth Then Return -1
            Dim d As Integer = CInt(Math.Floor((x - TimeWidth) / DayWidth))
            Return If(d < DayCount, d, -1)
        End Function

        ''' <summary>The start of the slot under the point, or Nothing outside the grid.</summary>
        Private Function TimeAt(p As Point) As Date?
            Dim d As Integer = DayAt(p.X)
            If d < 0 OrElse p.Y < HeaderHeight Then Return Nothing
            Dim row As Integer = Math.Min(Math.Max((p.Y - HeaderHeight) \ RowHeight - _offset, 0), UnitsPerDay - 1)
            Return _viewStart.AddDays(d).AddMinutes(row * Minutes)
        End Function

        Private Function EndOf(item As CalItem) As Date
            Return If(item.EndDate > item.StartDate, item.EndDate, item.StartDate.AddMinutes(Minutes))
        End Function

        Private Function IsSelectedSlot(slot As Date) As Boolean
            If Not SelectedElementStart.HasValue OrElse Not SelectedElementEnd.HasValue Then Return False
            Dim a As Date = SelectedElementStart.Value, b As Date = SelectedElementEnd.Value
            Return slot >= If(a < b, a, b) AndAlso slot <= If(a < b, b, a)
        End Function

        Private Function IsWorkingTime(slot As Date) As Boolean
            Return HighlightRanges.Any(Function(h) h.DayOfWeek = slot.DayOfWeek AndAlso slot.TimeOfDay >= h.StartTime AndAlso slot.TimeOfDay < h.EndTime)
        End Function

        ''' <summary>Places the items of each day side by side where their times overlap.</summary>
        Private Sub LayoutItems()
            _bounds.Clear()
            Dim dw As Single = DayWidth
            For d As Integer = 0 To DayCount - 1
                Dim dayStart As Date = _viewStart.AddDays(d), dayEnd As Date = dayStart.AddDays(1)
                Dim dayItems As List(Of CalItem) = Items.Where(Function(i) i.StartDate < dayEnd AndAlso EndOf(i) > dayStart).OrderBy(Function(i) i.StartDate).ToList()
                Dim columnEnds As New List(Of Date)
                Dim columns As New List(Of Integer)
                For Each item As CalItem In dayItems
                    Dim itemStart As Date = item.StartDate
                    Dim c As Integer = columnEnds.FindIndex(Function(e) e <= itemStart)
                    If c < 0 Then
                        c = columnEnds.Count
                        columnEnds.Add(EndOf(item))
                    Else
                        columnEnds(c) = EndOf(item)
                    End If
                    columns.Add(c)
                Next
                Dim w As Single = (dw - 6) / Math.Max(1, columnEnds.Count)
                For k As Integer = 0 To dayItems.Count - 1
                    Dim item As CalItem = dayItems(k)
                    Dim y1 As Integer = YOf((If(item.StartDate < dayStart, dayStart, item.StartDate) - dayStart).TotalMinutes)
                    Dim y2 As Integer = YOf((If(EndOf(item) > dayEnd, dayEnd, EndOf(item)) - dayStart).TotalMinutes)
                    Dim x As Single = TimeWidth + d * dw + 2 + columns(k) * w
                    _bounds.Add(New KeyValuePair(Of CalItem, Rectangle)(item, New Rectangle(CInt(x), y1, Math.Max(CInt(w) - 2, 4), Math.Max(y2 - y1 - 1, 4))))
                Next
            Next
            RaiseEvent ItemsPositioned(Me, EventArgs.Empty)
        End Sub

        Private Function HitTest(p As Point) As KeyValuePair(Of CalItem, Rectangle)
            If p.Y < HeaderHeight Then Return Nothing
            Return _bounds.LastOrDefault(Function(b) b.Value.Contains(p))
        End Function

#End Region

#Region "Drawing"

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim hdr As Integer = HeaderHeight, rowH As Integer = RowHeight, tw As Integer = TimeWidth, dw As Single = DayWidth
            Dim gridRight As Integer = CInt(tw + dw * DayCount)
            g.Clear(BackColor)

            Using hourPen As New Pen(Color.FromArgb(160, 180, 210)), rowPen As New Pen(Color.FromArgb(215, 225, 240))
                For row As Integer = -_offset To Math.Min(UnitsPerDay - 1, -_offset + VisibleRows)
                    Dim y As Integer = hdr + (row + _offset) * rowH
                    Dim t As TimeSpan = TimeSpan.FromMinutes(row * Minutes)
                    TextRenderer.DrawText(g, If(t.Minutes = 0, t.ToString("hh\:mm"), t.ToString("\:mm")), Font, New Rectangle(0, y, tw - 4, rowH),
                                          If(t.Minutes = 0, ForeColor, Color.Gray), TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
                    For d As Integer = 0 To DayCount - 1
                        Dim slot As Date = _viewStart.AddDays(d).Add(t)
                        Dim back As Color = If(IsSelectedSlot(slot), SelectionColor, If(IsWorkingTime(slot), BackColor, OffHoursColor))
                        Using b As New SolidBrush(back)
                            g.FillRectangle(b, tw + d * dw, y, dw, rowH)
                        End Using
                    Next
                    g.DrawLine(If(t.Minutes = 0, hourPen, rowPen), tw, y, gridRight, y)
                Next
                For d As Integer = 0 To DayCount
                    g.DrawLine(hourPen, tw + d * dw, hdr, tw + d * dw, ClientSize.Height)
                Next
            End Using

            LayoutItems()
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each kv As KeyValuePair(Of CalItem, Rectangle) In _bounds
                DrawItem(g, kv.Key, kv.Value)
            Next
            g.SmoothingMode = SmoothingMode.None

            ' The header is drawn last so that items scrolled above the first row go under it.
            g.FillRectangle(SystemBrushes.Control, 0, 0, ClientSize.Width, hdr)
            Using boldFont As New Font(Font, FontStyle.Bold)
                For d As Integer = 0 To DayCount - 1
                    Dim day As Date = _viewStart.AddDays(d)
                    Dim r As New Rectangle(CInt(tw + d * dw), 0, CInt(dw), hdr)
                    If day = Date.Today Then g.FillRectangle(Brushes.Gold, r)
                    g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width, r.Height - 1)
                    TextRenderer.DrawText(g, day.ToString(If(dw > 90, "dddd d MMM", "ddd d")), If(day = Date.Today, boldFont, Font), r, ForeColor,
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                Next
            End Using
        End Sub

        Private Sub DrawItem(g As Graphics, item As CalItem, r As Rectangle)
            Dim back As Color = If(item.BackgroundColor.IsEmpty, Color.FromArgb(235, 240, 255), item.BackgroundColor)
            Using b As New SolidBrush(back)
                g.FillRectangle(b, r)
            End Using
            If Not item.PatternColor.IsEmpty Then
                Using hb As New HatchBrush(item.Pattern, item.PatternColor, Color.Transparent)
                    g.FillRectangle(hb, r)
                End Using
            End If
            If Not item.CalendarTypeColor.IsEmpty Then
                Using b As New SolidBrush(item.CalendarTypeColor)
                    g.FillRectangle(b, r.X, r.Y, 5, r.Height)
                End Using
            End If
            Dim textRect As New Rectangle(r.X + 7, r.Y + 1, r.Width - 8, r.Height - 2)
            If item.Image IsNot Nothing Then
                Dim s As Integer = Math.Min(Math.Min(textRect.Width, textRect.Height), 32)
                Dim img As New Rectangle(textRect.X, textRect.Y, s, s)
                Select Case item.ImageAlign
                    Case CalendarItemImageAlign.North
                        img.X = textRect.X + (textRect.Width - s) \ 2
                        textRect = Rectangle.FromLTRB(textRect.Left, textRect.Top + s, textRect.Right, textRect.Bottom)
                    Case CalendarItemImageAlign.South
                        img.X = textRect.X + (textRect.Width - s) \ 2
                        img.Y = textRect.Bottom - s
                        textRect.Height -= s
                    Case CalendarItemImageAlign.East
                        img.X = textRect.Right - s
                        textRect.Width -= s
                    Case Else
                        textRect = Rectangle.FromLTRB(textRect.Left + s + 2, textRect.Top, textRect.Right, textRect.Bottom)
                End Select
                If s > 0 Then g.DrawImage(item.Image, img)
            End If
            Dim caption As String = String.Join(" - ", New String() {item.Subject, item.Text}.Where(Function(s) Not String.IsNullOrEmpty(s)))
            TextRenderer.DrawText(g, caption, Font, textRect, If(item.ForeColor.IsEmpty, Color.Black, item.ForeColor),
                                  TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            Using p As New Pen(If(item.Selected, Color.Black, ControlPaint.Dark(back)), If(item.Selected, 2, 1))
                g.DrawRectangle(p, r)
            End Using
        End Sub

#End Region

#Region "Mouse and keyboard"

        Private Sub ClearItemSelection()
            For Each item As CalItem In Items
                item.Selected = False
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            EndEdit(True)
            Focus()
            If e.Y < HeaderHeight Then
                Dim d As Integer = DayAt(e.X)
                If d >= 0 Then RaiseEvent DayHeaderClick(Me, New CalendarDayEventArgs(New CalendarDay(_viewStart.AddDays(d))))
                Exit Sub
            End If
            Dim hit As KeyValuePair(Of CalItem, Rectangle) = HitTest(e.Location)
            Dim item As CalItem = hit.Key
            If item IsNot Nothing Then
                SelectedElementStart = Nothing
                SelectedElementEnd = Nothing
                If Not item.Selected Then
                    If (ModifierKeys And Keys.Control) = 0 Then ClearItemSelection()
                    item.Selected = True
                    RaiseEvent ItemSelected(Me, New CalendarItemEventArgs(item))
                End If
                Dim t As Date? = TimeAt(e.Location)
                If e.Button = MouseButtons.Left AndAlso item.ReadOnly = 0 AndAlso t.HasValue Then
                    _dragItem = item
                    _dragResize = e.Y >= hit.Value.Bottom - 4
                    _dragFrom = t.Value
                    _dragStart = item.StartDate
                    _dragEnd = item.EndDate
                End If
            Else
                ClearItemSelection()
                SelectedElementStart = TimeAt(e.Location)
                SelectedElementEnd = SelectedElementStart
                _selecting = SelectedElementStart.HasValue
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim t As Date? = TimeAt(e.Location)
            If _selecting Then
                If t.HasValue Then SelectedElementEnd = t
                Invalidate()
            ElseIf _dragItem IsNot Nothing Then
                If Not t.HasValue Then Exit Sub
                Dim delta As TimeSpan = t.Value - _dragFrom
                If Not _dragResize Then
                    _dragItem.StartDate = _dragStart + delta
                    _dragItem.EndDate = _dragEnd + delta
                ElseIf _dragEnd + delta >= _dragItem.StartDate.AddMinutes(Minutes) Then
                    _dragItem.EndDate = _dragEnd + delta
                End If
                Invalidate()
            Else
                Dim hit As KeyValuePair(Of CalItem, Rectangle) = HitTest(e.Location)
                Cursor = If(hit.Key IsNot Nothing AndAlso hit.Key.ReadOnly = 0 AndAlso e.Y >= hit.Value.Bottom - 4, Cursors.SizeNS, Cursors.Default)
                If hit.Key IsNot _hoverItem Then
                    _hoverItem = hit.Key
                    If _hoverItem IsNot Nothing Then RaiseEvent ItemMouseHover(Me, New CalendarItemEventArgs(_hoverItem))
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim item As CalItem = _dragItem
            _dragItem = Nothing
            _selecting = False
            If item IsNot Nothing AndAlso (item.StartDate <> _dragStart OrElse item.EndDate <> _dragEnd) Then
                RaiseEvent ItemDatesChanged(Me, New CalendarItemEventArgs(item))
            End If
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim item As CalItem = HitTest(e.Location).Key
            If item IsNot Nothing Then RaiseEvent ItemClick(Me, New CalendarItemEventArgs(item))
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim item As CalItem = HitTest(e.Location).Key
            If item IsNot Nothing Then
                RaiseEvent ItemDoubleClick(Me, New CalendarItemEventArgs(item))
            Else
                CreateItem("")
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            ExternalScroll(If(e.Delta > 0, 3, -3))
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            ExternalScroll(0)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode <> Keys.Delete Then Exit Sub
            For Each item As CalItem In GetSelectedItems().Where(Function(i) i.ReadOnly = 0).ToList()
                Dim args As New CalendarItemCancelEventArgs(item)
                RaiseEvent ItemDeleting(Me, args)
                If Not args.Cancel Then
                    Items.Remove(item)
                    RaiseEvent ItemDeleted(Me, New CalendarItemEventArgs(item))
                End If
            Next
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not Char.IsControl(e.KeyChar) AndAlso Not GetSelectedItems().Any() Then
                CreateItem(e.KeyChar.ToString())
                e.Handled = True
            End If
        End Sub

        ''' <summary>Turns the selected range of slots into a new item and edits its text.</summary>
        Private Sub CreateItem(text As String)
            If Not AllowNew OrElse Not SelectedElementStart.HasValue OrElse Not SelectedElementEnd.HasValue Then Exit Sub
            Dim a As Date = SelectedElementStart.Value, b As Date = SelectedElementEnd.Value
            Dim item As New CalItem(Me, If(a < b, a, b), If(a < b, b, a).AddMinutes(Minutes), "")
            SelectedElementStart = Nothing
            SelectedElementEnd = Nothing
            _selecting = False
            ClearItemSelection()
            item.Selected = True
            Items.Add(item)
            BeginEdit(item, True, text)
        End Sub

#End Region

#Region "In-place text editing"

        Private Sub BeginEdit(item As CalItem, isNew As Boolean, text As String)
            EndEdit(True)
            LayoutItems()
            Dim r As Rectangle = _bounds.FirstOrDefault(Function(b) b.Key Is item).Value
            If r.IsEmpty Then Exit Sub
            _editItem = item
            _editIsNew = isNew
            _editBox = New TextBox With {.Multiline = True, .Bounds = r, .Font = Font, .Text = text}
            AddHandler _editBox.KeyDown, AddressOf EditBox_KeyDown
            AddHandler _editBox.LostFocus, Sub() EndEdit(True)
            Controls.Add(_editBox)
            _editBox.Focus()
            _editBox.SelectionStart = _editBox.TextLength
        End Sub

        Private Sub EditBox_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
                e.SuppressKeyPress = True
                EndEdit(True)
            ElseIf e.KeyCode = Keys.Escape Then
                EndEdit(False)
            End If
        End Sub

        ''' <summary>Ends in-place editing; a new item raises ItemCreated, an edited one ItemTextEdited.</summary>
        Private Sub EndEdit(accept As Boolean)
            If _editBox Is Nothing Then Exit Sub
            Dim box As TextBox = _editBox, item As CalItem = _editItem
            _editBox = Nothing
            _editItem = Nothing
            Dim newText As String = box.Text
            Controls.Remove(box)
            box.Dispose()
            If accept Then
                Dim oldText As String = item.Text
                item.Text = newText
                Dim args As New CalendarItemCancelEventArgs(item)
                If _editIsNew Then
                    RaiseEvent ItemCreated(Me, args)
                    If args.Cancel Then Items.Remove(item)
                Else
                    RaiseEvent ItemTextEdited(Me, args)
                    If args.Cancel Then item.Text = oldText
                End If
            ElseIf _editIsNew Then
                Items.Remove(item)
            End If
            Invalidate()
        End Sub

#End Region

    End Class

    ''' <summary>The items shown by a Calendar; an item that is already there is not added twice.</summary>
    Public Class CalendarItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of CalendarItem)

        Private ReadOnly _calendar As Calendar

        Friend Sub New(calendar As Calendar)
            _calendar = calendar
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As CalendarItem)
            If Contains(item) Then Exit Sub
            MyBase.InsertItem(index, item)
            _calendar.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _calendar.Invalidate()
        End Sub

        ''' <summary>Items taken out of the view lose their selection.</summary>
        Protected Overrides Sub ClearItems()
            For Each item As CalendarItem In Me
                item.Selected = False
            Next
            MyBase.ClearItems()
            _calendar.Invalidate()
        End Sub
    End Class

End Namespace
