' Imports Emergency Relief data from a password-protected Access database into the program's own
' tables, and supplies small text helpers used along the way. OpenDatabase reads the source folder
' from the registry, builds an ACE OLEDB connection string with the password from
' GetDatabasePassword, and opens the module-level connection that GetData then uses for every
' source query. ExecNonQuery reuses the same connection string on a fresh connection of its own.
' UpgradeERStats drives the import. It checks a done-flag, empties the target tables, then works
' through people, group assistance, assistance, case notes, assistance types, employees and
' settings in that order, reading each source query twice so ERGetTotal can count rows for the
' progress message. Target writes go through InputClear, InputAdd and InputUpdate calls, with
' RunBulkQuery(0) called every so many records.
Imports System.Data.OleDb
Imports Microsoft.Win32

Module mdlConvert

    ''' <summary>
    ''' Source connection shared by the module: each OpenConnection call replaces it, and every
    ''' GetData command runs on whichever connection was opened last.
    ''' </summary>
    Private cnCustomers As OleDbConnection
    ' The Connection String.
    Private cnString As String

    ''' <summary>
    ''' Holds the registry folder once OpenDatabase has read it, even when a Path argument is then
    ''' used as the data source instead.
    ''' </summary>
    Public nDatabasePath As String = Nothing

    ''' <summary>
    ''' Only str2, str4, str3 and str1 feed the password, and GetDatabasePassword joins them in that
    ''' order rather than in declaration order, so reordering the concatenation changes the
    ''' password.
    ''' </summary>
    Private Const str1 As String = "<DB_PASSWORD_PART_4>"
    Private Const str5 As String = "<UNUSED_PART_1>"
    Private Const str2 As String = "<DB_PASSWORD_PART_1>"
    Private Const str6 As String = "<UNUSED_PART_2>"
    Private Const str3 As String = "<DB_PASSWORD_PART_3>"
    Private Const str7 As String = "<UNUSED_PART_3>"
    Private Const str4 As String = "<DB_PASSWORD_PART_2>"
    Private Const str8 As String = "<UNUSED_PART_4>"

    ''' <summary>
    ''' Returns the joined constants as an Object, since no return type is declared; OpenDatabase
    ''' concatenates the result into both forms of the connection string.
    ''' </summary>
    Public Function GetDatabasePassword()

        GetDatabasePassword = str2 & str4 & str3 & str1

    End Function

    ''' <summary>
    ''' Replaces cnCustomers with a new connection on the given string and reports success as True
    ''' or False instead of throwing. The parameter shadows the module-level cnString, so this
    ''' function does not store the string itself.
    ''' </summary>
    Public Function OpenConnection(ByVal cnString As String)

        'Set the Connection.
        cnCustomers = New OleDbConnection(cnString)

        'Try to open the connection
        Try
            ' Any exception from Open is swallowed by the bare Catch and turned into a False
            ' result.
            cnCustomers.Open()
        Catch
            'Return False if the connection fails.
            Return False
        End Try

        'Return True if the connection is successful.
        Return True

    End Function

    ''' <summary>
    ''' Returns False when the ERStats key under HKEY_LOCAL_MACHINE, or its Path value, is missing
    ''' or empty. This happens even when an explicit Path is passed, because the registry checks run
    ''' first. Otherwise it sets the module-level cnString, which ExecNonQuery later depends on, and
    ''' returns OpenConnection's result. A non-empty Path is used as the full data source; an empty
    ''' one means the ER_Database.accdb file inside the registry folder.
    ''' </summary>
    Public Function OpenDatabase(Optional Path As String = "")

        'Buid the Connection String.
        On Error Resume Next
        ' Because On Error Resume Next is in effect, a failing registry read falls through to the
        ' Nothing checks below rather than raising.
        Dim ERStatsKey As RegistryKey

        'Look in LOCAL MACHINE.
        ERStatsKey = Registry.LocalMachine.OpenSubKey("Software\ERStats")

        'Validate.
        If IsNothing(ERStatsKey) Then
            Return False
        End If

        'Get the Default Path.  This will be wher the records will be stored.
        nDatabasePath = ERStatsKey.GetValue("Path", "")
        ' GetValue falls back to the empty default when Path is absent, so it is the length test
        ' below that turns a missing value into False.
        If IsNothing(nDatabasePath) Then
            Return False
        End If

        'Validate for something being chagned there.
        If Len(nDatabasePath) = 0 Then
            Return False
        End If

        'Set the CNStr with a PC\PATH.
        If (Path.Length > 0) Then
            ' Example: Path D:\Data\copy.accdb gives Data Source=D:\Data\copy.accdb, while an
            ' empty Path with registry folder D:\ER gives Data Source=D:\ER\ER_Database.accdb; the
            ' password part is the same in both.
            cnString = ("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path & ";Jet OLEDB:Database Password=" + GetDatabasePassword() + ";")
        Else
            cnString = ("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & nDatabasePath & "\ER_Database.accdb;Jet OLEDB:Database Password=" + GetDatabasePassword() + ";")
        End If
        'Open the Connection and return the response.
        Return OpenConnection(cnString)

    End Function

    ''' <summary>
    ''' Runs sSQL on cnCustomers and hands back a live OleDbDataReader, or the caught Exception
    ''' object when the command cannot run, since the function has no declared type. Callers must
    ''' have opened cnCustomers through OpenDatabase first.
    ''' </summary>
    Public Function GetData(ByVal sSQL As String)

        'Devare the Command object and set the SQL.
        Dim cmdGetData As New OleDbCommand(sSQL)

        'Try to config the command.
        Try
            'Set the connection and execute the command.
            cmdGetData.Connection = cnCustomers

            'Return a Data Reader for the Results.
            Return cmdGetData.ExecuteReader
        Catch ex As Exception
            'Return the error message.
            Return ex
        End Try

    End Function

    ''' <summary>
    ''' Turns each doubled single quote back into a single one, e.g. O''BRIEN becomes O'BRIEN. Most
    ''' source values read in UpgradeERStats pass through it after a database null has been mapped
    ''' to an empty string.
    ''' </summary>
    Public Function FixApsR(ByVal s As String)
        On Error Resume Next
        s = s.Replace("''", "'")
        Return s
    End Function


    ''' <summary>
    ''' Maps a database null to an empty string and passes any other value through unchanged.
    ''' </summary>
    Public Function Fix(ByVal n As Object)
        On Error Resume Next
        If IsDBNull(n) Then
            Return ""
        End If
        Return n
    End Function

    ''' <summary>
    ''' Counts rows by reading the reader to its end and then closes it, so the reader cannot be
    ''' used again afterwards. This is why UpgradeERStats runs each query twice, once to count and
    ''' once to import. An empty result gives 0, which also lets the function serve as an existence
    ''' test.
    ''' </summary>
    Public Function ERGetTotal(ByRef myData As OleDbDataReader) As Double

        On Error Resume Next
        Dim TempCount As Double = 0

        While myData.Read
            TempCount += 1
        End While

        myData.Close()

        Return TempCount

    End Function


    'This function is used to extract the numbers from an address.
    'This is then used for sad.
    Public Function GetAddressKey(ByVal StreetAddress As String)

        ' Builds a short key from the last run of digits and the first whole word after it.
        ' Example with 3 / 12  SMITH  ST: the backward scan finds the last digit at position 6,
        ' and the next scan stops at the space at 4, so the number is 12. The forward scan finds S
        ' at 9 and the word ends at the space at 14, giving 12 SMITH. The unit number 3 and the
        ' street type are dropped.
        On Error Resume Next
        ' Upper-casing first lets the letter tests below list only A to Z.
        StreetAddress = UCase(StreetAddress)

        Dim StreetAddressLength As Long = Len(StreetAddress)
        ' Stays 0 when the text has no digit; the code below uses that to leave StreetNumber empty
        ' and start the word search at the first character.
        Dim StreetNumberEnd As Integer
        ' Defaults to 1 so that a number starting the string, as in 12 SMITH ST, is taken from its
        ' first character when the backward scan never meets a non-digit.
        Dim StreetNameStart As Integer = 1
        Dim StreetNumber As String = ""
        Dim StreetName As String = ""
        Dim Address As String = ""

        'Scan the Street Address.
        For i As Long = StreetAddressLength To 1 Step -1

            'Get the letter in the street address.
            Dim letter = Mid$(StreetAddress, i, 1)

            'Check the alpha letter.
            If letter = "0" Or letter = "1" Or letter = "2" Or letter = "3" Or letter = "4" Or letter = "5" Or letter = "6" Or letter = "7" Or letter = "8" Or letter = "9" Then

                'Get the number at the end.
                StreetNumberEnd = i

                'End.
                Exit For

            End If

        Next


        'Search backwards for the start of the number.
        For i As Integer = StreetNumberEnd To 1 Step -1

            'Get the letter in the street address.
            Dim letter = Mid$(StreetAddress, i, 1)

            'Check the alpha letter.
            If letter <> "0" And letter <> "1" And letter <> "2" And letter <> "3" And letter <> "4" And letter <> "5" And letter <> "6" _
                And letter <> "7" And letter <> "8" And letter <> "9" Then

                'Get the number at the end.
                StreetNameStart = i + 1

                'End.
                Exit For

            End If

        Next

        'Check to see if there is even a number.
        If StreetNumberEnd > 0 Then

            'IF there is then we have an address number.
            StreetNumber = Trim(Mid(StreetAddress, StreetNameStart, StreetNumberEnd - StreetNameStart + 1))

        End If

        'Make sure that the street number end is at least 1.
        If StreetNumberEnd = 0 Then

            ' Moved to 1 only so the forward scan has a valid start. With no digits the key
            ' becomes a leading space followed by the first word, e.g. SMITH ST gives " SMITH".
            StreetNumberEnd = 1

        End If

        'Now scan forwards to get the start of the street.
        For i As Long = StreetNumberEnd To StreetAddressLength

            'Get the letter in the street address.
            Dim letter = Mid$(StreetAddress, i, 1)

            'Check the alpha letter.
            If letter = "A" Or letter = "B" Or letter = "C" Or letter = "D" Or letter = "E" Or letter = "F" Or letter = "G" Or letter = "H" _
            Or letter = "I" Or letter = "J" Or letter = "K" Or letter = "L" Or letter = "M" Or letter = "N" Or letter = "O" Or letter = "P" _
            Or letter = "Q" Or letter = "R" Or letter = "S" Or letter = "T" Or letter = "U" Or letter = "V" Or letter = "W" Or letter = "X" Or letter = "Y" Or letter = "Z" Then

                'Get the number at the end.
                StreetNameStart = i

                'End.
                Exit For

            End If

        Next

        'Get the street name end.
        StreetNumberEnd = StreetAddressLength


        'Now search backwards to get the end of the street.
        For i As Integer = StreetNameStart + 1 To StreetAddressLength

            'Get the letter in the street address.
            Dim letter = Mid$(StreetAddress, i, 1)

            'Check the alpha letter.
            If letter <> "A" And letter <> "B" And letter <> "C" And letter <> "D" And letter <> "E" And letter <> "F" And letter <> "G" And letter <> "H" _
            And letter <> "I" And letter <> "J" And letter <> "K" And letter <> "L" And letter <> "M" And letter <> "N" And letter <> "O" And letter <> "P" _
            And letter <> "Q" And letter <> "R" And letter <> "S" And letter <> "T" And letter <> "U" And letter <> "V" And letter <> "W" And letter <> "X" And letter <> "Y" And letter <> "Z" Then

                'Get the number at the end.
                StreetNumberEnd = i

                'End.
                Exit For

            End If

        Next

        'Check to see if there is even a number.
        If StreetNumberEnd > 0 Then

            ' The length is end minus start, so the character at the end position, which is the
            ' first non-letter after the word, is excluded.
            Address = StreetNumber & " " & Trim(Mid(StreetAddress, StreetNameStart, StreetNumberEnd - StreetNameStart))

        End If

        ' Empty input gives an empty key, because StreetNumberEnd was set to the string length, 0,
        ' before the test above.
        Return Address

    End Function

    ''' <summary>
    ''' Uses the Visual Basic Replace with start 1, count -1 (all occurrences) and text comparison,
    ''' so St, st and ST are all matched alike. For example, removing ST from 12 Smith St gives 12
    ''' Smith followed by a space.
    ''' </summary>
    Public Function ReplaceInsensitive(ByVal InputString As String, ByVal SubstringReplaced As String, ByVal Replacement As String) As String

        'Remove a substring without being case sensitive!
        On Error Resume Next

        Dim extendedBuiltInfunctions As String
        extendedBuiltInfunctions = Replace(InputString, SubstringReplaced, Replacement, 1, -1, CompareMethod.Text)
        Return extendedBuiltInfunctions

    End Function

    ''' <summary>
    ''' The street type passed in only decides whether any removal happens. When it is non-empty,
    ''' every abbreviation in the list below is removed wherever it appears, case-insensitively, not
    ''' just the one passed. The caller then appends the real type once, so an address whose street
    ''' text already held its type does not end up with it twice.
    ''' </summary>
    Public Function RemoveStreetType(ByVal StreetAddress As String, ByVal StreetType As String)

        On Error Resume Next

        'Check to see if there is even a street type?
        If Len(StreetType) > 0 Then

            'Remove the Street Type from teh_address.

            'Replace.
            StreetAddress = ReplaceInsensitive(StreetAddress, "ALWY", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "ARC", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "AVE", "")

            ' AVE is removed before AV so that a full AVE disappears whole; in the reverse order
            ' AV would go first and leave a stray E. BVD before BV, GRN before GR, PDE before PD
            ' and RDGE before RD follow the same rule.
            StreetAddress = ReplaceInsensitive(StreetAddress, "AV", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "BVD", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "BV", "")

            StreetAddress = ReplaceInsensitive(StreetAddress, "BYPA", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "CCT", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "CL", "")

            StreetAddress = ReplaceInsensitive(StreetAddress, "CNR", "")

            StreetAddress = ReplaceInsensitive(StreetAddress, "CT", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "CRES", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "CRS", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "CDS", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "DR", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "ESP", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "GRN", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "GR", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "HWY", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "JNC", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "LANE", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "LINK", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "LNK", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "MEWS", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "PDE", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "PD", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "PL", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "RDGE", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "RD", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "SQ", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "ST", "")
            StreetAddress = ReplaceInsensitive(StreetAddress, "TCE", "")

        End If

        'Get the left street.
        Return StreetAddress

    End Function

    ''' <summary>
    ''' Runs a statement on its own new connection built from the module-level cnString, so
    ''' OpenDatabase must have run first; cnCustomers and any reader open on it are not touched.
    ''' Returns True on success or the OleDbException object on a database error, and the Finally
    ''' block closes the connection in both cases. Other exception types are not caught here.
    ''' </summary>
    Public Function ExecNonQuery(ByVal strSQL As String)

        'Reconnect to the database.

        ' Create the connection.
        Dim cnDatabase As New OleDbConnection

        Try
            ' Create the connection object.

            ' The following code shows how to protect against possible locks
            ' caused by an error, leaving the connection open
            With cnDatabase
                If .State = ConnectionState.Open Then .Close()
                .ConnectionString = cnString
                .Open()
            End With

            ' Create the command object. The second argument
            ' must be a reference to a valid and open connection.
            Dim cmdTest As New OleDbCommand(strSQL, cnDatabase)

            ' Execute the command.
            cmdTest.ExecuteNonQuery()


            ' Assigning to the function name sets the return value without leaving, so Finally
            ' still runs before the caller sees True.
            ExecNonQuery = True

        Catch ex As OleDbException
            ExecNonQuery = ex
        Finally
            cnDatabase.Close()
        End Try

    End Function

    ''' <summary>
    ''' Opens the default source database from the registry folder and, only if that succeeds,
    ''' writes a fixed value into current_version of every tbl_settings row, since the UPDATE has no
    ''' WHERE clause. The result of ExecNonQuery is ignored.
    ''' </summary>
    Public Sub LockDatabase()

        'Check the database is open.
        If OpenDatabase() = True Then

            'Update the program.
            ExecNonQuery("UPDATE tbl_settings SET [tbl_settings].[current_version]=2.15;")

        End If

    End Sub

    ''' <summary>
    ''' Passes a DROP TABLE IF EXISTS statement for ttest to ExeQuery with index 0; nothing is
    ''' returned or checked.
    ''' </summary>
    Public Sub TestMemoryLeak()

        ExeQuery("Drop Table If Exists ttest", 0)

    End Sub

    'This is the proceedure that is called on the Main Form.
    Public Sub UpgradeERStats(Optional Path As String = "")

        'Open the database.
        On Error Resume Next

        ' And, not AndAlso, is used here, so CheckTableExsists runs even when OpenDatabase has
        ' already failed; the import proceeds only when both return True. With On Error Resume
        ' Next in effect, a failing statement anywhere in the import is skipped and the next one
        ' runs. An empty Path means the registry default file.
        If OpenDatabase(Path) = True And CheckTableExsists("tclientdetails", 0) = True Then

            'Dont do it again and again.
            Dim C As String = ""
            Reconnect(0)
            ' Reads the import flag from trwd row 1. The same flag is set to 1 as one of the last
            ' steps of a completed import, so a value of 1 here stops a second run.
            SelQuery("SELECT * FROM trwd WHERE id='1'", 0, 0, True)

            If slsGetRow(0) Then
                C = InputGet("import", 0, False, 0)
            End If

            ' The selection is closed whether or not a row was found.
            InputCloseSelect(0)

            'Dont do it again and again.
            If C = "1" Then
                ' Leaving here skips the gNoConnect reset at the end of the sub.
                Exit Sub
            End If


            'Check to convert.
            If MsgBox("Do you wish to import Emergency Relief Clients and Data?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

            'Show waiting message.
            ShowWaitMessage("Importing Emergency Relief Clients and Data, Please wait...", True, "")

            'Preload forms.
            PreloadForms()

            'Create Reader for Reading Peiple.
            Dim strSQL = "SELECT * FROM tbl_person;"
            Dim data As OleDbDataReader
            ' data is reassigned for each stage; this first result is consumed and closed by
            ' ERGetTotal, and the second GetData below is the reader the loop uses.
            data = GetData(strSQL)

            'Count the number of records.
            Dim totalRecords As Long = ERGetTotal(data)

            'Create a second reader for reading Peiple.
            'Create Reader for Reading Peiple.
            data = GetData(strSQL)

            'Creat a variable for the Sringplusssss.
            Dim sFullStreet As String = ""

            'Avoid a division by zero.
            If totalRecords = 0 Then
                ' Setting a zero count to 1 keeps currentRecord / totalRecords finite in the
                ' progress text.
                totalRecords = 1
            End If

            'Variable for the ID.
            Dim eID As Long

            'Variable for the dependents and Partner
            Dim dependents As Long
            Dim partnerID As Long
            Dim partnerName As String

            'Other Fields.
            Dim n As String
            Dim nft As Integer
            Dim st As String
            Dim linkRef As Long
            Dim stgType As Integer

            ' currentRecord drives the progress percentage and is reset at the start of each later
            ' stage. Count is the batch counter for RunBulkQuery and is not reset between stages,
            ' so it carries over from one loop to the next.
            Dim currentRecord As Long = 0
            Dim Count As Long = 0

            'Dim employer ID.
            Dim empID As Long

            'New bit.
            Dim loopIt As Boolean = False
            ' Filled from the tal table just before the employees are imported, and stored as each
            ' new user's accesslevel.
            Dim CaseWorkerIDCode As String

            If loopIt = False Then

                'loop.
                gNoConnect = False
                ' Each stage is bracketed this way: gNoConnect is set to False only for the
                ' Reconnect(0) call and set back to True straight after it.
                Reconnect(0)
                gNoConnect = True

                Dim loopData As Boolean = False

                If loopData = False Then

                    ' Seven target tables are emptied before anything is imported, so their
                    ' contents afterwards come only from this run. temployee and tresources are
                    ' not emptied; their stages check for existing rows instead.
                    ExeQuery("DELETE FROM tclientdetails", 0)
                    ExeQuery("DELETE FROM tlink_client", 0)
                    ExeQuery("DELETE FROM tgservice", 0)
                    ExeQuery("DELETE FROM cid_c4f8151a57020", 0)
                    ExeQuery("DELETE FROM tcasenote", 0)
                    ExeQuery("DELETE FROM cid_c55b06c5c83e6", 0)
                    ExeQuery("DELETE FROM tcalendar", 0)


                    ' People stage: one tclientdetails row is written for each tbl_person row,
                    ' keyed by the source id in column 0, plus family rows in tlink_client.
                    Do While data.Read

                        'Set.
                        gBulkEnter = True

                        'How many records have we been through.
                        currentRecord += 1

                        'Show the message.
                        ShowWaitMessage("Importing ER Clients " + JStrL(currentRecord / totalRecords * 100) + "%, Please wait...", True, "")

                        'Raeet varibel.
                        sFullStreet = ""

                        'Get the name.
                        eID = Val(FixApsR(IIf(data.IsDBNull(0), "", data.GetValue(0))))

                        'set the id.
                        gClientID = eID

                        ' gClientID has just been set to the source id, which the family-link code
                        ' after InputUpdate reads. InputClear names tclientdetails as the target
                        ' for the InputAdd calls that follow.
                        InputClear("tclientdetails")

                        'Clear plus reset variables/
                        dependents = 0
                        ' Partner and dependent values are reset for each person, because the
                        ' column scan only overwrites them when the matching column is present.
                        partnerID = 0
                        partnerName = ""

                        'Set the defaults.
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                        ' Every imported person gets client_type 1 and the current gOutletID. The
                        ' scan below starts at column 1 because column 0, the id, was read
                        ' already. Columns are matched by name, so their order matters only for
                        ' the address pieces further down.
                        InputAdd("1", "client_type", 0, False)

                        'Get the parter and dependents.
                        For i = 1 To data.FieldCount - 1


                            'Get the data type.
                            If data.GetName(i) = "employee_id" Then
                                empID = Val(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))))

                                'Add the empID.
                                empID += 20
                                ' Source employee ids are shifted by 20 wherever they are read,
                                ' matching the ids given to the imported users at the end, e.g.
                                ' source employee 5 becomes emp_id 25.
                                InputAdd(JStrL(empID), "emp_id", 0, False)
                            End If

                            If data.GetName(i) = "date_created" Then
                                ' date_created is converted by DateTimeConvertBack and stored as
                                ' both mod_date and date.
                                InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))), "mod_date", 0, False)
                                InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))), "date", 0, False)
                            End If

                            'Check the dependents.
                            If data.GetName(i) = "no_dependents" Then
                                ' A null or non-numeric count gives 0 through Val, which means no
                                ' dependent row is added later.
                                dependents = Val(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))))
                            End If


                            If data.GetName(i) = "partner_id" Then
                                partnerID = Val(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))))
                            End If

                            If data.GetName(i) = "first_name" Then
                                ' The name GetFieldOfType returns is used as the column, and nft,
                                ' filled in by the same call, is passed as InputAdd's third
                                ' argument.
                                n = GetFieldOfType("FirstName", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If


                            If data.GetName(i) = "last_name" Then
                                n = GetFieldOfType("LastName", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If


                            If data.GetName(i) = "dob" Then
                                n = GetFieldOfType("Date Of Birth", nft)
                                If Not IsDBNull(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))) Then
                                    ' Unlike the name fields, the date of birth is passed with 0
                                    ' as the third argument rather than nft.
                                    InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))), n, 0, False)
                                End If
                            End If

                            If data.GetName(i) = "gender" Then
                                ' Gender is copied as text into a fixed field, with 1 as the third
                                ' argument.
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), "f_c4f782901bf10", 1, False)
                            End If

                            If data.GetName(i) = "heritage" Then
                                n = "f_c54567555b640"
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                ' CLD in the source is written as CALD; any other heritage value
                                ' is copied unchanged.
                                If st = "CLD" Then
                                    st = "CALD"
                                End If
                                InputAdd(st, n, 1, False)
                            End If

                            If data.GetName(i) = "partner_first_name" Then
                                partnerName = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                            End If

                            If data.GetName(i) = "nfa" Then
                                n = "f_c4f58e80c8589"
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                ' The stored flag is the inverse of the source value: nfa False
                                ' gives 1.00, while True, empty or anything else gives 0.00.
                                If st = "False" Then
                                    InputAdd("1.00", n, 0, False)
                                Else
                                    InputAdd("0.00", n, 0, False)
                                End If
                            End If

                            If data.GetName(i) = "building_name" Then
                                n = GetFieldOfType("AddressBuildingName", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If


                            If data.GetName(i) = "unit_number" Then
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                If Len(st) > 0 Then
                                    ' A non-empty unit number starts the street text as the unit
                                    ' plus a slash, e.g. 3 becomes "3 / ". This assigns rather
                                    ' than appends, so it relies on unit_number coming before the
                                    ' other street columns.
                                    sFullStreet = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))) + " / "
                                Else
                                    sFullStreet = ""
                                End If
                            End If

                            If data.GetName(i) = "street_number" Then
                                ' Street number and name are appended with padding spaces; e.g. 3,
                                ' 12 and Smith give "3 / 12  Smith ", and the doubled spaces are
                                ' left for GetAddressKey's trimming.
                                sFullStreet = sFullStreet + FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))) + " "
                            End If

                            If data.GetName(i) = "street_name" Then
                                sFullStreet = sFullStreet + " " + FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))) + " "
                            End If

                            If data.GetName(i) = "street_type" Then
                                Dim streetType As String = ""
                                ' A null type has already become an empty string through IIf, and
                                ' an empty type makes RemoveStreetType return the text unchanged.
                                streetType += FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))

                                'Get the address field.
                                n = GetFieldOfType("AddressStreet", nft)

                                ' The address and its sad key are written only when the
                                ' street_type column is reached, using whatever unit, number and
                                ' name were collected before it. For example, ST on "3 / 12  Smith
                                ' " gives "3 / 12  Smith  ST" and the key 12 SMITH.
                                sFullStreet = RemoveStreetType(sFullStreet, streetType)
                                sFullStreet += " " + streetType

                                'Set the field.
                                n = "f_c4f58fb876629"
                                'Address of the string.
                                InputAdd(sFullStreet, n, nft, False)
                                'Create a key.
                                InputAdd(GetAddressKey(sFullStreet), "sad", 1, False)
                            End If

                            If data.GetName(i) = "suburb" Then
                                n = GetFieldOfType("AddressSuburb", nft)
                                ' As with the street field, a fixed name replaces the one
                                ' GetFieldOfType returned, while the nft from that call is still
                                ' used.
                                n = "f_c4f590e37f1e9"
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If

                            If data.GetName(i) = "state" Then
                                n = GetFieldOfType("AddressState", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If

                            If data.GetName(i) = "postcode" Then
                                n = GetFieldOfType("AddressPostcode", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If

                            If data.GetName(i) = "contact_phone_no" Then
                                n = GetFieldOfType("HomePhone", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If

                            If data.GetName(i) = "email" Then
                                n = GetFieldOfType("Email", nft)
                                InputAdd(FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i))), n, nft, False)
                            End If

                            If data.GetName(i) = "language_at_home" Then
                                n = "f_c5456d54c35b0"
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                InputAdd(st, n, 1, False)
                            End If

                            If data.GetName(i) = "crn" Then
                                n = "f_c5456e973f820"
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                InputAdd(st, n, 1, False)
                            End If

                            If data.GetName(i) = "centrelinktype" Then
                                n = "f_c54570fd25b60"
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                InputAdd(st, n, 1, False)
                            End If

                            If data.GetName(i) = "income_management" Then
                                Dim im As String = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                n = "f_c54693fecf140"
                                ' Only the exact text True sets the flag. FixApsR's String
                                ' parameter turns a Boolean column into True or False text, which
                                ' is also what the nfa test above compares against.
                                If im = "True" Then
                                    InputAdd("1.00", n, 0, False)
                                Else
                                    InputAdd("0.00", n, 0, False)
                                End If
                            End If

                            If data.GetName(i) = "centrelink" Then


                                'Centrelink.
                                n = "f_c5456de8f9400"
                                st = FixApsR(IIf(data.IsDBNull(i), "", data.GetValue(i)))
                                ' One source value sets three flags. Receiving Payment sets only
                                ' the first; Non-Payment Period sets the first and second; Not
                                ' Eligible sets only the third; any other value leaves all three
                                ' at 0.00.
                                If st = "Receiving Payment" Or st = "Non-Payment Period" Then
                                    InputAdd("1.00", n, 0, False)
                                Else
                                    InputAdd("0.00", n, 0, False)
                                End If

                                'None Centrelink.
                                n = "f_c545973a8e940"
                                If st = "Non-Payment Period" Then
                                    InputAdd("1.00", n, 0, False)
                                Else
                                    InputAdd("0.00", n, 0, False)
                                End If

                                'Not eligible None Centrelink.
                                n = "f_c545998c333c0"
                                If st = "Not Eligible" Then
                                    InputAdd("1.00", n, 0, False)
                                Else
                                    InputAdd("0.00", n, 0, False)
                                End If

                            End If

                        Next

                        ' The client row is submitted under the source id, so later stages can
                        ' refer to clients by their tbl_person ids.
                        InputUpdate(eID, True, 0)

                        'Increase count and check.
                        If Count >= 1 Then
                            ' Count >= 1 makes RunBulkQuery run before every person after the
                            ' first, unlike the later stages, which wait for more than 100.
                            RunBulkQuery(0)
                            Count = 0
                            GC.Collect()
                        End If
                        Count += 1

                        ' gBulkEnter is True only around the client row; the link checks and
                        ' inserts below run with it False.
                        gBulkEnter = False

                        'Add the Partner or dependents to the family.
                        If GetTotal("tlink_client WHERE client_id='" + JStrL(gClientID) + "'", 0, 0, True) = 0 Then

                            'We have a partner, lets put the new one in our Family.
                            InputClear("tlink_client")
                            ' New family rows are added only when no tlink_client row already
                            ' holds this person's id. A partner already linked through someone
                            ' else's record therefore keeps that shared group instead of getting a
                            ' second one. The group id from GenerateGroupID is reused for every
                            ' row added for this family.
                            InputAdd(DateTimeNow(), "mod_date", 0, False)
                            InputAdd(JStrL(gClientID), "client_id", 0, False)
                            gLinkGroupID = GenerateGroupID()
                            InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

                            ' link_type is Partner when either a partner id or just a partner
                            ' first name exists, and Single otherwise.
                            If partnerID > 0 Or Len(partnerName) > 0 Then
                                InputAdd("Partner", "link_type", 1, False)
                            Else
                                InputAdd("Single", "link_type", 1, False)
                            End If
                            InputUpdate(0, False, 0)

                            'Check the dependents.
                            If dependents > 0 Then
                                InputClear("tlink_client")
                                InputAdd(DateTimeNow(), "mod_date", 0, False)
                                ' Dependents are stored as one GENERIC row carrying the count in
                                ' description, total_dep and add_count, not one row per child;
                                ' e.g. 3 dependents give one row with 3 in all three fields.
                                InputAdd("GENERIC", "client_id", 0, False)
                                InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                                InputAdd(JStrL(dependents), "description", 1, False)
                                InputAdd(JStrL(dependents), "total_dep", 0, False)
                                InputAdd(JStrL(dependents), "add_count", 0, False)
                                InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                                InputAdd("Dependent", "link_type", 1, False)
                                InputUpdate(0, False, 0)
                            End If

                            'Next check partner.
                            If partnerID > 0 Then
                                ' The partner is added to this group only if no link row already
                                ' holds their id. Unlike the other rows, its outlet_id is fixed at
                                ' 1.
                                If GetTotal("tlink_client WHERE client_id='" + JStrL(partnerID) + "'", 0, 0, True) = 0 Then
                                    InputClear("tlink_client")
                                    InputAdd(DateTimeNow(), "mod_date", 0, False)
                                    InputAdd(JStrL(partnerID), "client_id", 0, False)
                                    InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                                    InputAdd("", "description", 1, False)
                                    InputAdd("Partner", "link_type", 1, False)
                                    InputAdd("1", "outlet_id", 0, False)
                                    InputUpdate(0, False, 0)
                                End If
                            ElseIf partnerID = 0 And Len(partnerName) > 0 Then
                                'We may have a partner name?
                                InputClear("tlink_client")
                                InputAdd(DateTimeNow(), "mod_date", 0, False)
                                ' With only a partner name, a GENERIC row stands in for the
                                ' partner in the group.
                                InputAdd("GENERIC", "client_id", 0, False)
                                InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                                InputAdd("", "description", 1, False)
                                InputAdd("Partner", "link_type", 1, False)
                                InputAdd("1", "outlet_id", 0, False)
                                InputUpdate(0, False, 0)
                            End If

                        End If

                    Loop

                    gNoConnect = False
                    Reconnect(0)
                    gNoConnect = True

                    'Now Get the services. tbl_group_assistance
                    data.Close()
                    ' gBulkEnter is set to True here for the service, assistance and case-note
                    ' stages, and cleared only after the case notes' last RunBulkQuery.
                    gBulkEnter = True
                    strSQL = "SELECT * FROM tbl_group_assistance;"
                    data = GetData(strSQL)
                    totalRecords = ERGetTotal(data)

                    currentRecord = 0

                    'Create a second reader for reading Peiple.
                    'Create Reader for Reading Peiple.
                    data.Close()
                    data = GetData(strSQL)

                    ' Group-assistance stage: source columns are read by position (0 id, 1 date, 2
                    ' client, 3 employee, 4 amount, 5 description), so a change in the source
                    ' column order changes what is imported.
                    Do While data.Read

                        'Show the message.
                        ShowWaitMessage("Importing ER Data " + JStrL(currentRecord / totalRecords * 100) + "%, Please wait...", True, "")

                        ' Here currentRecord is increased after the message, so the percentage
                        ' runs from 0 to just under 100, while the people stage shows 1/N up to
                        ' 100.
                        currentRecord += 1

                        InputClear("tgservice")

                        'Create values for date, time,Gaccount ID, client ID, CaseWorkerIDCode, idp, fcID, description,
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(1), "", data.GetValue(1)))), "mod_date", 0, False)
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(1), "", data.GetValue(1)))), "date", 0, False)

                        ' gClientID is the source person id, the same id the people stage used for
                        ' the client row.
                        gClientID = Val(FixApsR(IIf(data.IsDBNull(2), "", data.GetValue(2))))
                        InputAdd(JStrL(gClientID), "client_id", 0, False)

                        'Create a form entry.
                        InputAdd("cid_c4f8151a57020", "form_idcode", 2, False)

                        empID = Val(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3))))


                        'Prunt for testers.
                        empID += 20
                        InputAdd(JStrL(empID), "emp_id", 0, False)

                        ' The amount goes to debit through Val and JStrD, with credit and both
                        ' quantities fixed at 0.00; a null amount becomes 0.
                        InputAdd(JStrD(Val(FixApsR(IIf(data.IsDBNull(4), "", data.GetValue(4))))), "debit", 0, False)
                        InputAdd("0.00", "credit", 0, False)
                        InputAdd("0.00", "inqty", 0, False)
                        InputAdd("0.00", "outqty", 0, False)
                        InputAdd(FixApsR(IIf(data.IsDBNull(5), "", data.GetValue(5))), "description", 1, False)

                        ' shared_id comes from GetLinkGroup for the client, and the same lookup is
                        ' repeated for the assistance and case-note rows. The row is then
                        ' submitted under its source id, which lets the assistance stage find it
                        ' in tgservice by tbl_group_assistance id.
                        InputAdd(JStrL(My.Forms.frmRelatedClients.GetLinkGroup(gClientID, linkRef)), "shared_id", 0, False)


                        'Update the record.
                        InputUpdate(Val(data.GetValue(0)), True, 0)

                        'Increase count and check.
                        If Count > 100 Then
                            ' Starting from Count 0, RunBulkQuery first runs on the 102nd record
                            ' and then every 101 records. Because Count carries over between
                            ' stages, the first call in a stage can come sooner.
                            RunBulkQuery(0)
                            Count = 0
                            GC.Collect()
                        End If
                        Count += 1

                    Loop

                    gNoConnect = False
                    Reconnect(0)
                    gNoConnect = True
                    ' The final RunBulkQuery(0) after the reconnect covers the rows left after the
                    ' last batch of this stage.
                    RunBulkQuery(0)

                    'Get the assistance.
                    strSQL = "SELECT * FROM tbl_assistance;"
                    data = GetData(strSQL)
                    totalRecords = ERGetTotal(data)
                    currentRecord = 0

                    'Create a second reader for reading Peiple.
                    'Create Reader for Reading Peiple.
                    data = GetData(strSQL)

                    Dim aDate As String = ""
                    ' Assistance stage: each tbl_assistance row becomes a row of the
                    ' cid_c4f8151a57020 table, tied by group_id to the tgservice row made from its
                    ' group. The columns used are 1 group id, 2 type, 3 amount and 4 use.
                    Do While data.Read

                        'Show the message.
                        ShowWaitMessage("Importing ER Assistance " + JStrL(currentRecord / totalRecords * 100) + "%, Please wait...", True, "")

                        currentRecord += 1

                        'Get the group.
                        InputClear("cid_c4f8151a57020")


                        'Get the group id.
                        Dim GroupID As Long = Val(FixApsR(IIf(data.IsDBNull(1), "", data.GetValue(1))))

                        'Virtually fix.
                        Dim TD As OleDbDataReader = GetData("SELECT * FROM tbl_group_assistance WHERE id=" + JStrL(GroupID) + "")
                        ' ERGetTotal serves as an existence test here: a row whose group id is not
                        ' in tbl_group_assistance is skipped entirely, and the count also closes
                        ' TD.
                        If ERGetTotal(TD) > 0 Then

                            'Get the group.
                            InputAdd(JStrL(GroupID), "group_id", 0, False)
                            ' Client, employee and date are copied from the tgservice row whose id
                            ' equals the group id. This works because the previous stage submitted
                            ' those rows under their source ids.
                            SelQuery("SELECT * FROM tgservice WHERE id='" + JStrL(GroupID) + "'", 0, 0, True)
                            If slsGetRow(0) Then
                                gClientID = Val(InputGet("client_id", 0, False, 0))

                                'Add.
                                empID += 20
                                ' The value read back already carries the +20 offset from the
                                ' previous stage, and it replaces the increment just above.
                                empID = Val(InputGet("emp_id", 0, False, 0))
                                aDate = InputGet("date", 0, False, 0)

                                InputCloseSelect(0)

                                InputAdd(JStrL(gClientID), "client_id", 0, False)
                                InputAdd(JStrL(My.Forms.frmRelatedClients.GetLinkGroup(gClientID, linkRef)), "shared_id", 0, False)
                                InputAdd(JStrL(empID), "emp_id", 0, False)
                                InputAdd(aDate, "mod_date", 0, False)
                                InputAdd(aDate, "date", 0, False)

                            End If

                            InputCloseSelect(0)

                            'Add the Field.
                            'Assistance Type (choice).
                            InputAdd(FixApsR(IIf(data.IsDBNull(2), "", data.GetValue(2))), "f_c4f7ef9720280", 1, False)
                            'Assistance Amount (number).
                            InputAdd(JStrD(Val(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3))))), "f_c4f7f54882000", 0, False)
                            'Assistance Use (text with limit).
                            InputAdd(FixApsR(IIf(data.IsDBNull(4), "", data.GetValue(4))), "f_c4f7f91202620", 0, False)

                            'Update the record.
                            InputUpdate(0, False, 0)

                        End If

                        'Increase count and check.
                        If Count > 100 Then
                            RunBulkQuery(0)
                            Count = 0
                            GC.Collect()
                        End If
                        Count += 1

                    Loop

                    gNoConnect = False
                    Reconnect(0)
                    gNoConnect = True

                    'Finish off the assistance.
                    RunBulkQuery(0)

                    ' The assistance reader is closed before the case-note query is counted and
                    ' opened again.
                    data.Close()

                    'Get the case notes.
                    strSQL = "SELECT * FROM tbl_case_note;"
                    data = GetData(strSQL)
                    totalRecords = ERGetTotal(data)
                    currentRecord = 0

                    'Create a second reader for reading Peiple.
                    'Create Reader for Reading Peiple.
                    data.Close()

                    'Read data.
                    data = GetData(strSQL)

                End If

                Dim Title As String = ""
                ' Case-note stage: the columns used are 1 client, 2 employee, 3 date, 4 title and
                ' 5 note text. The title alone decides whether a row becomes a plain case note or
                ' a referral.
                Do While data.Read

                    'Show the message.
                    ShowWaitMessage("Importing ER Case Notes " + JStrL(currentRecord / totalRecords * 100) + "%, Please wait...", True, "")

                    currentRecord += 1

                    'Check type.
                    Title = FixApsR(IIf(data.IsDBNull(4), "", data.GetValue(4)))


                    'Check for care management.
                    If Title <> "Referred EXT" And Title <> "Referred EXT NA" And Title <> "Referred INT" And Title <> "Referred INT NA" And Title <> "Referred to other service" Then


                        'Clear.
                        InputClear("tcasenote")

                        'Add the date.
                        gClientID = Val(data.GetValue(1))

                        ' Client ids under 10000000 are written as client_id 1 and larger ones as
                        ' they are, e.g. 42 becomes 1 and 10000005 stays 10000005. The same rule
                        ' is used in both referral rows, while shared_id is looked up with the
                        ' real id in every case.
                        If gClientID < 10000000 Then
                            InputAdd("1", "client_id", 0, False)
                        Else
                            InputAdd(JStrL(gClientID), "client_id", 0, False)
                        End If
                        empID = Val(data.GetValue(2))
                        'Prunt for testers.
                        empID += 20
                        ' empID is passed here as a number, while the other rows pass it through
                        ' JStrL.
                        InputAdd(empID, "emp_id", 0, False)

                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))), "mod_date", 0, False)
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))), "date", 0, False)
                        InputAdd(Title, "title", 1, False)
                        ' In this stage the note is the only value added with True as the fourth
                        ' argument.
                        InputAdd(FixApsR(IIf(data.IsDBNull(5), "", data.GetValue(5))), "note", 1, True)
                        InputAdd(JStrL(My.Forms.frmRelatedClients.GetLinkGroup(gClientID, linkRef)), "shared_id", 0, False)


                        'Outlet ID.
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

                        'NOTE: we have to add a group id and create a link to the case note tbl....
                        eID = GenerateServiceID()

                        'Insert into InputUpdate.
                        InputUpdate(eID, True, 0)

                    Else

                        'Clear this form.
                        InputClear("tgservice")

                        'Add all details.
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))), "mod_date", 0, False)
                        ' A referral becomes a tgservice row under a new id from
                        ' GenerateServiceID, plus a cid_c55b06c5c83e6 row built next.
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))), "date", 0, False)

                        'THE new bit.
                        gClientID = Val(data.GetValue(1))


                        If gClientID < 10000000 Then
                            InputAdd("1", "client_id", 0, False)
                        Else
                            InputAdd(JStrL(gClientID), "client_id", 0, False)
                        End If

                        InputAdd(JStrL(My.Forms.frmRelatedClients.GetLinkGroup(gClientID, linkRef)), "shared_id", 0, False)

                        InputAdd("cid_c55b06c5c83e6", "form_idcode", 2, False)

                        empID = Val(data.GetValue(2))
                        'Prunt for testers.
                        empID += 20
                        InputAdd(JStrL(empID), "emp_id", 0, False)

                        InputAdd("", "description", 1, False)
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

                        'Create a new ID for the record.
                        eID = GenerateServiceID()
                        ' The service row is submitted under eID before the form row is built; the
                        ' form row reuses that eID as its group_id.
                        InputUpdate(JStrL(eID), True, 0)

                        InputClear("cid_c55b06c5c83e6")

                        'Get the client ID.
                        gClientID = Val(data.GetValue(1))

                        'Add a clearie.
                        If gClientID < 10000000 Then
                            InputAdd("1", "client_id", 0, False)
                        Else
                            InputAdd(JStrL(gClientID), "client_id", 0, False)
                        End If
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))), "mod_date", 0, False)
                        InputAdd(DateTimeConvertBack(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))), "date", 0, False)
                        empID = Val(data.GetValue(2))
                        'Prunt for testers.
                        empID += 20
                        InputAdd(JStrL(empID), "emp_id", 0, False)

                        'Add the case note.
                        If Title = "Referred EXT" Or Title = "Referred EXT NA" Or Title = "Referred to other service" Then
                            ' EXT titles and Referred to other service set the first flag, while
                            ' INT titles set the second. The NA variants also set f_cd69b2b6e48cf
                            ' below; titles without NA leave that field unset.
                            InputAdd("1.00", "f_c55aefa8149a6", 0, False)
                            InputAdd("0.00", "f_c55b00488ece6", 0, False)
                        ElseIf Title = "Referred INT" Or Title = "Referred INT NA" Then
                            InputAdd("0.00", "f_c55aefa8149a6", 0, False)
                            InputAdd("1.00", "f_c55b00488ece6", 0, False)
                        End If

                        'Add the C.M Fields. "
                        If Title = "Referred EXT NA" Or Title = "Referred INT NA" Then
                            InputAdd("1.00", "f_cd69b2b6e48cf", 0, False)
                        End If

                        'Outlet ID.
                        InputAdd(FixApsR(IIf(data.IsDBNull(5), "", data.GetValue(5))), "f_c55b05a2ce7f6", 1, False)
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                        ' group_id repeats the eID of the tgservice row submitted above, which
                        ' links this referral form row to its service row.
                        InputAdd(JStrL(eID), "group_id", 0, False)
                        InputAdd(JStrL(My.Forms.frmRelatedClients.GetLinkGroup(gClientID, linkRef)), "shared_id", 0, False)

                        InputUpdate(0, False, 0)

                    End If


                    'Increase count and check.
                    If Count > 100 Then
                        RunBulkQuery(0)
                        Count = 0
                        GC.Collect()
                    End If
                    Count += 1

                Loop

                'Close the reader.
                data.Close()

                ' gNoConnect is set to True without a Reconnect here. The last case-note batch is
                ' sent by RunBulkQuery before gBulkEnter is cleared.
                gNoConnect = True
                RunBulkQuery(0)

                gBulkEnter = False

                'Get the assistance types.
                strSQL = "SELECT * FROM tbl_assistance_type;"
                data = GetData(strSQL)
                totalRecords = ERGetTotal(data)
                currentRecord = 0
                data.Close()
                data = GetData(strSQL)

                'Update the services.
                gNoConnect = False
                Reconnect(0)
                gNoConnect = True

                ' Assistance-type stage: column 1 is the type name. A tresources row in category
                ' Emergency Relief is created only when no resource already has that name,
                ' compared through InputEncrypt's output for it, so repeated names and reruns add
                ' nothing.
                Do While data.Read

                    'Show the message.
                    ShowWaitMessage("Importing ER Types " + JStrL(currentRecord / totalRecords * 100) + "%, Please wait...", True, "")

                    currentRecord += 1

                    Dim catName As String = FixApsR(IIf(data.IsDBNull(1), "", data.GetValue(1)))

                    'Check to add to the typpe form.
                    If GetTotal("tresources WHERE resourcename='" + InputEncrypt(catName, 1, False) + "'", 0, 0, True) = 0 Then

                        'Create a service in the resource.
                        InputClear("tresources")
                        InputAdd(DateTimeNow(), "mod_date", 0, False)
                        InputAdd(DateTimeNow(), "date", 0, False)
                        InputAdd("1", "emp_id", 0, False)
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                        InputAdd("1.00", "active", 0, False)
                        InputAdd(catName, "resourcename", 1, False)
                        InputAdd("Emergency Relief", "category", 1, False)
                        ' fservices lists cid_c4f8151a57020, the table the assistance stage
                        ' filled, followed by [[ALL]].
                        InputAdd(",cid_c4f8151a57020,[[ALL]]", "fservices", 0, False)
                        InputAdd("0.00", "flimit", 0, False)
                        InputAdd(JStrL(1), "group_id", 0, False)
                        InputUpdate(0, False, 0)
                    End If

                Loop

            End If

            'Close the reader.
            data.Close()

            'Get the list of users.
            strSQL = "SELECT * FROM tbl_employee;"
            ' The employee stage runs after the If block above. As in the other stages, the
            ' counting reader is closed before the reader used for the import is opened.
            data = GetData(strSQL)
            totalRecords = ERGetTotal(data)
            currentRecord = 0
            data.Close()
            data = GetData(strSQL)

            'Get first caseworker ID.
            CaseWorkerIDCode = "'"
            ' The loop keeps the id_code of the last tal row whose name matches the InputEncrypt
            ' output for Caseworker. If none matches, CaseWorkerIDCode keeps its single-quote
            ' start value.
            SelQuery("SELECT * FROM tal WHERE name='" + InputEncrypt("Caseworker", 2, False) + "'", 0, 0, True)

            Do While slsGetRow(0)
                CaseWorkerIDCode = InputGet("id_code", 2, False, 0)

            Loop

            'Create a new user for every employee. Emergency Relief users.
            Dim dName As String
            Do While data.Read

                'Show the message.
                ShowWaitMessage("Importing ER Users " + JStrL(currentRecord / totalRecords * 100) + "%, Please wait...", True, "")

                currentRecord += 1
                Dim lastNo As Long = 0
                ' Source employee 1 is not imported. Every other id N becomes N + 20, the same
                ' offset the earlier stages applied to emp_id, e.g. 7 becomes 27.
                If Val(FixApsR(IIf(data.IsDBNull(0), "", data.GetValue(0)))) <> 1 Then

                    'Get the emp id.
                    lastNo = Val(FixApsR(IIf(data.IsDBNull(0), "", data.GetValue(0)))) + 20
                    InputClear("temployee")
                    InputAdd(DateNow(), "date", 0, False)
                    InputAdd(DateTimeNow(), "mod_date", 0, False)
                    InputAdd("", "title", 2, False)
                    Dim slashName As String
                    slashName = FixApsR(IIf(data.IsDBNull(2), "", data.GetValue(2)))
                    InputAdd(slashName, "firstname", 2, False)
                    slashName = FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3)))
                    InputAdd(slashName, "lastname", 2, False)
                    ' displayname is the first letter of the trimmed first name, a dot and the
                    ' trimmed last name, e.g. Jane and Doe give J.Doe; an empty first name gives
                    ' .Doe.
                    dName = Mid$(Trim(FixApsR(IIf(data.IsDBNull(2), "", data.GetValue(2)))), 1, 1) + "." + Trim(FixApsR(IIf(data.IsDBNull(3), "", data.GetValue(3))))
                    InputAdd(Trim(dName), "displayname", 2, False)

                    'Remove the exsist dplicates.
                    slashName = FixApsR(IIf(data.IsDBNull(4), "", data.GetValue(4)))
                    ' When the username already exists with an accesslevel other than 1, every
                    ' temployee row with that username is deleted before this one is added. If all
                    ' matching rows have accesslevel 1, none are deleted. Quotes are doubled for
                    ' the SQL literal.
                    If GetTotal("temployee WHERE username='" + Replace(slashName, "'", "''") + "' AND accesslevel<>1", 0, 0, True) > 0 Then
                        'Remove the duplicate.
                        ExeQuery("DELETE FROM temployee WHERE username='" + Replace(slashName, "'", "''") + "'", 0)
                    End If

                    InputAdd(slashName, "username", 2, False)
                    ' The same source password column is passed twice: once with the trimmed
                    ' username as the second argument, into pass_word, and once with g2ndKey, into
                    ' nx.
                    InputAddPassword(FixApsR(IIf(data.IsDBNull(5), "", data.GetValue(5))), Trim(FixApsR(IIf(data.IsDBNull(4), "", data.GetValue(4)))), "pass_word")
                    InputAddPassword(FixApsR(IIf(data.IsDBNull(5), "", data.GetValue(5))), g2ndKey, "nx")
                    InputAdd("", "position", 2, False)
                    InputAdd("", "email", 2, False)
                    InputAdd("", "phone", 2, False)
                    InputAdd("", "mobile", 2, False)
                    InputAdd(CaseWorkerIDCode, "accesslevel", 2, False)
                    InputAdd("-1", "active", 2, False)
                    ' The id InputUpdate returns replaces lastNo, and that value is what the
                    ' calendar row and its permissions use.
                    lastNo = InputUpdate(lastNo, True, 0)


                    'Add a new calendar ID.
                    InputClear("tcalendar")
                    InputAdd(My.Forms.frmCalendar.GenerateCalendarColor(), "color", 2, False)
                    InputAdd("0", "type", 0, False)

                    InputAdd(JStrL(lastNo), "emp_id", 0, False)
                    InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                    ' Read and write permissions hold the user's own id in brackets, e.g. [27].
                    InputAdd("[" + JStrL(lastNo) + "]", "permread", 2, False)
                    InputAdd("[" + JStrL(lastNo) + "]", "permwrite", 2, False)
                    InputAdd("3", "scale", 2, False)
                    InputAdd("2", "view", 2, False)
                    ' The calendar row is submitted under the same id as the employee.
                    InputUpdate(lastNo, True, 0)

                    'Log.
                    WriteLog("NEW", "USER " & dName, 0, 0)

                End If
            Loop


            data.Close()
            strSQL = "SELECT * FROM tbl_settings;"
            data = GetData(strSQL)
            Dim aus As String = ""

            'Wait Message.
            ShowWaitMessage("Finalizing, Please wait...", True, "")

            ' Settings stage: each tbl_settings row rewrites the AutoLogOut entry in the stg text
            ' of trwd row 1 and adds one tfilter row. Column 6 holds the auto-logout value.
            Do While data.Read

                'Get the user preferences.
                gAutoLogoutAfter = Val(FixApsR(IIf(data.IsDBNull(6), "", data.GetValue(6))))

                'This is a bit interesting.
                InputSelectID("trwd", 1, 0, 0)

                'Get the string.
                aus = InputGet("stg", 2, True, 0)

                ' The stg text is read before the selection is closed, and trwd row 1 is then
                ' rewritten with the modified string.
                InputCloseSelect(0)

                'Create a new string.
                InputClear("trwd")

                'Add.
                InputGetFromStringP(aus, "AutoLogOut", stgType)
                ' stgType, passed to InputGetFromStringP first, is then passed to InputSetToString
                ' together with the new value.
                aus = InputSetToString(aus, JStrL(gAutoLogoutAfter), stgType)


                InputAdd(aus, "stg", 2, True)

                InputUpdate(1, False, 0)

                'Now Get the default start date.

                'Set the variables
                Dim strFilter As String = ""

                ' Column 12 picks the filter. 0 adds FilterType=1, a date count and a Date0 built
                ' from a fixed year, month from column 14 and day from column 13. 1 adds
                ' FilterType=5 and Reset from column 15. 2 adds FilterType=2. Any other value
                ' leaves only Days=365. Entries are separated by ;; as in
                ' Days=365;;FilterType=2;;.
                Dim filterDate As Integer = Val(FixApsR(IIf(data.IsDBNull(12), "", data.GetValue(12))))

                strFilter += "Days=365;;"

                If filterDate = 0 Then
                    'This week.
                    strFilter += "FilterType=1;;"
                    strFilter += "DateCount=1;;"
                    strFilter = strFilter + "Date0=2011-" + JStrL(Val(FixApsR(IIf(data.IsDBNull(14), "", data.GetValue(14))))) + "-" + JStrL(Val(FixApsR(IIf(data.IsDBNull(13), "", data.GetValue(13))))) + ";;"
                ElseIf filterDate = 1 Then
                    'Now.
                    strFilter += "FilterType=5;;"
                    If Val(FixApsR(IIf(data.IsDBNull(15), "", data.GetValue(15)))) = 1 Then
                        strFilter += "Reset=1;;"
                    Else
                        strFilter += "Reset=0;;"
                    End If
                ElseIf filterDate = 2 Then
                    'Specific date.
                    strFilter += "FilterType=2;;"
                End If

                'Create the default filters for the users.
                InputClear("tfilter")
                ' The filter row belongs to gEmployeeID rather than to the imported users; its
                ' service filter names Emergency Relief.
                InputAdd(JStrL(gEmployeeID), "emp_id", 0, False)
                InputAdd(strFilter, "fdate", 1, False)
                InputAdd("[ALL]=1;;", "fuser", 1, False)
                InputAdd("ServiceCount=1;;Service0=[Emergency Relief];;", "fservice", 1, False)
                InputAdd("[ALL]=1;;", "fresource", 1, False)
                InputAdd("[ALL]=1;;", "outlet", 1, False)
                InputAdd("Emergency Relief", "name", 1, False)
                InputUpdate(0, False, 0)
            Loop

            'Set global variables.
            gLinkGroupID = 0
            gClientID = 0
            ' gConverted is set only here, after every stage has run, and ConvertFields further
            ' down.
            gConverted = True

            'Set converted option so that we can move onto other patches.
            InputClear("trwd")
            InputAdd("1", "eus", 2, False)
            ' import = 1 on trwd row 1 is the flag checked at the top, so a completed run is not
            ' repeated.
            InputAdd("1", "import", 0, False)
            InputUpdate(1, False, 0)

            UpdateRegistryCheck()

            'Reload the employee list.
            LoadEmployeeList()

            ConvertFields = 1

            'Close the wait message.
            ShowWaitMessage("", False, "")

            ' DSSMajorUpdate and DSSResourceUpdate(2) run only after a completed import, once the
            ' wait message has been closed.
            DSSMajorUpdate()
            DSSResourceUpdate(2)

        End If

        ' Reached after a completed import or when the opening checks fail; the two early Exit Sub
        ' paths skip it.
        gNoConnect = False

    End Sub


End Module
