Imports System.Management
Imports System.Security.Cryptography
Imports Ionic.Zip
Imports Microsoft.Win32

Partial Module mdlDatabase
    ' For the purposes of this module, X decribes additionally added characters that give no information but are to disguise
    Public gIsLockDatabase As Boolean = False
    Private gTableName As String '                       Used for Web database.  The table to update, for update commands only
    Private gFieldValue As String '                      Field value to update, for update commands only
    Private gFieldName As String '                       Field to update, for update commands only
    Private gUpdateFieldValue As String '                FieldValue to compare against while retrieving only 1 record
    Public g2ndKey As String '                           Alt password added
    Public gTempPassKey As String '                      String read in from the service
    Public gWebMode As Integer '                         Set to 1 when the database is web based (Calls web functions instead of Mysql from 

    Public gWebDatabaseName As String '                  String containing the account number.  A prefix of A will be removed
    Public gWebDatabasePassword As String '              String containing the account password for connection
    Public gLocalPath As String = "" '                   Local path string in case changes
    Public gLocalMode As Boolean '                       True if a local database mode is activate
    Public gLocalDatabasePath As String '                Local database path string
    Public gExeQuery As Boolean = False '                See prossdoprint can include backup database
    Public gSelQuery As Boolean = False '                See prossdoprint can include backup database
    Public gExeQueryT As Boolean = False '               See prossdoprint can include backup database
    Public gSelQueryT As Boolean = False '               See prossdoprint can include backup database
    Public gLockFile As String '                         Path to the lock file
    ''' <summary>
    ''' Filled by LoadFromRegistry from the IPAddress entry of settings.ini. lsPort below comes from
    ''' the Port entry the same way.
    ''' </summary>
    Private lsServer As String = "" '                    Holds the server value
    Private lsPort As String = "" '                      Holds the port value
    Public gInitFirstTime As Boolean = False '           Used by syncdatabases when initial write to database
    Public gBulkQuery As String '                        Bulk upload switch
    Public gBulkEnter As Boolean = False '               Bulk enter switch
    Public gState As String '                            State
    Public gPostcode As String '                         Postcode
    Public gSuburb As String '                           Suburb
    Public gGenReport As Boolean '                       General report - summary etc
    ''' <summary>
    ''' Starting value for bulk service IDs. While gBulkEnter is set, GenerateServiceID adds one
    ''' before returning it, so the first bulk ID is 10000001. The variable is declared Object, so
    ''' the addition is late bound.
    ''' </summary>
    Public g_ID_Service As Object = 10000000 '           Id base for bulk entry
    Public gPrevSyncDate As Date = Date.Now '            Used to keep track of when the sync log starts
    Public gSyncLoopOff As Boolean = False '             Used to turn the sync look off
    Public lastCloseTime As ULong

#Region "Web database functions"
    Private gWEBLastID As Long '                         Stores the last id from an insert query
    Private gWEBError As String '                        Stores the last error code from the server
    Private gWEBTable0 As String '                       Stores the result of a query, each array element contains 1 row
    Private gWEBTable0CurrentRow As Integer '            Stores the current row for table 0
    Private gWEBTable0Array()() As String '              Stores an array of the result of a query
    Private gWEBTable0Total As Integer '                 Total number of rows in the array for table 0
    Private gWEBTable1 As String
    Private gWEBTable1Array()() As String
    Private gWEBTable1CurrentRow As Integer
    Private gWEBTable1Total As Integer
#End Region

    Public gNextIDGoogle As String = "pnnext"
    Private gFormList As New List(Of String)
    ''' <summary>
    ''' Last value handed out by GetTimeID. Each new time ID must exceed it, which keeps the IDs
    ''' from this process strictly increasing.
    ''' </summary>
    Private gPrevTimeId As Long
    Public gPrevRecieveSync As Date
    Public timeStart As Long

    Public DoPostUpdateA As Boolean
    Public DoPostUpdateB As Boolean
    Public DoPostUpdateC As Boolean
    Public DoPostUpdateD As Boolean
    Public DoPostUpdateE As Boolean
    Public DoPostUpdateF As Boolean
    Public DoPostUpdateG As Boolean
    Public gSearchKeywords As String

    Public ResourceList As New List(Of ResourceLookup)
    Public gFindLink As String
    Public gNextMaxCount As Long
    Private LastDatabseIndex As Integer = -2
    Private TimeSinceLastConnect As DateTime = DateTime.Now
    Private gFixSad As Boolean = False
    Private DataStringPrevIndex As Integer = 0
    ''' <summary>
    ''' One shared cryptographic generator feeds CryptoRnd, and through it every Rand*Char helper
    ''' and the key and password generators below.
    ''' </summary>
    Private ReadOnly gRandomSource As RandomNumberGenerator = RandomNumberGenerator.Create()

    ''' <summary>
    ''' Fills 8 random bytes and shifts the 64-bit value right by 11 to keep 53 bits. Dividing by
    ''' 2^53 then gives a uniform Double in [0, 1), where every value is exactly representable.
    ''' </summary>
    Private Function CryptoRnd() As Double
        Dim lBytes(7) As Byte
        gRandomSource.GetBytes(lBytes)
        Return (BitConverter.ToUInt64(lBytes, 0) >> 11) / 9007199254740992.0
    End Function

    Public Function RandChar()
        On Error Resume Next
        ' The Double is rounded when passed to Chr, so 0 to just under 1, times 254, plus 1, gives
        ' codes 1 to 255. Code 0 never occurs, but control characters and characters above 127
        ' can.
        RandChar = Chr(CryptoRnd() * 254 + 1)
    End Function

    Public Function RandUChar()
        On Error Resume Next
        ' Rounding maps [65, 90) onto 65 to 90, which is A to Z. A and Z each get half the share
        ' of the other letters, because only half a unit rounds to each of them.
        RandUChar = Chr(CryptoRnd() * 25 + 65)
    End Function

    Public Function RandLChar()
        On Error Resume Next
        ' Uses the same rounding as RandUChar over 97 to 122, giving a to z.
        RandLChar = Chr(CryptoRnd() * 25 + 97)
    End Function

    Public Function RandNChar()
        On Error Resume Next
        ' Gives codes 48 to 57, the digits 0 to 9, with 0 and 9 at half weight.
        RandNChar = Chr(CryptoRnd() * 9 + 48)

    End Function

    Public Function RandSChar()
        On Error Resume Next
        Dim lRand As Integer

        ' Int truncates, so 0 to under 13 becomes 0 to 12. The +1 turns that into a 1-based index
        ' into the 13 symbols, each equally likely.
        lRand = Int(CryptoRnd() * 13) + 1

        RandSChar = Mid("!@#$%&()+=?<>", lRand, 1)
    End Function

    ''' <summary>
    ''' Produces "K" followed by 16 RandChar characters, 17 characters in all. The body can hold
    ''' control and non-ASCII characters, so the key is not plain printable text.
    ''' </summary>
    Public Function GenerateKey()
        On Error Resume Next
        Dim lResult As String
        Dim lCount As Integer

        lResult = ""

        For lCount = 1 To 16
            lResult += RandChar()
        Next lCount

        GenerateKey = "K" & lResult
    End Function

    ''' <summary>
    ''' Renders the 64 bits of a Long as text, as 16 hex digits each expanded to four binary digits.
    ''' For 5 the hex stem is 0000000000000005, ending in 0101. A negative value's hex form is
    ''' already 16 two's-complement digits, so the padding adds nothing.
    ''' </summary>
    Private Function LongToBinary(ByVal long_value As Long, Optional ByVal separate_bytes As Boolean = True) As String
        On Error Resume Next
        ' Convert the number to hexadecimal.
        Dim stem As String = long_value.ToString("X")

        ' Prepend leading 0's to 16 digits.
        stem = New String("0"c, 16 - stem.Length) & stem

        ' Convert each digit into binary.
        Dim result As String = ""
        ' Each pass handles one of the 16 hex digits, most significant first, and appends four
        ' characters.
        For i As Integer = 0 To 15
            ' Convert the digit into an integer.
            Dim value As Integer = Integer.Parse( _
                stem.Substring(i, 1), Globalization.NumberStyles.HexNumber)

            ' Start with bit value 8 (binary 1000),
            ' make the bit 0 or 1 depending on whether 
            ' the bit's value is less than value.
            ' Subtract the bit's value from value if necessary.
            ' Repeat for bit values 4 (binary 0100),
            ' 2 (binary 0010) and 1 (binary 0001).
            Dim bit_value As Integer = 8
            Dim bits As String = ""
            ' Tests the masks 8, 4, 2 and 1 in turn. Hex A (10) has 8 set, 4 clear, 2 set and 1
            ' clear, giving 1010.
            For bit As Integer = 0 To 3
                ' A nonzero And result converts to True, so the test asks whether this one bit is
                ' set.
                If (value And bit_value) Then
                    bits &= "1"
                Else
                    bits &= "0"
                End If
                bit_value \= 2
            Next bit

            ' Add the bit string for this digit to the result.
            result &= bits
        Next i

        ' Separate bytes if desired.
        If separate_bytes Then
            Dim sep_result As String = ""
            ' Stepping by 8 over the 64 characters yields exactly eight groups, each followed by a
            ' space.
            For i As Integer = 0 To result.Length - 8 Step 8
                sep_result &= result.Substring(i, 8) & " "
            Next i
            ' Drops the space left after the last group, before "&B" is prepended.
            result = sep_result.Substring(0, sep_result.Length - 1)
        End If

        ' All done. Return the result with &B prepended.
        Return "&B" & result
    End Function

    ''' <summary>
    ''' Returns True when the number is free, meaning no row with that id exists in tgservice,
    ''' tadjustments, tcasenote, tcalitem or tfiles. Any match returns False at once. Service and
    ''' adjustment IDs are both checked with it, so these tables share one id space.
    ''' </summary>
    Public Function FoundID(ID As Long)
        On Error Resume Next

        Dim lsID As String
        ' Str puts a leading space before a positive number. Trim removes it so the id compares as
        ' plain digits.
        lsID = Trim(Str(ID))
        If GetTotal("tgservice WHERE id='" & lsID & "'", 0, 0, True) > 0 Then Return False
        If GetTotal("tadjustments WHERE id='" & lsID & "'", 0, 0, True) > 0 Then Return False
        If GetTotal("tcasenote WHERE id='" & lsID & "'", 0, 0, True) > 0 Then Return False
        If GetTotal("tcalitem WHERE id='" & lsID & "'", 0, 0, True) > 0 Then Return False
        ' With gNewFileSyetm set, tfiles is counted like the other tables. Otherwise it is counted
        ' only when CheckTableExsists finds it for database 1, and that count passes 1 where the
        ' others pass 0.
        If gNewFileSyetm = True Then
            If GetTotal("tfiles WHERE id='" & lsID & "'", 0, 0, True) > 0 Then Return False
        Else
            If CheckTableExsists("tfiles", 1) Then
                If GetTotal("tfiles WHERE id='" & lsID & "'", 0, 1, True) > 0 Then Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' In web mode the time-based ID from GetTimeID is returned. Otherwise random candidates from
    ''' RandomNumber, with bounds 10000000 and 90000000, are drawn until tcalendar has no row with
    ''' that id.
    ''' </summary>
    Function GenerateCalendarID()
        On Error Resume Next
        If gWebMode = 1 Then Return GetTimeID(False)

        Dim lReturn As Long
        Dim lcalendarId As String

        Do
            lReturn = RandomNumber(10000000, 90000000)
            lcalendarId = Trim(Str(lReturn))
        Loop Until GetTotal("tcalendar WHERE id='" & lcalendarId & "'", 0, 0, True) = 0

        GenerateCalendarID = JStrL(lReturn)
    End Function

    ''' <summary>
    ''' Uses the same scheme as GenerateCalendarID, but uniqueness is checked against group_id in
    ''' tlink_client.
    ''' </summary>
    Function GenerateGroupID()
        On Error Resume Next
        If gWebMode = 1 Then Return GetTimeID(False)

        Dim lReturn As Long
        Dim lUniqueID As String

        Do
            lReturn = RandomNumber(10000000, 90000000)
            lUniqueID = Trim(Str(lReturn))
        Loop Until GetTotal("tlink_client WHERE group_id='" & lUniqueID & "'", 0, 0, True) = 0

        GenerateGroupID = JStrL(lReturn)
    End Function

    ''' <summary>
    ''' Bulk entry is checked first, so during bulk entry even web mode gets the plain counter and
    ''' no table is consulted. Outside bulk entry, web mode uses GetTimeID. Local mode draws
    ''' candidates between 100000000 and 900000000 until FoundID reports the number free in every id
    ''' table.
    ''' </summary>
    Function GenerateServiceID()
        On Error Resume Next

        If gBulkEnter Then
            g_ID_Service += 1
            GenerateServiceID = g_ID_Service
            Exit Function
        End If

        If gWebMode = 1 Then Return GetTimeID(False)

        Dim lReturn As Long
        Dim lCount As Long = 0
        Do
            lReturn = RandomNumber(100000000, 900000000)
            lCount += 1
            ' From the second attempt on, InputCloseSelect(0) runs before each further draw. From
            ' the fifth attempt, each retry also waits 100 ms, so repeated collisions slow the
            ' loop rather than spin it.
            If lCount >= 2 Then
                InputCloseSelect(0)
                If lCount >= 5 Then
                    Threading.Thread.Sleep(100)
                End If
            End If
        Loop Until FoundID(lReturn) = True
        GenerateServiceID = JStrL(lReturn)
    End Function

    ''' <summary>
    ''' Uses FoundID, so an adjustment id also avoids ids already used by services, case notes,
    ''' calendar items and files.
    ''' </summary>
    Function GenerateAdjustmentID()
        On Error Resume Next
        If gWebMode = 1 Then Return GetTimeID(False)
        Dim lReturn As Long

        Do
            lReturn = RandomNumber(100000000, 900000000)
        Loop Until FoundID(lReturn) = True

        GenerateAdjustmentID = JStrL(lReturn)
    End Function

    ''' <summary>
    ''' Compares id_code against each candidate after running the candidate through InputEncrypt
    ''' with mode 2, so the check matches the form that call produces.
    ''' </summary>
    Function GenerateAL_Code()
        On Error Resume Next
        If gWebMode = 1 Then Return GetTimeID(False)
        Dim lReturn As Long
        Do
            lReturn = RandomNumber(10000000, 90000000)
        Loop Until GetTotal("tal WHERE id_code='" + InputEncrypt(Trim(Str(lReturn)), 2, False) + "'", 0, 0, True) = 0

        GenerateAL_Code = JStrL(lReturn)
    End Function

