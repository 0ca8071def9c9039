Imports NetSpell.SpellChecker

''' <summary>
''' Two windows in one, chosen by FormType before ShowDialog: the case note editor of the current
''' client (CaseNoteID 0 for a new note), or the report viewer, which builds report ReportID of
''' Service into WB and offers print and export.
''' </summary>
Public Class frmNote
    Public Enum FormTypeEnum
        CaseNote = 0
        Report = 1
    End Enum

    Public FormType As Integer
    Public ReportID As Long
    ''' <summary>
    ''' 1 when the report comes from the Global Reports client menu.
    ''' </summary>
    Public ReportType As Integer
    Public CaseNoteID As Long
    Public Service As String = ""

    Private Sub frmNote_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim IsNote As Boolean = (FormType = FormTypeEnum.CaseNote)
        pnlNote.Visible = IsNote
        WB.Visible = Not IsNote
        btnSpell.Visible = IsNote
        btnSave.Visible = IsNote
        btnPrint.Visible = Not IsNote
        btnWord.Visible = Not IsNote
        btnExcel.Visible = Not IsNote
        If IsNote Then
            LoadNote()
        Else
            Text = RunReport()
        End If
    End Sub

    ''' <summary>
    ''' Fills the editor from note CaseNoteID. Writing stays open when LoadCaseNote allows it (the
    ''' MR01 rule) and, for a note marked read only, only to its writer or level 1.
    ''' </summary>
    Private Sub LoadNote()
        On Error Resume Next
        Dim nDate As Date = Now, nEmployeeID As Long = gEmployeeID
        Dim sTitle As String = "", sRtf As String = "", sLevel As String = "", sAccess As String = ""
        Dim bReadOnly As Boolean = False, bWrite As Boolean = True

        AutoFill(cmbNoteTitle, "tcasenote", "title", 1)
        If CaseNoteID > 0 Then bWrite = LoadCaseNote(CaseNoteID, nDate, nEmployeeID, sTitle, sRtf, sLevel, bReadOnly, sAccess)
        If bReadOnly And nEmployeeID <> gEmployeeID And gAccessLevel <> 1 Then bWrite = False

        cmbNoteTitle.Text = sTitle
        dtpDate.Value = nDate
        chkReadOnly.Checked = bReadOnly
        rtbNote.Clear()
        If sRtf.StartsWith("{\rtf") Then rtbNote.Rtf = sRtf Else rtbNote.Text = sRtf
        ' Trailing empty lines are dropped: Mono's RichTextBox reads its own RTF back with one
        ' more, so the note would grow a line at every save.
        Do While rtbNote.Text.EndsWith(vbLf)
            Dim nLength As Integer = rtbNote.TextLength
            rtbNote.Select(nLength - 1, 1)
            rtbNote.SelectedText = ""
            If rtbNote.TextLength = nLength Then Exit Do
        Loop
        rtbNote.ReadOnly = Not bWrite
        btnSave.Enabled = bWrite
        btnSpell.Enabled = bWrite
        pnlNoteTop.Enabled = bWrite
        Text = IIf(CaseNoteID > 0, "Case Note - " & sTitle, "New Case Note") & IIf(gClientID > 1, " - Client " & JStrL(gClientID), "")
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        On Error Resume Next
        If Len(Trim(cmbNoteTitle.Text)) = 0 Then
            ShowMessage("Please enter a Title")
            Exit Sub
        End If
        SaveCaseNote(CaseNoteID, dtpDate.Value, gEmployeeID, Trim(cmbNoteTitle.Text), rtbNote.Rtf, "", chkReadOnly.Checked, "")
        Close()
    End Sub

    Private Sub edit_list_Click(ByVal sender As Object, ByVal e As EventArgs) Handles edit_list.Click
        On Error Resume Next
        If AccessLevelCheck("A017", True) Then
            frmDropList.ListID = 4
            frmDropList.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' The checker works on the note's plain text; each word it replaces or deletes is changed in
    ''' place, so the note keeps its formatting.
    ''' </summary>
    Private Sub btnSpell_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSpell.Click
        On Error Resume Next
        Spelling1.Text = rtbNote.Text
        Spelling1.SpellCheck()
    End Sub

    Private Sub Spelling1_ReplacedWord(ByVal sender As Object, ByVal e As ReplaceWordEventArgs) Handles Spelling1.ReplacedWord
        rtbNote.Select(e.TextIndex, e.Word.Length)
        rtbNote.SelectedText = e.ReplacementWord
    End Sub

    Private Sub Spelling1_DeletedWord(ByVal sender As Object, ByVal e As SpellingEventArgs) Handles Spelling1.DeletedWord
        rtbNote.Select(e.TextIndex, e.Word.Length)
        rtbNote.SelectedText = ""
    End Sub

    ''' <summary>
    ''' Builds report ReportID into WB and returns its title. The negative IDs are the program's
    ''' own reports, set by the windows that open this one.
    ''' </summary>
    Private Function RunReport() As Object
        Select Case ReportID
            Case -100
                If Service = "tclientdetails" Then Return GenerateAutoReportClient(WB)
                Return GenerateAutoReportStats(WB, Service)
            Case -101
                Return CustomReport()
            Case -120, -130, -140
                ' Client data, service data and run sheet of the service.
                Return GenerateClientServiceData(WB, Service, True, (-ReportID - 120) \ 10)
            Case -195
                Return GenerateXML_DSS_Data(WB)
            Case -220
                Return GenerateCaseNote(WB)
            Case -295
                Return GenerateOASIS(WB)
            Case -503 To -500
                Return GenerateCalendarItems(WB, ReportID)
            Case -555
                Return GenerateDSSTimeSheet(WB)
            Case -565
                Return GenerateDSSClientTimeFeesCharged(WB)
            Case -600
                Return GenerateSurveyReport(WB)
            Case -601
                Return GenerateGridReport(WB)
            Case -620
                ' The client's history of this service, over all dates.
                gReportStartDate = ""
                gReportEndDate = ""
                Return GenerateClientServiceData(WB, Service, True, 1, "client_id='" & JStrL(gClientID) & "'")
            Case -660
                Return GenerateListView(WB)
            Case -700
                If gClientID = 1 Then Return GenerateGeneralReport(WB)
                Return GenerateClientReport(WB)
            Case -800
                Return GenerateLog(WB)
            Case -880
                Return GenerateResourceSummary(WB)
            Case -950
                Return GenerateJournal(WB)
            Case -1000
                Return GenerateCloudDetails(WB)
        End Select
        Return Service
    End Function

    ''' <summary>
    ''' The client Custom Report: the statistics of every service whose fields were picked in
    ''' frmCustomReportOptions, side by side in one table.
    ''' </summary>
    Private Function CustomReport() As String
        On Error Resume Next
        Dim lvCustom As New ListView
        Dim Codes As New List(Of String)
        frmCustomReportOptions.ShowDialog(Me)
        SelQuery("SELECT idcode FROM tform WHERE type='" & InputEncrypt("2", 2) & "'", 0, 0, True)
        While slsGetRow(0)
            If InStr(gCustomReportFields, InputGet("idcode", 2)) > 0 Then Codes.Add(InputGet("idcode", 2))
        End While
        InputCloseSelect(0)
        For Each sCode As String In Codes
            GenerateAutoReportStats(WB, sCode, lvCustom)
        Next
        Dim sHTML As String = InitHTMLStyles()
        gExcelReport = sHTML
        AddTitle(sHTML, 22, "Custom Report", 0)
        BuildTable(lvCustom, sHTML, True)
        WB.DocumentText = sHTML
        Return "Custom Report"
    End Function

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        On Error Resume Next
        WB.ShowPrintDialog()
    End Sub

    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnWord.Click
        OpenInOffice(1, WB)
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcel.Click
        OpenInOffice(2, WB)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
