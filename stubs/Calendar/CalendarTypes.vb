' Stand-in for the System.Windows.Forms.Calendar control library: the item, range, colour and
' event types that frmCalendar uses with the Calendar and MonthView controls.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms.Calendar

    ''' <summary>Minutes in one row of the day grid.</summary>
    Public Enum CalendarTimeScale
        FiveMinutes = 5
        SixMinutes = 6
        TenMinutes = 10
        FifteenMinutes = 15
        TwentyMinutes = 20
        ThirtyMinutes = 30
        SixtyMinutes = 60
    End Enum

    Public Enum CalendarItemImageAlign
        North
        East
        South
        West
    End Enum

    ''' <summary>Working hours of one weekday, drawn lighter than the rest of the day.</summary>
    Public Class CalendarHighlightRange
        Public Property DayOfWeek As DayOfWeek
        Public Property StartTime As TimeSpan
        Public Property EndTime As TimeSpan
    End Class

    Public Class CalendarColorTable
        ''' <summary>Reads "#RRGGBB".</summary>
        Public Shared Function FromHex(hex As String) As Color
            Return ColorTranslator.FromHtml(hex)
        End Function
    End Class

    Public Class CalendarDay
        Public ReadOnly Property [Date] As Date

        Public Sub New(day As Date)
            [Date] = day.Date
        End Sub
    End Class

    Public Class CalendarItem
        Implements Calendar.CalendarItem

        Private ReadOnly _calendar As Calendar

        Public Property StartDate As Date
        Public Property EndDate As Date
        Public Property Text As String = ""
        Public Property Subject As String = ""
        Public Property Tag As Object
        Public Property BackgroundColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property Image As Image Implements Calendar.CalendarItem.Image
        Public Property ImageAlign As CalendarItemImageAlign = CalendarItemImageAlign.West Implements Calendar.CalendarItem.ImageAlign
        Public Property Pattern As HatchStyle = HatchStyle.ForwardDiagonal Implements Calendar.CalendarItem.Pattern
        Public Property PatternColor As Color = Color.Empty Implements Calendar.CalendarItem.PatternColor

        ' Fields that PrinoZa keeps on each item. A ReadOnly value other than 0 keeps the user from
        ' moving, resizing, editing or deleting the item in the calendar.
        Public Property CalendarType As Integer
        Public Property CalendarTypeColor As Color = Color.Empty
        Public Property [ReadOnly] As Integer
        Public Property Privacy As Integer
        Public Property ClientID As Long
        Public Property Repeat As Integer
        Public Property IsClone As Integer
        Public Property ContactDetails As String = ""

        Friend Property Selected As Boolean

        Public Sub New(calendar As Calendar)
            _calendar = calendar
            StartDate = Date.Today
            EndDate = Date.Today
        End Sub

        Public Sub New(calendar As Calendar, startDate As Date, endDate As Date, text As String)
            _calendar = calendar
            Me.StartDate = startDate
            Me.EndDate = endDate
            Me.Text = text
        End Sub

        ''' <summary>Sets the background, and a text colour that reads on it.</summary>
        Public Sub ApplyColor(color As Color) Implements Calendar.CalendarItem.ApplyColor
            BackgroundColor = color
            ForeColor = If(color.GetBrightness() < 0.45F, Color.White, Color.Black)
        End Sub
    End Class

    Public Class CalendarItemEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As CalendarItem

        Public Sub New(item As CalendarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class CalendarItemCancelEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property Item As CalendarItem

        Public Sub New(item As CalendarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class CalendarDayEventArgs
        Inherits EventArgs

        Public ReadOnly Property CalendarDay As CalendarDay

        Public Sub New(day As CalendarDay)
            CalendarDay = day
        End Sub
    End Class

    ''' <summary>Raised when the view has changed and its items are to be added again.</summary>
    Public Class CalendarLoadEventArgs
        Inherits EventArgs
    End Class

End Namespace