#Region "Hex Id Functions"
    ''' <summary>
    ''' Counts 100-nanosecond ticks since 1 January 2001 and writes them in lowercase hex after
    ''' "f_". Two calls within the same tick return the same name. The form and report variants
    ''' below differ only in their prefix.
    ''' </summary>
    Function GenerateFieldName()
        On Error Resume Next
        Dim offset As New DateTime(2001, 1, 1)
        Dim id As Int64 = (DateTime.Now.Ticks - offset.Ticks)
        Return "f_" & Convert.ToString(id, 16)
    End Function

    Function GenerateFormID()
        On Error Resume Next
        Dim offset As New DateTime(2001, 1, 1)
        Dim id As Int64 = (DateTime.Now.Ticks - offset.Ticks)
        Return "cid_" & Convert.ToString(id, 16)
    End Function

    Function GenerateReportID()
        On Error Resume Next
        Dim offset As New DateTime(2001, 1, 1)
        Dim id As Int64 = (DateTime.Now.Ticks - offset.Ticks)
        Return "rid_" & Convert.ToString(id, 16)
    End Function

#End Region

    ''' <summary>
    ''' Each of the 16 characters draws once. A draw above 0.3 (about 70 percent) gives an uppercase
    ''' letter. Otherwise a second draw above 0.6 gives lowercase, about 12 percent overall, and the
    ''' remaining 18 percent are digits.
    ''' </summary>
    Function GeneratePassword()
        On Error Resume Next
        Dim lResult As String
        Dim lCount As Integer

        lResult = ""

        For lCount = 1 To 16
            If CryptoRnd() > 0.3 Then
                lResult += RandUChar()
            ElseIf CryptoRnd() > 0.6 Then
                lResult += RandLChar()
            Else
                lResult += RandNChar()
            End If
        Next lCount

        GeneratePassword = lResult
    End Function

    Function GenerateBackupPassword()
        On Error Resume Next
        Dim lResult As String
        Dim lCount As Integer
        Dim lRand As Integer

        lResult = ""
        ' Int of 0 to under 11 gives 0 to 10, so the length runs from 16 to 26.
        lRand = Int(CryptoRnd() * 11)

        For lCount = 1 To 16 + lRand
            ' The chained draws give uppercase about 75 percent of the time and lowercase 12.5
            ' percent (0.25 × 0.5). Digits come out about 3.1 percent (0.25 × 0.5 × 0.25) and
            ' symbols the remaining 9.4 percent.
            If CryptoRnd() > 0.25 Then
                lResult += RandUChar()
            ElseIf CryptoRnd() > 0.5 Then
                lResult += RandLChar()
            ElseIf CryptoRnd() > 0.75 Then
                lResult += RandNChar()
            Else
                lResult += RandSChar()
            End If
        Next lCount

        GenerateBackupPassword = lResult
    End Function


    ''' <summary>
    ''' Before LoadFromRegistry sets gLocalPath, this returns "0" without touching the disk.
    ''' Otherwise the whole settings.ini is read and the named entry is looked up in it. If the file
    ''' can't be opened, the errors are resumed past and the lookup runs on an empty buffer.
    ''' </summary>
    Function GetSetting(Setting As String)
        If gLocalPath.Length = 0 Then Return "0"

        On Error Resume Next
        Dim lStart As Integer
        Dim lvReturn As Object
        Dim lsFile As System.IO.StreamReader
        Dim lsBuffer As String = ""

        lsFile = IO.File.OpenText(gLocalPath & "\settings.ini")
        lsBuffer = lsFile.ReadToEnd()
        lsFile.Close()

        lvReturn = InputGetFromStringP(lsBuffer, Setting, lStart)
        Return lvReturn
    End Function

    ''' <summary>
    ''' Entries are stored as Name=Value;; lines. If the lookup leaves lStart at 0, the setting is
    ''' treated as absent and a new entry is appended. Otherwise InputSetToString replaces the value
    ''' at that position, and the file is then rewritten in full.
    ''' </summary>
    Sub SetSetting(Setting As String, Value As String)
        On Error Resume Next
        Dim lStart As Integer
        Dim lsFile As System.IO.StreamReader
        Dim lsBuffer As String = ""

        lsFile = IO.File.OpenText(gLocalPath & "\settings.ini")
        lsBuffer = lsFile.ReadToEnd()
        lsFile.Close()

        InputGetFromStringP(lsBuffer, Setting, lStart)

        If lStart = 0 Then
            lsBuffer &= vbCrLf & Setting & "=" & Value & ";;"
        Else
            lsBuffer = InputSetToString(lsBuffer, Value, lStart)
        End If

        Dim lsWriteFile As System.IO.StreamWriter
        ' CreateText truncates the existing file, so the buffer written here must hold every entry
        ' read above.
        lsWriteFile = IO.File.CreateText(gLocalPath & "\settings.ini")
        lsWriteFile.Write(lsBuffer)
        lsWriteFile.Flush()
        lsWriteFile.Close()
    End Sub

    ''' <summary>
    ''' Each of the two settings is first added with a placeholder value of 0 when its "Name=" text
    ''' is missing. This ensures the following lookup finds a position to overwrite. Both changes go
    ''' to disk in one rewrite.
    ''' </summary>
    Sub SetSetting2(Setting1 As String, Value1 As String, Setting2 As String, Value2 As String)
        On Error Resume Next
        Dim lStart As Integer
        Dim lsFile As System.IO.StreamReader
        Dim lsBuffer As String = ""

        lsFile = IO.File.OpenText(gLocalPath & "\settings.ini")
        lsBuffer = lsFile.ReadToEnd()
        lsFile.Close()

        If lsBuffer.IndexOf(Setting1 & "=") = -1 Then
            lsBuffer &= vbCrLf & Setting1 & "=0" & ";;"
        End If
        InputGetFromStringP(lsBuffer, Setting1, lStart)
        lsBuffer = InputSetToString(lsBuffer, Value1, lStart)

        ' Cleared so the position found for the first setting is not carried into the second
        ' lookup.
        lStart = 0

        If lsBuffer.IndexOf(Setting2 & "=") = -1 Then
            lsBuffer &= vbCrLf & Setting2 & "=0" & ";;"
        End If

        InputGetFromStringP(lsBuffer, Setting2, lStart)
        lsBuffer = InputSetToString(lsBuffer, Value2, lStart)

        Dim lsWriteFile As System.IO.StreamWriter
        lsWriteFile = IO.File.CreateText(gLocalPath & "\settings.ini")
        lsWriteFile.Write(lsBuffer)
        lsWriteFile.Flush()
        lsWriteFile.Close()
    End Sub

    ''' <summary>
    ''' Reads the base folder from the DatabasePath value under HKLM, loads settings.ini from it and
    ''' sets the server, port, cloud account and site globals. A LocalDatabase entry of "-2" starts
    ''' first-run setup, whose choices are written back to the file. Any other value is read as the
    ''' local-mode flag. Finally the database folder and lock-file path are set, falling back to a
    ''' database subfolder of the base folder.
    ''' </summary>
    Sub LoadFromRegistry()
        On Error Resume Next
        Dim lStart As Integer
        Dim lsBuffer As String = ""
        Dim lDatabaseLocation As String = ""

        Dim regKey As RegistryKey
        regKey = Registry.LocalMachine.OpenSubKey("Software\CSMFlex")
        ' If the registry value is missing, gLocalPath is empty, which also makes GetSetting
        ' return "0" for every setting.
        gLocalPath = regKey.GetValue("DatabasePath", "")

        Dim lsFile2 As System.IO.StreamReader
        lsFile2 = IO.File.OpenText(gLocalPath & "\settings.ini")
        lsBuffer = lsFile2.ReadToEnd()
        lsFile2.Close()


        ' The position found for LocalDatabase is kept in lStart so the first-run branch can
        ' overwrite that entry straight away.
        lDatabaseLocation = InputGetFromStringP(lsBuffer, "LocalDatabase", lStart)
        lsServer = InputGetFromString(lsBuffer, "IPAddress")
        lsPort = InputGetFromString(lsBuffer, "Port")

        gWebMode = Val(InputGetFromString(lsBuffer, "Cloud"))
        gWebDatabaseName = InputGetFromString(lsBuffer, "CloudAccountNumber")
        gWebDatabasePassword = InputGetFromString(lsBuffer, "CloudAccountPassword")
        gSyncDateTime = InputGetFromString(lsBuffer, "CloudSyncDate")
        gMainSite = InputGetFromString(lsBuffer, "MainSite")

        If lDatabaseLocation = "-2" Then
            ' Replaces the "-2" marker with the current gLocalMode, and the branches below then
            ' overwrite that same entry again.
            lsBuffer = InputSetToString(lsBuffer, GetBoolStr(gLocalMode), lStart)
            frmDefaultSetup.ShowDialog(frmMain)
            If frmDefaultSetup.Local.Checked Then
                gLocalMode = True
                frmMain.lblMode.Text = "Connection Type: Local"
                gLocalDatabasePath = gLocalPath & "\database"
                gLockFile = gLocalDatabasePath & "\lock.dat"

                InputGetFromStringP(lsBuffer, "DatabasePath", lStart)
                lsBuffer = InputSetToString(lsBuffer, gLocalDatabasePath, lStart)
                InputGetFromStringP(lsBuffer, "LocalDatabase", lStart)
                ' The local choice stores "-1" in LocalDatabase and points DatabasePath at the
                ' database subfolder. The network choice below stores "0" and sets IPAddress to
                ' "auto".
                lsBuffer = InputSetToString(lsBuffer, "-1", lStart)
            Else
                frmMain.lblMode.Text = "Connection Type: Network"
                gLocalMode = False
                InputGetFromStringP(lsBuffer, "IPAddress", lStart)
                lsBuffer = InputSetToString(lsBuffer, "auto", lStart)
                InputGetFromStringP(lsBuffer, "LocalDatabase", lStart)
                lsBuffer = InputSetToString(lsBuffer, "0", lStart)
            End If

            ' The cloud option is checked separately from the local/network choice and overrides
            ' the mode label when set.
            If frmDefaultSetup.chkCloud.Checked Then
                frmMain.lblMode.Text = "Connection Type: Sync"
                gWebMode = 1

                ' Cloud entries are appended empty when absent, so each following lookup finds a
                ' position to replace.
                If lsBuffer.Contains("Cloud=") = False Then
                    lsBuffer &= vbCrLf & "Cloud=1" & ";;" & vbCrLf
                    lsBuffer &= "CloudAccountNumber=" & ";;" & vbCrLf
                    lsBuffer &= "CloudAccountPassword=" & ";;" & vbCrLf
                    lsBuffer &= "CloudSyncDate=" & ";;" & vbCrLf
                End If

                InputGetFromStringP(lsBuffer, "Cloud", lStart)
                lsBuffer = InputSetToString(lsBuffer, CStr(gWebMode), lStart)
                gWebDatabaseName = frmDefaultSetup.txtAccountNumber.Text
                gWebDatabasePassword = frmDefaultSetup.txtAccountPassword.Text
                InputGetFromStringP(lsBuffer, "CloudAccountNumber", lStart)
                lsBuffer = InputSetToString(lsBuffer, frmDefaultSetup.txtAccountNumber.Text, lStart)
                InputGetFromStringP(lsBuffer, "CloudAccountPassword", lStart)
                lsBuffer = InputSetToString(lsBuffer, frmDefaultSetup.txtAccountPassword.Text, lStart)

                ' ReceiveSyncedDatabase(1) runs with the dialog's account details already in the
                ' globals, before the settings file is saved below.
                If gWebMode = 1 Then
                    ReceiveSyncedDatabase(1)
                End If
            End If

            Dim lsWriteFile As System.IO.StreamWriter
            lsWriteFile = IO.File.CreateText(gLocalPath & "\settings.ini")
            lsWriteFile.Write(lsBuffer)
            lsWriteFile.Flush()
            lsWriteFile.Close()
        Else
            ' Any value other than "-2" is handed to GetBool to decide local mode. Sync mode only
            ' changes the label.
            gLocalMode = GetBool(lDatabaseLocation)

            If gLocalMode Then
                frmMain.lblMode.Text = "Connection Type: Local"
            Else
                frmMain.lblMode.Text = "Connection Type: Network"
            End If

            If gWebMode = 1 Then
                frmMain.lblMode.Text = "Connection Type: Sync"
            End If

        End If


        ' The lookup also leaves lStart on DatabasePath, which the default branch below uses to
        ' write the fallback path into that entry.
        gLocalDatabasePath = InputGetFromStringP(lsBuffer, "DatabasePath", lStart)

        ' Mid with the length as its start returns the last character, and one trailing backslash
        ' is removed before "\lock.dat" is appended. For an empty path Mid raises an error, which
        ' is resumed past, and the empty path is then handled below.
        If Mid(gLocalDatabasePath, gLocalDatabasePath.Length) = "\" Then
            gLocalDatabasePath = Mid(gLocalDatabasePath, 1, gLocalDatabasePath.Length - 1)
        End If

        ' An empty or "0" path is replaced with the database subfolder of the base folder, and the
        ' file is rewritten to keep it.
        If gLocalDatabasePath.Length = 0 Or gLocalDatabasePath = "0" Then
            gLocalDatabasePath = gLocalPath & "\database"
            lsBuffer = InputSetToString(lsBuffer, gLocalDatabasePath, lStart)
            Dim lsWriteFile As System.IO.StreamWriter
            lsWriteFile = IO.File.CreateText(gLocalPath & "\settings.ini")
            lsWriteFile.Write(lsBuffer)
            lsWriteFile.Flush()
            lsWriteFile.Close()
        End If

        gLockFile = gLocalDatabasePath & "\lock.dat"

    End Sub


    ''' <summary>
    ''' Outside web mode this always reports 0.
    ''' </summary>
    Function WEBGetLastID()
        If gWebMode = 1 Then
            Return gWEBLastID
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Encodes the text as ASCII, where characters above 127 become '?', and then as Base64 for the
    ''' query parameter of WEBGetTotal.
    ''' </summary>
    Function ToBase64(ByVal Input As String)
        Return Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(Input))
    End Function

    ''' <summary>
    ''' Sends the account number, password and Base64 query as URL parameters to slsgettotal.php
    ''' under gMainSite, each passed through NoSpace. The reply is parsed for Error and Total
    ''' entries. Any nonzero error leaves the code in gWEBError and returns 0, so 0 comes back both
    ''' for an empty result and for a failure.
    ''' </summary>
    Function WEBGetTotal(Query As String, Optional SetNumber As Integer = 0, Optional Database As Integer = 0) As Long
        Dim lResponse As String
        lResponse = GetServerResponse(gMainSite & "cloud/slsgettotal.php?rc=" + ("&ac=" + NoSpace(gWebDatabaseName)) + ("&pass=" + NoSpace(gWebDatabasePassword)) + ("&query=" + NoSpace(ToBase64(Query))))
        gWEBError = InputGetFromString(lResponse, "Error")
        If Val(gWEBError) = 0 Then
            WEBGetTotal = Val(InputGetFromString(lResponse, "Total"))
        Else
            WEBGetTotal = 0
        End If
    End Function

    Sub WEBslsSel(ByRef rsStatement As String, Optional rlSetNumber As Integer = 0, Optional ByRef rsModChars As String = "")
        SQLitening.slsSel(rsStatement, rlSetNumber, rsModChars)
    End Sub

    ''' <summary>
    ''' Always reads the column count of result set 0, whatever rlSetNumber is passed.
    ''' </summary>
    Function slsGetColumnCount(Optional rlSetNumber As Integer = 0)
        slsGetColumnCount = SQLitening.slGetColumnCount(0)
    End Function

    ''' <summary>
    ''' Rewrites SQLite-style statements into MySQL form by string edits. For Create Table If Not
    ''' Exists tx (id INTEGER PRIMARY KEY AUTOINCREMENT,name,dob NUMERIC) the result is Create Table
    ''' If Not Exists `tx` (`id` int(6) PRIMARY KEY AUTO_INCREMENT,`name` TEXT DEFAULT NULL,`dob`
    ''' DATETIME DEFAULT NULL). Inserts get their names back-quoted, and other statements are
    ''' returned unchanged.
    ''' </summary>
    Function ConvertQueryToMySQL(Query As String)
        Dim lStart As Integer
        If UCase(Query).Contains("CREATE TABLE") Then
            lStart = Query.LastIndexOf("AUTOINCREMENT")
            Dim lstable1 As String
            Dim lsTable2 As String
            If lStart >= 0 Then
                ' AUTOINCREMENT is 13 characters, so +14 also takes the comma after it into the
                ' head. The PRIMARY KEY case below uses 11 + 1 the same way.
                lstable1 = Query.Substring(0, lStart + 14)
                lsTable2 = Query.Substring(lStart + 14)
            Else
                lstable1 = Query.Substring(0, Query.LastIndexOf("PRIMARY KEY") + 12)
                lsTable2 = Query.Substring(Query.LastIndexOf("PRIMARY KEY") + 12)
            End If
            ' Only the exact spelling "Create Table If Not Exists " gets the opening quote for its
            ' table name.
            lstable1 = lstable1.Replace("Create Table If Not Exists ", "Create Table If Not Exists `")

            ' The first " (" or "(" closes the table-name quote and opens the first column's
            ' quote.
            If lstable1.IndexOf(" (") > 0 Then
                lstable1 = lstable1.Replace(" (", "` (`")
            Else
                lstable1 = lstable1.Replace("(", "`(`")
            End If
            lstable1 = lstable1.Replace(" INTEGER PRIMARY KEY AUTOINCREMENT,", "` int(6) PRIMARY KEY AUTO_INCREMENT,`")
            lstable1 = lstable1.Replace(" INTEGER PRIMARY KEY,", "` int(6) PRIMARY KEY,`")

            ' In the tail, NUMERIC columns become DATETIME and INTEGER columns become TEXT. Each
            ' replacement closes its name quote and opens the next one after the comma.
            lsTable2 = lsTable2.Replace(" NUMERIC,", "` DATETIME DEFAULT NULL,`")
            lsTable2 = lsTable2.Replace(" NUMERIC)", "` DATETIME DEFAULT NULL)")

            lsTable2 = lsTable2.Replace(" INTEGER,", "` TEXT DEFAULT NULL,`")
            lsTable2 = lsTable2.Replace(" INTEGER)", "` TEXT DEFAULT NULL)")

            Query = lstable1 & lsTable2
            Dim lsearchStart As Integer
            lsearchStart = 15
            Dim lEndSearch As Integer = Query.IndexOf("AUTO_INCREMENT,")
            If lEndSearch = -1 Then
                lEndSearch = Query.IndexOf("PRIMARY KEY,")
                lsearchStart = 12
            End If

            Dim lExtra As Integer = 0
            Dim lFinito As Boolean
            ' The search starts just past the key clause: 15 characters for "AUTO_INCREMENT," and
            ' 12 for "PRIMARY KEY,". That way the first comma found ends the first column after
            ' the key.
            lEndSearch = Query.IndexOf(",", lEndSearch + lsearchStart)

            Do Until lEndSearch <= 0
                lExtra = 0

                If lEndSearch - 5 > 0 Then
                    ' A comma preceded by NULL belongs to a column that was already typed above.
                    ' Any other comma ends an untyped column, which is given TEXT DEFAULT NULL.
                    If Not (Query.Substring(lEndSearch - 4, 4) = "NULL" Or Query.Substring(lEndSearch - 5, 4) = "NULL") Then
                        If Not lFinito Then
                            Query = Query.Substring(0, lEndSearch) & "` TEXT DEFAULT NULL,`" & Query.Substring(lEndSearch + 1)
                        Else
                            ' On the last column, the closing parenthesis is dropped and replaced
                            ' by the type text and a new ")".
                            Query = Query.Substring(0, lEndSearch - 1) & "` TEXT DEFAULT NULL)"
                            Exit Do
                        End If
                        ' The inserted text is 21 characters with its comma at offset 19. The next
                        ' search, starting 19 past the old comma, lands on that comma, which the
                        ' NULL test then skips.
                        lExtra = 18
                    End If
                End If
                ' After the last column has been checked at the string's end, the loop stops here.
                If lEndSearch = Query.Length Then Exit Do

                lEndSearch = Query.IndexOf(",", lEndSearch + 1 + lExtra)

                ' With no comma left, the string end is treated as the last column's boundary for
                ' one more pass.
                If lEndSearch = -1 Then
                    lFinito = True
                    lEndSearch = Query.Length
                End If

            Loop


        ElseIf UCase(Query).Contains("INSERT INTO") Then
            Dim lstart2 As String
            Dim lend2 As String
            ' Splitting at the last VALUES keeps the commas and parentheses of the value list out
            ' of the quoting below. INSERT INTO tx(a,b)Values('1','2') becomes INSERT INTO
            ' `tx`(`a`,`b`) VALUES('1','2').
            lstart2 = Query.Substring(0, Query.ToUpper.LastIndexOf("VALUES"))
            lend2 = Query.Substring(Query.ToUpper.LastIndexOf("VALUES"))

            lstart2 = lstart2.Replace("INSERT INTO ", "INSERT INTO `")
            lstart2 = lstart2.Replace("Insert Into ", "INSERT INTO `")
            lstart2 = lstart2.Replace("Insert into ", "INSERT INTO `")

            If lstart2.IndexOf(" (") > 0 Then
                lstart2 = lstart2.Replace(" (", "` (`")
            Else
                lstart2 = lstart2.Replace("(", "`(`")
            End If
            lstart2 = lstart2.Replace(")", "`)")
            lstart2 = lstart2.Replace(",", "`,`")
            Query = lstart2 & lend2
            ' Only the "Values" spelling gets a leading space. An upper-case VALUES is left as is.
            Query = Query.Replace("Values", " VALUES")

        End If

        Return Query
    End Function

    ''' <summary>
    ''' In web mode, with gAccessLevel not -1 and gRSID set, the statement is not run. Instead it is
    ''' encrypted by WEBEncryptData with mode 2, ended with "|" and appended to the current sync
    ''' file named by GetSyncID. Every path returns False.
    ''' </summary>
    Function WEBslsExe(ByRef rsStatement As String, Optional ByRef rsModChars As String = "")
        If gWebMode = 1 And gAccessLevel <> -1 And Not IsNothing(gRSID) Then
            ' Any statement naming tsynclog is left out of the sync files.
            If rsStatement.Contains("tsynclog") Then Return False

            Dim lsyncpath As String = GetSyncID()

            ' Both the sync folder and its send subfolder are created on demand before any write.
            If Not IO.Directory.Exists(gLocalPath & "\sync\") Then
                IO.Directory.CreateDirectory(gLocalPath & "\sync\")
            End If

            If Not IO.Directory.Exists(gLocalPath & "\sync\send\") Then
                IO.Directory.CreateDirectory(gLocalPath & "\sync\send\")
            End If

            ' A new sync file starts with an encrypted header of database version, computer name
            ' and RSID. Its name is logged in tsynclog only once, when the file is created.
            If Not IO.File.Exists(gLocalPath & "\sync\" & lsyncpath & ".sync") Then
                Dim lsData As String
                lsData = "DatabaseVersion=" & gVersionDatabase.ToString & ";;"
                lsData += "ComputerID=" & gComputerName & ";;"
                lsData += "RSID=" & gRSID & ";;"
                IO.File.AppendAllText(gLocalPath & "\sync\" & lsyncpath & ".sync", WEBEncryptData(lsData, 2, False) & "|")
                ExeQueryT("INSERT INTO tsynclog(date,sync_file_name)Values('" & DateTimeNow() & "','" & lsyncpath & ".sync')", 0, True)
            End If

            IO.File.AppendAllText(gLocalPath & "\sync\" & lsyncpath & ".sync", WEBEncryptData(rsStatement, 2, False) & "|")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds an ID from gEmployeeID's digits followed by the seconds since 1 January 2000, so
    ''' employee 12 at 800000000 seconds gives 12800000000. An ID not above the previous one is
    ''' either bumped by one (dontwait) or retried after a one-second sleep. The generators above
    ''' pass False, so repeated calls within one second block. A parse overflow or any other
    ''' exception yields 0.
    ''' </summary>
    Function GetTimeID(Optional dontwait As Boolean = False) As Long
        Try

TryAgain:
            Dim origin As New DateTime(2000, 1, 1)
            Dim diff As TimeSpan = DateTime.Now - origin
            ' Assigning the Double TotalSeconds to a Long rounds it to the nearest second.
            Dim secondsDiff As Long = diff.TotalSeconds
            secondsDiff = Long.Parse(gEmployeeID.ToString & secondsDiff.ToString)
            If gPrevTimeId < secondsDiff Then
                gPrevTimeId = secondsDiff
                GetTimeID = secondsDiff
            Else
                If dontwait Then
                    gPrevTimeId = gPrevTimeId + 1
                    secondsDiff = gPrevTimeId
                    GetTimeID = secondsDiff
                Else
                    Threading.Thread.Sleep(1000)
                    GoTo TryAgain
                End If
            End If

        Catch ex As Exception
            GetTimeID = 0
        End Try
    End Function

    ''' <summary>
    ''' Minute resolution means every statement recorded within one minute goes to the same sync
    ''' file.
    ''' </summary>
    Function GetTimeIDstr() As String
        Dim locDate As DateTime = DateTime.Now
        Return locDate.ToString("yyyyMMddHHmm")
    End Function

    ''' <summary>
    ''' Joins the RSID, computer name and minute stamp with "--". WEBslsExe adds the .sync
    ''' extension.
    ''' </summary>
    Function GetSyncID()
        Return gRSID & "--" & gComputerName & "--" & GetTimeIDstr()
    End Function

End Module
