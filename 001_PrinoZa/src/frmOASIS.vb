''' <summary>
''' Collects an agency ID, a quarterly reporting period and an output CSV path, then hands them to
''' the rest of the program through shared globals when OK is pressed. On load it builds a default
''' file path, fills the ID from the trwd table's oasis_id column when that column exists, and
''' preselects the last completed quarter. The folder button stores a chosen folder and rebuilds the
''' path. btnOK_Click saves the ID back to trwd, turns the chosen quarter into start and end dates
''' and a period string, and sets OK so the caller can tell confirmation from a plain close.
''' </summary>
Public Class frmOASIS
    Public OK As Boolean = False
    Private PathChanged As Boolean
    Private PathSelected As String
    Private nYear As String
    Private Sub frmOASIS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        OK = False
        PathChanged = False
        GeneratePath()
        If gOfficial = 1 Then
            ' A stored oasis_id read just below overwrites this fixed value.
            txtID.Text = "99999"
        End If

        If ColumnNameExists("trwd", "oasis_id") = True Then
            SelQuery("SELECT * FROM trwd", 0, 0, True)
            If slsGetRow(0) Then
                txtID.Text = InputGet("oasis_id", 1, False, 0)
            End If
            InputCloseSelect(0)
        End If

        Dim iQtr As Integer
        Dim t As Date
        t = Now
        nYear = Trim(Str(t.Year))
        Dim nDates() As String
        If t.Month >= 1 And t.Month < 4 Then
            ' nYear is a String, so this subtraction relies on implicit conversion. In February
            ' 2024 it becomes "2023" with iQtr 3, preselecting the previous year's fourth quarter;
            ' in May iQtr 0 picks the first quarter of the current year.
            nYear -= 1
            iQtr = 3
        ElseIf t.Month >= 4 And t.Month < 7 Then
            iQtr = 0
        ElseIf t.Month >= 7 And t.Month < 10 Then
            iQtr = 1
        ElseIf t.Month >= 10 Then
            iQtr = 2
        End If

        cmbDate.Items.Clear()
        ' Five slots are allocated, but only indexes 0 to 3 are filled and used.
        ReDim nDates(4)
        nDates(0) = "YEAR/1   1 Jan YEAR  to  31 Mar YEAR"
        nDates(1) = "YEAR/2   1 Apr YEAR  to  30 Jun YEAR"
        nDates(2) = "YEAR/3   1 Jul YEAR  to  30 Sep YEAR"
        nDates(3) = "YEAR/4   1 Oct YEAR  to  31 Dec YEAR"
        Dim n As Integer
        For n = 0 To 3
            nDates(n) = nDates(n).Replace("YEAR", nYear)
            cmbDate.Items.Add(nDates(n))
        Next n

        cmbDate.Text = nDates(iQtr)

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        OK = True
        gOASIS_AGENCY_IDENTFIER = txtID.Text
        ' The column is added when missing so the UPDATE below has a target.
        If ColumnNameExists("trwd", "oasis_id") = False Then
            ExeQuery("ALTER TABLE trwd ADD oasis_id", 0)
        End If
        ' Only a five-character ID is saved, though any length is still passed on through
        ' gOASIS_AGENCY_IDENTFIER.
        If txtID.Text.Length = 5 Then
            ' With no WHERE clause, every row of trwd receives the value.
            ExeQuery("UPDATE trwd SET oasis_id='" + InputEncrypt(txtID.Text, 1, False) + "'", 0)
        End If


        ' The quarter is found by searching for "/1" to "/4" in the combo text, using the same
        ' nYear as the list. End times of 23:59:59 include the whole last day.
        If cmbDate.Text.ToString.IndexOf("/1") >= 0 Then
            gReportStartDate = nYear & "-01-01"
            gReportEndDate = nYear & "-03-31 23:59:59"
            gOASIS_report_period = nYear & "/1"
        ElseIf cmbDate.Text.ToString.IndexOf("/2") >= 0 Then
            gReportStartDate = nYear & "-04-01"
            gReportEndDate = nYear & "-06-30 23:59:59"
            gOASIS_report_period = nYear & "/2"
        ElseIf cmbDate.Text.ToString.IndexOf("/3") >= 0 Then
            gReportStartDate = nYear & "-07-01"
            gReportEndDate = nYear & "-09-30 23:59:59"
            gOASIS_report_period = nYear & "/3"
        ElseIf cmbDate.Text.ToString.IndexOf("/4") >= 0 Then
            gReportStartDate = nYear & "-10-01"
            gReportEndDate = nYear & "-12-31 23:59:59"
            gOASIS_report_period = nYear & "/4"
        End If
        ' The box's current text is taken, so manual edits to the path are kept.
        gOASISFilePath = txtPath.Text
        Close()
    End Sub
    Public Sub GeneratePath()
        Dim strStart As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim strP As String = gOutletName
        ' Spaces become underscores and the listed characters are dropped, so "Main St #2" becomes
        ' "Main_St_2".
        strP = strP.Replace(" ", "_")
        strP = strP.Replace("\", "")
        strP = strP.Replace("/", "")
        strP = strP.Replace("..", "")
        strP = strP.Replace(":", "")
        strP = strP.Replace("#", "")
        strP = strP.Replace("<", "")
        strP = strP.Replace(">", "")
        strP = strP.Replace("!", "")
        strP = strP.Replace("%", "")
        strP = strP.Replace("&", "")
        strP = strP.Replace("*", "")
        strP = strP.Replace("'", "")
        strP = strP.Replace("|", "")
        strP = strP.Replace("&", "")
        strP = strP.Replace("{", "")
        strP = strP.Replace("}", "")
        strP = strP.Replace("@", "")
        strP = strP.Replace("+", "")
        strP = strP.Replace("`", "")
        strP = strP.Replace(Chr(34), "")
        ' The form's Name doubles as the file's base name and carries today's date.
        Me.Name = "OASIS_" + strP + "_" & Format(Date.Now, "yyyy-MM-dd")
        If PathChanged = True Then
            txtPath.Text = PathSelected & "\" + Me.Name + ".csv"
        Else
            txtPath.Text = strStart & "\" + Me.Name + ".csv"
        End If
        gOASISFilePath = txtPath.Text
    End Sub

    Private Sub btnFilePath_Click(sender As Object, e As EventArgs) Handles btnFilePath.Click
        Dim FD As New FolderBrowserDialog
        FD.RootFolder = Environment.SpecialFolder.Desktop
        FD.SelectedPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        FD.Description = "Select Destination Path"
        If FD.ShowDialog = Windows.Forms.DialogResult.OK Then
            PathSelected = FD.SelectedPath
            PathChanged = True
        End If
        ' This runs even when the dialog is cancelled, keeping any earlier chosen folder.
        GeneratePath()
    End Sub
End Class
