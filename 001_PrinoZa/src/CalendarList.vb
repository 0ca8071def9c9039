Public Class CalendarList
    Dim ExtraH As Integer = 10
    Public list As New List(Of CalendarListItem)
    Dim TempIDCount As Integer
    Public Event DeleteItem(ID As Long)
    Public Event ReadItem(ID As Long)
    Public Event Details(ID As Long)

    Public Sub AddMessage(CalItem As ItemInfo, HasBeenRead As Long, EmpID As Long, IsDate As Integer)

        Dim NewMsg As New CalendarListItem
        NewMsg.lblSubject.Text = CalItem.Subject
        NewMsg.RTMessage.Text = CalItem.Text
        NewMsg.lblFrom.Text = GetEmployeeDisplayName(EmpID)
        NewMsg.Sent = 0

        If Not (CalItem.UserID = CalItem.EmpID) Then
            ' A message the current user sent to another user is greyed out, has no delete button
            ' and is flagged Sent.
            If (EmpID = gEmployeeID) And Not (CalItem.UserID = gEmployeeID) Then
                NewMsg.lblFrom.Text = "Sent to " + GetEmployeeDisplayName(CalItem.UserID)
                NewMsg.lblFrom.ForeColor = Color.Gray
                NewMsg.lblFrom.ForeColor = Color.Gray
                NewMsg.lblSubject.ForeColor = Color.Gray
                NewMsg.RTMessage.ForeColor = Color.Gray

                NewMsg.btnDelete.Visible = False
                NewMsg.Sent = 1
            Else
                NewMsg.lblFrom.ForeColor = Color.DeepSkyBlue
                NewMsg.btnDelete.Visible = True
            End If
        Else
            NewMsg.lblFrom.ForeColor = Color.DeepSkyBlue
            NewMsg.btnDelete.Visible = True
        End If
        NewMsg.Unread = 0
        ' Only messages to the current user from someone else can be shown as unread. HasBeenRead
        ' is set to 1 so that TurnOnViewer below is skipped for highlighted entries.
        If EmpID = PrinoZa.gEmployeeID And Not (CalItem.UserID = PrinoZa.gEmployeeID) And HasBeenRead = 0 Then
            NewMsg.BackColor = Color.PaleGoldenrod
            NewMsg.Unread = 1
            HasBeenRead = 1
            NewMsg.lblFrom.Text += " (Unread)"
        End If

        NewMsg.lblDateTime.Text = CalItem.CreateDateTime.ToLongDateString + " " + CalItem.CreateDateTime.ToLongTimeString
        NewMsg.RectangleShape1.BorderColor = CalItem.MainColor
        TempIDCount += 1
        NewMsg.ID = Val(CalItem.ID)
        ' Delete finds the control by this name, so IDs must be unique. With duplicates, the last
        ' match wins.
        NewMsg.Name = JStrL(NewMsg.ID)
        NewMsg.ClientID = CalItem.ClientID
        NewMsg.StartDate = CalItem.StartTime
        NewMsg.EndDate = CalItem.EndTime

        NewMsg.IsDate = IsDate
        list.Add(NewMsg)
        Me.Controls.Add(list(list.Count - 1))
        ' Setting Parent moves the control from this control into pnlMain.
        list(list.Count - 1).Parent = pnlMain

        list(list.Count - 1).Visible = True
        list(list.Count - 1).ResizeToText()
        If HasBeenRead = 0 Then
            list(list.Count - 1).TurnOnViewer()

        End If
        list(list.Count - 1).Dock = DockStyle.Bottom
        AddHandler list(list.Count - 1).Delete, AddressOf Delete
        AddHandler list(list.Count - 1).Read, AddressOf Read
        AddHandler list(list.Count - 1).DetailsClick, AddressOf DetailsClick

        UpdatePanelSize()
        ' When the content overflows, the list jumps to the bottom, where the newest entry is
        ' shown.
        If pnlMain.Height > Me.Height Then
            VScrollBar1.Value = VScrollBar1.Maximum

            pnlMain.Top = -VScrollBar1.Maximum
        End If


    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs)
    End Sub
    Public Sub updateScroll()
        ' The panel is shifted up by the scroll offset in pixels.
        pnlMain.Top = -VScrollBar1.Value
    End Sub
    Public Sub ClearSelect()
        For i As Integer = 0 To list.Count - 1
            list(i).SelectRectangle(False)
        Next
    End Sub
    Public Sub SelectID(ID As Long)
        For i As Integer = 0 To list.Count - 1
            If list(i).ID = ID Then
                list(i).SelectRectangle(True)
                ' Value must not exceed Maximum, or the scroll bar throws. The Min keeps it in
                ' range for items near the end.
                VScrollBar1.Value = Math.Min(list(i).Top, VScrollBar1.Maximum)

                pnlMain.Top = -VScrollBar1.Value
            Else
                list(i).SelectRectangle(False)
            End If
        Next
        RaiseEvent Details(ID)
    End Sub

    Private Sub DetailsClick(sender As Object)

        sender.SelectRectangle(True)

        For i As Integer = 0 To list.Count - 1
            If list(i).ID <> sender.ID Then
                list(i).SelectRectangle(False)
            End If
        Next
        RaiseEvent Details(sender.ID)
    End Sub
    Private Sub Read(sender As Object)
        RaiseEvent ReadItem(sender.ID)

    End Sub

    Public Sub DeleteAll()
        ' Removing from the end keeps the remaining indexes valid.
        For i As Integer = pnlMain.Controls.Count - 1 To 0 Step -1
            pnlMain.Controls.RemoveAt(i)
        Next
        list.RemoveRange(0, list.Count)

        UpdatePanelSize()
    End Sub
    Private Sub Delete(sender As Object)


        Dim Ctl As Control = Nothing
        For Each c As Control In pnlMain.Controls
            If c.Name = sender.Name Then
                Ctl = c
            End If
        Next
        If Not (IsNothing(Ctl)) Then
            pnlMain.Controls.Remove(Ctl)
        End If
        Dim indexFound As Integer = -1, SentID As Long = -1
        For j As Integer = list.Count - 1 To 0 Step -1
            If list(j).ID = sender.ID Then
                SentID = list(j).ID
                ' This removes by reference, not at index j.
                list.Remove(sender)

                indexFound = j
                Exit For
            End If
        Next

        ' DeleteItem is raised only when the sender was found in the list.
        If SentID <> -1 Then

            RaiseEvent DeleteItem(SentID)
        End If
        UpdatePanelSize(indexFound)

    End Sub
    Public Sub UpdatePanelSize(Optional indexFound As Integer = -1)
        Dim tmpH As Integer = 0

        Dim ChecklistH As Integer = 0
        For i As Integer = 0 To list.Count - 1

            list(i).ResizeToText()
            tmpH += list(i).Height

            If indexFound = -1 Or i <= indexFound Then
                ChecklistH += list(i).Height
                Dim tmp As Integer = list(i).Height
            End If

        Next i

        pnlMain.Height = tmpH
        ' The bar stays in this branch while Value is nonzero even if the content now fits, so the
        ' reset below can return the panel to the top after items are removed.
        If (pnlMain.Height + ExtraH > Me.Height) Or VScrollBar1.Value <> 0 Then
            VScrollBar1.Visible = True

            If pnlMain.Height + ExtraH > Me.Height Then
                ' The scroll range is the overflow plus the ExtraH margin. With a 374 px control,
                ' a 500 px panel and ExtraH 10, Maximum is 500 + 10 - 374 = 136.
                VScrollBar1.Maximum = pnlMain.Height + ExtraH - Me.Height

            End If
            VScrollBar1.Minimum = 0
            ' The content fits again, so the offset and Value go back to zero and the bar is
            ' hidden.
            If pnlMain.Height + ExtraH < Me.Height Then
                pnlMain.Top = 0
                VScrollBar1.Value = 0
                VScrollBar1.Visible = False
                Exit Sub

            End If
        Else
            pnlMain.Top = 0
            VScrollBar1.Value = 0
            VScrollBar1.Visible = False
        End If

    End Sub
    Private Sub Button1_Resize(sender As Object, e As EventArgs)

    End Sub

    Private Sub CalendarList_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub CalendarList_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        pnlMain.Left = 0
        ' This leaves room for the scroll bar plus a 5 px gap.
        pnlMain.Width = Me.Width - VScrollBar1.Width - 5
        UpdatePanelSize()

    End Sub
    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll
        updateScroll()
    End Sub
End Class
