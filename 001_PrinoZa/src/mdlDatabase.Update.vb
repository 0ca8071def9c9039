Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports ZedGraph
Imports Microsoft
Partial Module mdlDatabase

    ''' <summary>
    ''' Downloads the update to a fixed file name in gTempPath and launches it, returning True only
    ''' once the process has started. Any error during download or start jumps to DL_err. A False
    ''' from Start also falls through into that label, so both paths show the message and return
    ''' False.
    ''' </summary>
    Public Function UpdateSoftware(strLink As String) As Object
        On Error GoTo DL_err
        Call ShowWaitMessage("Please wait downloading update...", True, "")
        Call DownloadFile(strLink, gTempPath & "\csmflex_update.exe")
        ' Hides the wait message before launching, so it is not left on screen while the installer
        ' runs.
        Call ShowWaitMessage("", False, "")
        Dim p As Process, Success As Boolean
        Dim si As New ProcessStartInfo(gTempPath & "\csmflex_update.exe")
        p = New Process
        p.StartInfo = si
        Success = p.Start
        If Success Then
            Return True
        End If
DL_err:
        MsgBox("Update was not installed")
        Return False
    End Function

    ''' <summary>
    ''' Each character becomes one ASCII byte; characters outside the ASCII range are replaced by
    ''' the encoder's fallback character.
    ''' </summary>
    Public Function StrToByteArray(str As String) As Byte()
        On Error Resume Next
        Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Escapes quotes and backslashes, then writes each character's Asc code as at least two
    ''' upper-case hex digits. For example, "Ab" gives "4162" and a tab (code 9) gives "09".
    ''' </summary>
    Public Function ToHex(str As String) As String
        On Error Resume Next
        If IsNothing(str) Then str = ""
        str = Replace(str, "'", "\'")
        str = Replace(str, ControlChars.Quote, "\" & ControlChars.Quote)
        str = Replace(str, "\", "\\")
        Dim AscAnsi_Bit As String
        Dim hexSaving As String
        Dim strToConvert As String
        Dim I As Integer
        Dim theHex As String
        strToConvert = vbNullString
        hexSaving = String.Empty
        I = 1
        Do While I <= Len(str)
            AscAnsi_Bit = Mid(str, I, 1)
            theHex = Hex(Asc(AscAnsi_Bit))
            If Len(theHex) = 1 Then
                hexSaving = hexSaving & "0" & theHex
            Else
                hexSaving = hexSaving & theHex
            End If
            I += 1
        Loop
        strToConvert = hexSaving
        Return strToConvert
    End Function

    ''' <summary>
    ''' Reverses ToHex's digit step by reading two hex digits at a time and appending Chr of their
    ''' value, so "4162" gives "Ab". The backslash escapes added by ToHex are not removed here.
    ''' </summary>
    Public Function DecodeHex(HexString As String) As String
        On Error Resume Next
        Dim Hex As String
        Dim Chars As Integer
        Dim Builder As String = ""
        Do Until Len(HexString) = 0
            Hex = HexString.Substring(0, 2)
            HexString = HexString.Substring(2)
            Chars = CInt(Val("&H" & Hex))
            Builder = Builder & Chr(Chars)
        Loop
        Return Builder
    End Function

    ''' <summary>
    ''' Returns the file's length in bytes; with On Error Resume Next, a failure leaves the result
    ''' at 0.
    ''' </summary>
    Private Function GetFileSize(MyFilePath As String) As Long
        On Error Resume Next
        Dim MyFile As New FileInfo(MyFilePath)
        Dim FileSize As Long
        FileSize = MyFile.Length
        Return FileSize
    End Function

    ''' <summary>
    ''' The first character is taken as a comparison operator and the rest as a number compared with
    ''' the fixed value 2.7692. For example, "&gt;3.1" gives True, "&lt;3" gives False and an empty
    ''' value gives True; any other operator gives False.
    ''' </summary>
    Public Function CheckVersionConditions(LinkPromoVersion As Object) As Object
        On Error Resume Next
        Dim ComOperator As String = ""
        Dim vComOperator As Double
        If Len(LinkPromoVersion) > 0 Then
            ComOperator = Mid(LinkPromoVersion, 1, 1)
            ' Val reads only the leading numeric part, so "<2.5abc" gives 2.5 and a non-numeric
            ' tail gives 0.
            vComOperator = Val(Mid(LinkPromoVersion, 2))
        End If
        If ComOperator = ">" And vComOperator > 2.7692 Then
            Return True
        ElseIf ComOperator = "<" And vComOperator < 2.7692 Then
            Return True
        ElseIf ComOperator = "<" And vComOperator < 2.7692 Then
            Return True
        ElseIf Len(ComOperator) = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' For every form in gListForm whose table exists, loads the form's field list into a temporary
    ''' form. It then adds a column to the table for each non-deleted field that has no matching
    ''' column.
    ''' </summary>
    Public Sub CheckFormTables()
        Dim frmNew = New CustomForm
        For I = 0 To gListForm.Count - 1
            If CheckTableExsists(gListForm(I).IDCode, 0) = True Then
                frmNew.nReadFromCacheList = False
                ' Must run before GetTempForm so the temporary form exists to receive the copied
                ' field list.
                frmNew.InitTempForm()
                With CType(frmNew.GetTempForm(), DatabaseForm)
                    .fList.CopyFromList(gListForm(I).fList)
                    'get columns from table
                    For AddFieldCount = 0 To CInt(Val(frmNew.LoadFieldKey(-1, 21230, "glbField_Count", -1))) - 1
                        ' Only fields whose delete flag reads "0" get a column; deleted fields are
                        ' skipped, and existing columns are not dropped here.
                        If frmNew.LoadFieldKey(AddFieldCount, 29405, "FieldDelete", -1) = "0" Then
                            Dim ColumnName As String = frmNew.LoadFieldKey(AddFieldCount, 65172, "FieldName", -1)
                            If ColumnNameExists(gListForm(I).IDCode, ColumnName) = False Then
                                ExeQuery("ALTER TABLE " & gListForm(I).IDCode & " ADD " & ColumnName, 0)
                            End If
                        End If
                    Next
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs ThreadWorker.Run on a new thread with StrIn as its input; HandleThreadDone is attached
    ''' before the thread starts.
    ''' </summary>
    Public Sub StartServerResponseThread(StrIn As String)
        Dim ThreadClass As New ThreadWorker
        AddHandler ThreadClass.ThreadDone, AddressOf HandleThreadDone
        'Here I set the thread class input:
        ThreadClass.StrIn = StrIn
        Dim WorkerThread As New System.Threading.Thread(AddressOf ThreadClass.Run)
        WorkerThread.Start()
    End Sub

    ''' <summary>
    ''' Acts only when the reply is non-empty and its OK value is 1. It records the check time, may
    ''' open a promotion link and stores the server's dates and messages in the trwd input set. It
    ''' then refreshes backup settings, saves them and finally compares the server date with the
    ''' local clock.
    ''' </summary>
    Private Sub HandleThreadDone(ByVal sender As Object, ByVal e As EventArgs)

        Dim StrSrvOut As String = DirectCast(sender, ThreadWorker).StrOut
        Dim ts As String
        If Len(StrSrvOut) > 0 And Val(InputGetFromString(StrSrvOut, "OK")) = 1 Then
            gInitCheck = DateTime.Now
            Dim LinkPromo As String = InputGetFromString(StrSrvOut, "Promo")
            Dim LinkPromoVersion As String = InputGetFromString(StrSrvOut, "PromoVer")
            If Len(LinkPromo) > 0 And CheckVersionConditions(LinkPromoVersion) = True Then
                Process.Start("IExplore.exe", LinkPromo)
            End If

            ' Logging is turned on when this machine's gRSID appears anywhere in the SendLog
            ' value.
            If InStr(InputGetFromString(StrSrvOut, "SendLog"), gRSID) > 0 Then
                gSendLog = True
            End If

            Call InputClear("trwd")
            Call InputAdd(DateTimeNow(), "mod_date", 0, False)
            Call InputAdd(DateNow(), "dtint", 2, False)
            ts = InputGetFromString(StrSrvOut, "dtns")
            ' An all-zero or empty date means no date was sent, so the stored value is left
            ' unchanged.
            If ts <> "0000-00-00" And Len(ts) > 0 Then Call InputAdd(ts, "dtns", 2, False)
            ts = InputGetFromString(StrSrvOut, "dtne")
            If ts <> "0000-00-00" And Len(ts) > 0 Then Call InputAdd(ts, "dtne", 2, False)
            ts = InputGetFromString(StrSrvOut, "wmsg")
            If Len(ts) > 0 Then Call InputAdd(ts, "wmsg", 2, False)
            ts = InputGetFromString(StrSrvOut, "dtlk")
            If ts <> "0000-00-00" And Len(ts) > 0 Then Call InputAdd(ts, "dtlk", 2, False)
            ts = InputGetFromString(StrSrvOut, "lkmsg")
            If Len(ts) > 0 Then Call InputAdd(ts, "lkmsg", 2, False)
            ts = InputGetFromString(StrSrvOut, "cmsg")
            If Len(ts) > 0 Then Call InputAdd(ts, "cmsg", 2, False)
            gRegStr = InputGetFromString(StrSrvOut, "reg")

            Dim b_new_backup As Boolean = False
            'for new login flow
            ts = InputGetFromString(StrSrvOut, "backup")
            ' Only backup values starting with A or B are handled; a value that differs from the
            ' stored one counts as a new backup and forces a new password.
            If (Len(ts) > 0) And (Mid(ts, 1, 1) = "A" Or Mid(ts, 1, 1) = "B") Then
                If (InputSelectID("trwd", 1, 2, 0) = True) Then
                    'check if it is new backup start date
                    If InputGet("back", 2, False, 2) <> ts Then
                        b_new_backup = True
                    End If
                    Call InputAdd(ts, "back", 2, False)
                    Dim back_pass As String = InputGet("backp", 2, False, 2)
                    If (Len(back_pass) <= 5) Or b_new_backup Then
                        'generate random backup password
                        For i_backup = 0 To 10
                            ts = GenerateBackupPassword()
                            If Trim(ts).Length > 5 Then
                                Exit For
                            End If
                        Next

                        Call InputAdd(ts, "backp", 2, False)
                        ' Resets backv to "0" whenever a new backup password is stored.
                        Call InputAdd("0", "backv", 2, False)
                    End If
                End If
            End If

            If Len(StrSrvOut) > 0 And gTimeBetweenServerResonse >= 24 Then
                Call InputAdd(DateTimeNow(), "dtscmp", 2, False) 'update server check date time
            End If

            ' Writes everything added since InputClear in one update, before the registry check
            ' runs.
            Call InputUpdate(1, False, 0)
            Call UpdateRegistryCheck()

            'Check for software updates
            Dim DownloadLink As String = InputGetFromString(StrSrvOut, "update")
            Dim strVersion As String = InputGetFromString(StrSrvOut, "update_ver")
            Dim VersionCode As Double
            If Len(strVersion) > 0 Then
                VersionCode = Val(strVersion)
            End If

            ts = InputGetFromString(StrSrvOut, "date")
            If Len(ts) > 0 Then
                Dim strDate As DateTime = System.DateTime.Parse(ts)
                ' Day difference between the server date and the local clock, ignoring direction;
                ' more than two days exits the application unless gOverideDateCheck is set.
                Dim timeSpan As Long = Math.Abs(DateDiff(DateInterval.Day, strDate, System.DateTime.Now))
                If gOverideDateCheck = False And timeSpan > 2 Then
                    MsgBox("Please correct the system date.")
                    ' Clears the check time set at the start of this handler before the
                    ' application exits.
                    gInitCheck = Nothing
                    Application.Exit()
                End If
            End If

        End If
    End Sub

End Module
