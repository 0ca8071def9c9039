''' <summary>
''' One planner entry (a tcalitem row) as frmCalendar and CalendarList hold it: an appointment
''' (CalendarType 0 user, 1 group, 2 location), a list item (3) or a message (4).
''' </summary>
Public Class ItemInfo
    Public ID As Long
    Public ListID As Long
    Public UserID As Long
    Public GroupID As Long
    Public LocationID As Long
    Public ClientID As Long
    Public EmpID As Long
    Public UserShare As String
    Public CalendarType As Integer
    Public StartTime As Date
    Public EndTime As Date
    ' The times as read from the database, before they are turned into StartTime and EndTime.
    Public nStartTime As String
    Public nEndTime As String
    Public CreateDateTime As Date
    Public Subject As String
    Public Text As String
    Public ContactDetails As String
    Public MainColor As Color
    Public CalendarTypeColor As Color
    Public Repeat As Integer
    Public IsClone As Integer
    Public nReadOnly As Integer
    Public nPrivacy As Integer
    Public IsDate As Integer
    Public IsSelectedDate As Integer
    Public Read As Integer
    Public Changed As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal StartTime As Date, ByVal EndTime As Date, ByVal Text As String, ByVal MainColor As Color)
        Me.StartTime = StartTime
        Me.EndTime = EndTime
        Me.Text = Text
        Me.MainColor = MainColor
    End Sub
End Class

''' <summary>The kind of calendar an appointment is moved to (frmCalendarMove).</summary>
Public Enum eCalendarType
    Technician = 0
    Group = 1
    Location = 2
End Enum
