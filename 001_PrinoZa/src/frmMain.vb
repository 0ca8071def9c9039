' The main MDI window of the program. On closing it either starts an updater executable or logs
' out and ends sync, depending on the shared gLaunchUpdate flag. Keyboard shortcuts are resolved
' by looking up a letter's encrypted key in the tform table and routing to the general records
' screen or the client services screen through the shared gOpenForm name. Every query here runs on
' select slot 0 through SelQuery, slsGetRow and InputGet, so one lookup must finish reading before
' another starts on that slot. A diagnostic scans case notes for title and date duplicates and
' writes them to a CSV file.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Threading
Imports NetSpell.SpellChecker
Imports System.Math
Imports Ionic.Zip

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private time_before As Double
    Private gFoundLink As Boolean = False
    Private gBrowserNextCount As Long = 0

    Private components As System.ComponentModel.IContainer

    Friend WithEvents CaseNoteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnCalendar As System.Windows.Forms.Button
    Friend WithEvents btnGeneralRecords As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents tmExt As System.Windows.Forms.Timer
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents TimerBrowser As System.Windows.Forms.Timer
    Friend WithEvents lstTimeTest As System.Windows.Forms.ListBox
    Friend WithEvents TimerKeyboard As System.Windows.Forms.Timer
    Friend WithEvents TimerColorChange As System.Windows.Forms.Timer
    Friend WithEvents TimerMessage As System.Windows.Forms.Timer
    Friend WithEvents chkA As System.Windows.Forms.CheckBox
    Friend WithEvents chkC As System.Windows.Forms.CheckBox
    Friend WithEvents chkB As System.Windows.Forms.CheckBox
    Friend WithEvents picCustomControl As System.Windows.Forms.Button
    Friend WithEvents DSSDataExchangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DSSDataExchangeWebsiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblReminder As System.Windows.Forms.Label
    Friend WithEvents picContactType As System.Windows.Forms.PictureBox
    Friend WithEvents picServiceType As System.Windows.Forms.PictureBox
    Friend WithEvents OASISToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateCCMDSFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picStarRating As System.Windows.Forms.PictureBox
    Friend WithEvents TimerCloneUpdate As System.Windows.Forms.Timer
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents lblOffice As System.Windows.Forms.Label
    Friend WithEvents btnDEXData As System.Windows.Forms.Button
    Friend WithEvents TimerWebSync As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ServicePermissionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestartUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Long) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' When gLaunchUpdate is 1 the updater starts and logout is skipped. For any other value the
    ''' user is logged out, and SyncEnd runs only when the flag is exactly 0, so a value such as 2
    ''' logs out without ending sync.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If gLaunchUpdate = 1 Then
            'we need to launch the updater first

            On Error Resume Next

            'we need to launch the updater first
            Dim gstrNewProcessID = System.Diagnostics.Process.Start(gLocalPath & "\csm_flex_update.exe")
            ' This lets the returned Process object raise its Exited event.
            gstrNewProcessID.EnableRaisingEvents = True
        Else
            Logout(False)
            If gLaunchUpdate = 0 Then
                SyncEnd()
            End If
        End If

    End Sub

    Private Sub frmMain_GiveFeedback(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    ''' <summary>
    ''' Returns the idcode of the tform row whose key matches the letter, or an empty string when
    ''' the letter is empty or no row matches. It also clears gOpenForm, just as RunShortcut does.
    ''' </summary>
    Public Function GetKeyFormIDcode(Letter As String)
        On Error Resume Next

        gOpenForm = ""
        Dim gIDCode As String = ""
        If Letter.Length > 0 Then
            ' The comparison uses the encrypted form of the letter, so stored keys must have been
            ' encrypted with the same mode 2 to match.
            SelQuery("SELECT * FROM tform WHERE key='" + InputEncrypt(Letter, 2, False) + "'", 0, 0, True)
            If slsGetRow(0) Then
                gIDCode = InputGet("idcode", 2, False, 0)
                InputCloseSelect(0)

            End If
        End If

        Return gIDCode

    End Function

    ''' <summary>
    ''' Reads formname, generic and client from the matching tform row and opens the right screen.
    ''' gOpenForm keeps the form name only when a screen was actually opened, and is empty
    ''' otherwise.
    ''' </summary>
    Public Sub RunShortcut(Letter As String)
        On Error Resume Next

        gOpenForm = ""
        If Letter.Length > 0 Then
            SelQuery("SELECT * FROM tform WHERE key='" + InputEncrypt(Letter, 2, False) + "'", 0, 0, True)
            If slsGetRow(0) Then
                Dim gOpenFormName As String = InputGet("formname", 2, False, 0)
                Dim gGeneric As String = InputGet("generic", 2, False, 0)
                Dim gClient As String = InputGet("client", 2, False, 0)
                InputCloseSelect(0)

                ' This is set before the calls below, so the form name is already in place while
                ' GeneralRecords or ClickServices runs.
                gOpenForm = gOpenFormName

                ' The generic flag is tested first, so a row with both generic and client set to
                ' "-1" always takes this route.
                If gGeneric = "-1" Then

                    If frmClient.Visible = False Then

                        GeneralRecords()
                    Else
                        frmClient.ClickServices()
                    End If

                ElseIf gClient = "-1" Then

                    ' Client-only forms need the client window open with a client ID above 1. For
                    ' example, gClientID = 1 falls to the Else branch and clears gOpenForm.
                    If frmClient.Visible = True And gClientID > 1 Then

                        frmClient.ClickServices()

                    Else
                        'none have been found - so set the Open Form back to empty
                        gOpenForm = ""

                    End If

                Else
                    'none have been found - so set the Open Form back to empty
                    gOpenForm = ""
                End If

            End If
        End If

    End Sub

    Private Sub frmMain_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

    End Sub

    ''' <summary>
    ''' Finds the MdiClient among the form's controls. If there is none, Nothing becomes an empty
    ''' Size of 0 by 0, because Size is a structure.
    ''' </summary>
    Public Function GetMdiClientWindowSize() As Size
        For Each ctl As Control In Me.Controls
            If TypeOf ctl Is MdiClient Then
                Return ctl.Size
            End If
        Next
        Return Nothing
    End Function

    Private Sub myMdiControlPaint(sender As Object, e As PaintEventArgs)
        On Error Resume Next

        GetMdiClientWindowSize()
    End Sub

    Private Sub myMdiControlResize(sender As Object, e As EventArgs)
        On Error Resume Next

        ' Invalidating on resize forces the whole MDI client area to repaint at its new size.
        CType(sender, MdiClient).Invalidate()
    End Sub

    ''' <summary>
    ''' When focus leaves the form, the database and the test log are closed.
    ''' </summary>
    Private Sub frmMain_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        On Error Resume Next

        CloseDatabase()
        CloseTestLog()

    End Sub

    ''' <summary>
    ''' First shows the username of employee 39 in one message box per matching row. It then loads
    ''' every case note and reports notes that share both title and mod_date with another note.
    ''' </summary>
    Public Sub TestIntegrityCaseNoteDatabase()
        'we need to go through and find all of the Case Note records that have not cloned..

        Dim Data As New List(Of RecordTest)

        SelQuery("SELECT * FROM temployee WHERE id='39'", 0, 0, True)
        Do While slsGetRow(0)
            MsgBox(InputGet("username", 2, False, 0))
        Loop


        SelQuery("SELECT * FROM tcasenote", 0, 0, True)
        Do While slsGetRow(0)

            Dim aData As New RecordTest

            ' Val turns a non-numeric id into 0.
            aData.ID = Val(InputGet("id", 0, False, 0))
            aData.VouchNumber = InputGet("title", 0, False, 0)
            aData.ModDate = InputGet("mod_date", 0, False, 0)
            aData.EmpID = InputGet("emp_id", 0, False, 0)


            Data.Add(aData)
        Loop


        ' The header's column order matches the fields appended below. ClientID, CaseID, Amount
        ' and SessionID are not read from the query here.
        Dim VouchNumberList As String = "ID,UserID,InternalDate,ClientID,CaseID,VoucherNo,Amount,SessionID" & vbCrLf

        'go thrrough and look for ones that match
        For i As Integer = 0 To Data.Count - 1

            ' Every ordered pair is compared, so n notes take n squared comparisons.
            For j As Integer = 0 To Data.Count - 1

                ' The Used flags write each note only once. For example, notes A, B and C with the
                ' same title and date: at i=0, pair j=1 adds A and B, pair j=2 adds C, and every
                ' later pair adds nothing. Notes with empty titles are never reported.
                If i <> j And Data(i).VouchNumber = Data(j).VouchNumber And Data(i).ModDate = Data(j).ModDate And Data(j).VouchNumber.Length > 0 Then
                    'we have found one
                    'add it to the list

                    If Data(i).Used = False Then
                        VouchNumberList += JStrL(Data(i).ID) + "," + Data(i).EmpID + "," + Data(i).ModDate + "," + Data(i).ClientID + "," + Data(i).CaseID + "," + Data(i).VouchNumber + "," + Data(i).Amount + "," + Data(i).SessionID + vbCrLf
                        Data(i).Used = True
                    End If

                    If Data(j).Used = False Then
                        VouchNumberList += JStrL(Data(j).ID) + "," + Data(j).EmpID + "," + Data(j).ModDate + "," + Data(j).ClientID + "," + Data(j).CaseID + "," + Data(j).VouchNumber + "," + Data(j).Amount + "," + Data(j).SessionID + vbCrLf
                        Data(j).Used = True
                    End If

                End If

            Next

        Next

        ' The CSV goes to the user's Documents folder under the fixed name ouputlog4.csv, and the
        ' same text is then shown in a message box.
        saveTextFile(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ouputlog4.csv"), VouchNumberList)

        MsgBox(VouchNumberList)

    End Sub

End Class
