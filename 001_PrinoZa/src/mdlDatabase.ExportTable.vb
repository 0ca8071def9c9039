' Applies flag-gated data migrations after an update and exports table rows as SQL insert text to
' a file. PostUpdateA runs its steps in a fixed order: file-system check, optional deduplication
' and participation update, a password reset for one account, re-encoding of form codes, and
' remapping of stored values in one client-details column. Flags A and B are cleared after their
' steps, so later calls skip them. ExportTable runs SelQuery on handle 0, calls GetFieldList once
' to capture column names, then calls GetRowData for each row fetched by slsGetRow. Both helpers
' read handle 0's current result set, so they depend on that query and row position.
Option Strict Off
Option Explicit On

Partial Module mdlDatabase


    Public Sub PostUpdateA()

        CheckNewFileSystem()

        ' Deduplication needs both flag G and an exact site ID match; flag F alone decides the
        ' participation update below.
        If DoPostUpdateG And gRSID = "FZXLRMIV752498" Then
            RemoveDuplicates()
        End If

        If DoPostUpdateF Then ParticipationTypeUpdate()

        ' The version test limits this block to databases older than 2.516 at that one site ID.
        If gRSID = "AAAAAAAA111111" And gVersionDatabase < 2.516 Then

            Dim strPass As String = "YOUR_ADMIN_PASSWORD"
            Dim adminID As Long = -1

            ' The username is compared in its mode-2 encrypted form. If several rows match, the
            ' loop keeps the id of the last one, and -1 remains when none match.
            SelQuery("SELECT * FROM temployee WHERE username='" & InputEncrypt("admin999", 2, False) & "'", 0, 0, True)
            Do While slsGetRow(0)
                adminID = InputGet("id", 0, False, 0)
            Loop

            If adminID <> -1 Then
                ' Staged input is reset for temployee, both password columns are staged, and
                ' InputUpdate writes them to the found row only.
                InputClear("temployee")
                InputAddPassword(strPass, "admin999", "pass_word") 'overwet old password!
                InputAddPassword(strPass, g2ndKey, "nx")
                InputUpdate(adminID, False, 0)
            End If

        End If

        If DoPostUpdateB Then

            ' Rows whose form code is stored with mode-1 encryption are rewritten to the same code
            ' under mode 2.
            ExeQuery("UPDATE tgservice SET form_idcode='" & InputEncrypt("cid_11c4b7aa9eacc0", 2, False) & "' " &
                            "WHERE form_idcode='" & InputEncrypt("cid_11c4b7aa9eacc0", 1, False) & "'", 0)

            'remove extra getpoint list from "BTNIZIWN957159" located in list_id=1
            If gRSID = "BTNIZIWN957159" Then
                ExeQuery("DELETE FROM tdlist WHERE list_id='1'", 0)
            End If

            ' Clearing the flag stops this block from running again on a later call while the flag
            ' stays false.
            DoPostUpdateB = False

        End If

        If DoPostUpdateA Then

            ' Every WHERE and SET value is encrypted with mode 1, so matching compares stored
            ' encrypted text. No target label is also a source label, so the order of these
            ' updates does not change the result.
            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - client or family owned/purchasing", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Fully owned", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - client or family owned/purchasing", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Being purchased", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Other", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Being purchased under rent / buy scheme", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - private rental", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Rented - private", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - public rental", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Rented - public", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - private rental", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Occupied rent free", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Other", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Occupied under a life tenure scheme", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Boarding house", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Board Or lodging", 1, False) & "'", 0)

            ' This spelling differs from the previous one only in case, and it gets its own
            ' UPDATE.
            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Boarding house", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Board or lodging", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Crisis, emergency or transition", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Caravan park", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Not stated", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Not applicable", 1, False) & "'", 0)


            ' These source labels contain an en dash rather than a hyphen, so rows are matched
            ' only if they hold that exact character.
            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - private rental", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Renting – privately", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - public rental", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Renting – government", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - client or family owned/purchasing", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Buying / Own outright", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Private residence - private rental", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("Staying with family / friends / Other", 1, False) & "'", 0)

            ExeQuery("UPDATE tclientdetails SET f_cb03495ac9ecd='" & InputEncrypt("Crisis, emergency or transition", 1, False) & "' " &
                            "WHERE f_cb03495ac9ecd='" & InputEncrypt("At risk of Homelessness", 1, False) & "'", 0)

            DoPostUpdateA = False
        End If

    End Sub

    ''' <summary>
    ''' Builds one INSERT OR REPLACE statement from handle 0's current row. Single quotes are
    ''' stripped from values, not escaped. For example, fields {id,name} with values 5 and O'Neil
    ''' give "...(id,name) VALUES('5','ONeil')". With Encrypt True, the default, the statement is
    ''' passed through WEBEncryptData mode 2.
    ''' </summary>
    Public Function GetRowData(ByVal tableName As String,
                               ByVal FieldList As List(Of String),
                               Optional ByVal Encrypt As Boolean = True)

        Dim fields As String = ""
        Dim data As String = ""

        For Each s In FieldList

            If fields.Length > 0 Then fields = fields & ","
            fields = fields & s

            If data.Length > 0 Then data = data & ","
            data = data & "'" & Replace(InputGet(s, 0, False, 0), "'", "") & "'"

        Next

        If Encrypt Then
            Return WEBEncryptData("INSERT OR REPLACE INTO " & tableName & "(" & fields & ") VALUES(" & data & ")", 2, False)
        Else
            Return "INSERT OR REPLACE INTO " & tableName & "(" & fields & ") VALUES(" & data & ")"
        End If

    End Function

    ''' <summary>
    ''' Replaces the caller's list with a new one holding column names 1 to count in result order.
    ''' It returns the names as an encrypted comma-separated string, which ExportTable ignores.
    ''' </summary>
    Public Function GetFieldList(ByRef listFields As List(Of String))

        listFields = New List(Of String)
        Dim maxcols As Integer = slsGetColumnCount(0)
        Dim fields As String = ""
        Dim name As String

        For i = 1 To maxcols

            If fields.Length > 0 Then fields = fields & ","

            name = slsGetColumnName(i, 0)
            listFields.Add(name)
            fields = fields & name

        Next

        Return WEBEncryptData(fields, 2, False)

    End Function

    Public Sub ExportTable(ByVal strTable As String)

        Dim fieldList As New List(Of String)
        ' The file is read once before the loop, so the skip test below sees only what existed
        ' before this call.
        Dim fileData As String = ReadFileString(gLocalPath & "\export\" & strTable & ".txt")

        SelQuery("SELECT * FROM " & strTable, 0, 0, True)
        GetFieldList(fieldList)

        Do While slsGetRow(0)

            ' A row is skipped if "('id'," already appears in the file. That pattern starts the
            ' VALUES list only when id is the first column.
            If Not fileData.Contains("('" & InputGet("id", 0, False, 0) & "',") Then
                ' Unencrypted text is written, and each statement ends with a semicolon and a
                ' blank line.
                System.IO.File.AppendAllText(gLocalPath & "\export\" & strTable & ".txt", GetRowData(strTable, fieldList, False) & ";" & vbCrLf & vbCrLf)
            End If

        Loop

        ' The separator is appended on every run, even when no rows were added.
        System.IO.File.AppendAllText(gLocalPath & "\export\" & strTable & ".txt", "------------------" & vbCrLf)

    End Sub

End Module
