''' <summary>
''' One message in CalendarList: sender, date, subject and text in a rounded frame drawn in the
''' item's colour. A click on it raises DetailsClick, the X button raises Delete, and an unread
''' message with its viewer turned on raises Read the first time it is clicked.
''' </summary>
Public Class CalendarListItem
    Public Event Delete(sender As Object)
    Public Event Read(sender As Object)
    Public Event DetailsClick(sender As Object)

    Public ID As Long
    Public ClientID As Long
    Public StartDate As Date
    Public EndDate As Date
    Public IsDate As Integer
    Public Sent As Integer
    Public Unread As Integer
    Private Viewer As Boolean

    Public Sub New()
        InitializeComponent()
        For Each c As Control In Controls
            If c IsNot btnDelete Then AddHandler c.Click, AddressOf Item_Click
        Next
        AddHandler Click, AddressOf Item_Click
    End Sub

    ''' <summary>Grows or shrinks the item so the whole message text shows.</summary>
    Public Sub ResizeToText()
        Dim h As Integer = TextRenderer.MeasureText(RTMessage.Text & " ", RTMessage.Font, New Size(Math.Max(RTMessage.Width, 1), Integer.MaxValue),
                                                    TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl).Height + 4
        RTMessage.Height = h
        Height = RTMessage.Bottom + 8
    End Sub

    ''' <summary>Marks a message that is not read yet; the first click on it reads it.</summary>
    Public Sub TurnOnViewer()
        Viewer = True
        lblFrom.Text &= " (New)"
    End Sub

    Public Sub SelectRectangle(Selected As Boolean)
        RectangleShape1.BorderWidth = If(Selected, 4, 2)
    End Sub

    Private Sub Item_Click(sender As Object, e As EventArgs)
        If Viewer Then
            Viewer = False
            lblFrom.Text = lblFrom.Text.Replace(" (New)", "")
            RaiseEvent Read(Me)
        End If
        RaiseEvent DetailsClick(Me)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        RaiseEvent Delete(Me)
    End Sub

    Protected Overrides Sub OnBackColorChanged(e As EventArgs)
        MyBase.OnBackColorChanged(e)
        RTMessage.BackColor = BackColor
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        RectangleShape1.Size = New Size(Width - 7, Height - 5)
    End Sub
End Class
