''' <summary>
''' The User Log: the lines WriteLog buffers and FlushLog writes to databaselog.txt (time, user,
''' action, description, client ID, service ID), for a range of days, newest first.
''' </summary>
Public Class frmLog

    ''' <summary>
    ''' The log file under the name FlushLog writes it.
    ''' </summary>
    Private Function LogFile() As String
        Dim pth As String = ""
        If gLocalMode = True Then pth = gLocalDatabasePath + "\"
        Return pth + "databaselog.txt" + gEncryptChar + QKey + gEncryptChar + "-1"
    End Function

    ''' <summary>
    ''' The log's lines, with the ones still buffered written out first.
    ''' </summary>
    Private Function ReadLog() As String()
        On Error Resume Next
        Dim s As String = ""
        FlushLog()
        Reconnect(0)
        slsGetFile(LogFile(), s, "")
        Return Split(s, vbCrLf)
    End Function

    Private Sub frmLog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        dtpStart.Value = Today.AddDays(-7)
        dtpEnd.Value = Today
        UpdateLog()
    End Sub

    Public Sub UpdateLog()
        On Error Resume Next
        Dim sStart As String = Format(dtpStart.Value, "yyyy-MM-dd")
        Dim sEnd As String = Format(dtpEnd.Value, "yyyy-MM-dd") & " 23:59:59"
        WaitCursor(True)
        With lvLog
            .Clear()
            .Columns.Add("Date", 130)
            .Columns.Add("User", 130)
            .Columns.Add("Action", 110)
            .Columns.Add("Description", 300)
            .Columns.Add("Client ID", 80)
            .Columns.Add("Service ID", 80)
        End With
        For Each sLine As String In ReadLog()
            ' "time, user, action, description, client, service," : the description may hold commas.
            Dim p() As String = Split(sLine, ",")
            If UBound(p) >= 6 AndAlso Trim(p(0)) >= sStart AndAlso Trim(p(0)) <= sEnd Then
                Dim itm As New ListViewItem(Trim(p(0)))
                itm.SubItems.Add(Trim(p(1)))
                itm.SubItems.Add(Trim(p(2)))
                itm.SubItems.Add(Trim(String.Join(",", p, 3, UBound(p) - 5)))
                itm.SubItems.Add(Trim(p(UBound(p) - 2)))
                itm.SubItems.Add(Trim(p(UBound(p) - 1)))
                lvLog.Items.Insert(0, itm)
            End If
        Next
        WaitCursor(False)
    End Sub

    ''' <summary>
    ''' Keeps the log to its last twelve months: older lines are dropped and the file is written
    ''' again. Nothing is written when no line is old.
    ''' </summary>
    Public Sub DeleteOldLog()
        On Error Resume Next
        Dim sCut As String = Format(Today.AddYears(-1), "yyyy-MM-dd")
        Dim sKept As String = ""
        Dim nOld As Integer = 0
        For Each sLine As String In ReadLog()
            If Len(Trim(sLine)) > 0 Then
                If Trim(Split(sLine, ",")(0)) < sCut Then nOld += 1 Else sKept &= sLine & vbCrLf
            End If
        Next
        If nOld = 0 Then Exit Sub
        ' Removed first ("K", as DeleteFile does), so the kept lines replace the file.
        slsPutFile(LogFile(), "", "FK")
        slsPutFile(LogFile(), sKept, "C")
    End Sub

    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShow.Click
        UpdateLog()
    End Sub

    Private Sub btnReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReport.Click
        On Error Resume Next
        frmNote.FormType = frmNote.FormTypeEnum.Report
        frmNote.CaseNoteID = 0
        frmNote.ReportID = -800
        frmNote.Service = "User Log"
        frmNote.ShowDialog(Me)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
