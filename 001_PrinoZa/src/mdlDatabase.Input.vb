Imports System.IO

Partial Module mdlDatabase
    'Used to hold variables

    Public Function FixState(ByVal nState As String)
        ' Maps a full Australian state or territory name, in any letter case, to its abbreviation.
        ' Only values longer than three characters are examined, so "qld" or "Vic" come back
        ' untouched, and unrecognised names are returned as given. For example, "Victoria" gives
        ' "VIC", but "Victoria " with a trailing space matches nothing.
        If nState.Length > 3 Then
            If LCase(nState) = "queensland" Then
                nState = "QLD"
            ElseIf LCase(nState) = "tasmania" Then
                nState = "TAS"
            ElseIf LCase(nState) = "new south wales" Then
                nState = "NSW"
            ElseIf LCase(nState) = "western australia" Then
                nState = "WA"
            ElseIf LCase(nState) = "south australia" Then
                nState = "SA"
            ElseIf LCase(nState) = "northern territory"
                nState = "NT"
            ElseIf LCase(nState) = "australian capital territory"
                nState = "ACT"
            ElseIf LCase(nState) = "victoria"
                nState = "VIC"
            End If
        End If
        Return nState
    End Function
    ''' <summary>
    ''' Seeds a fresh database: the whole block runs only when database 0 has no tclientdetails
    ''' table, so later starts import nothing again. Because of On Error Resume Next, a failed
    ''' import or query does not stop the remaining steps, and the flags are still lowered at the
    ''' end.
    ''' </summary>
    Public Sub InitDefaultModules()
        On Error Resume Next

        If CheckTableExsists("tclientdetails", 0) = False Then
            ' gPreLoadedForms stays True through all the imports and the resource update below,
            ' and is set back to False as the last step.
            gPreLoadedForms = True
            mdlImportExport.ImportForm("", "A50456", "", False)
            mdlImportExport.ImportForm("", "B47618", "", False)
            mdlImportExport.ImportForm("", "A51780", "", False)
            mdlImportExport.ImportForm("", "A58400", "", False)
            'If the state is QLD import the NEVF
            If gState = "QLD" Or UCase(gState) = "QUEENSLAND" Then
                mdlImportExport.ImportForm("", "A67048", "", False) 'NEVF
            End If
            mdlImportExport.ImportForm("", "A47382", "", False)
            mdlImportExport.ImportForm("", "A58672", "", False)
            mdlImportExport.ImportForm("", "A78340", "", False)
            mdlImportExport.ImportForm("", "B59648", "", False)
            mdlImportExport.ImportForm("", "J64143", "", False)

            ' Each column is added only when the table exists and lacks it, so running this again
            ' leaves the schema unchanged; SQLite accepts a column added without a declared type.
            If CheckTableExsists("tresources", 0) Then
                If ColumnNameExists("tresources", "dss_outlet_activity") = False Then
                    ExeQuery("ALTER TABLE tresources ADD dss_outlet_activity", 0)
                End If
            End If

            If CheckTableExsists("tresources", 0) Then
                If ColumnNameExists("tresources", "dss_service") = False Then
                    ExeQuery("ALTER TABLE tresources ADD dss_service", 0)
                End If
            End If
            ' gUpdateDSSResource is raised only around this call and lowered straight after it.
            gUpdateDSSResource = True
            DSSResourceUpdate(0)
            gUpdateDSSResource = False
            gPreLoadedForms = False
        End If
    End Sub
    Public Sub CloseDatabase()
        SQLitening.slClose()
    End Sub
    ''' <summary>
    ''' Returns True only when every name in fieldName is a column of tableName. It runs SELECT *
    ''' into set 0 and compares each name against the result's column names, which are numbered from
    ''' 1. An empty array skips the loop and gives True; a Nothing array or the table name "0" gives
    ''' False. Set 0 is closed on both exits, so a caller must not be reading from set 0 across this
    ''' call.
    ''' </summary>
    Public Function ColumnNamesExists(ByVal tableName As String, ByVal fieldName() As String)
        Dim I As Integer
        Dim J As Long
        Dim K As Boolean
        On Error Resume Next

        If IsNothing(fieldName) Then Return False
        If tableName = "0" Then Return False
        Call SelQuery("SELECT * FROM " & tableName, 0, 0, True)
        J = slsGetColumnCount(0)
        For I = 0 To fieldName.GetLength(0) - 1
            K = False
            For N = 1 To J
                If slsGetColumnName(N, 0) = fieldName(I) Then
                    K = True
                End If
            Next
            ' The first missing name ends the search: with columns id and name and fieldName
            ' {"name","age"}, "age" fails and False is returned.
            If K = False Then
                Call InputCloseSelect()
                Return False
            End If
        Next
        Call InputCloseSelect()
        Return True
    End Function

    ''' <summary>
    ''' Single-name form of ColumnNamesExists; it also reuses and closes set 0, and returns True on
    ''' the first column whose name equals fieldName.
    ''' </summary>
    Public Function ColumnNameExists(ByVal tableName As String, ByVal fieldName As String)
        Dim I As Long
        Dim J As Long

        On Error Resume Next
        If IsNothing(fieldName) Then Return False
        If tableName = "0" Then Return False
        Call SelQuery("SELECT * FROM " & tableName, 0, 0, True)

        J = slsGetColumnCount(0)
        For I = 1 To J
            If slsGetColumnName(I, 0) = fieldName Then
                Call InputCloseSelect()
                Return True
            End If
        Next
        Call InputCloseSelect()
        Return False

    End Function
    ''' <summary>
    ''' Reconnects to the chosen database, then reads the table list as a field string whose "Count"
    ''' entry gives how many "TableN" entries follow, numbered from 0. For a Count of 3, the names
    ''' under Table0, Table1 and Table2 are compared with tableName. If the list cannot be read, Val
    ''' of the missing count is 0 and the result is False.
    ''' </summary>
    Public Function CheckTableExsists(ByVal tableName As String, Optional ByVal Database As Integer = 0) As Boolean
        Dim nTables As String
        Dim s1 As Long
        Dim I As Long
        On Error Resume Next
        Reconnect(Database)
        nTables = slsGetTableNames()

        s1 = Val(InputGetFormField(nTables, "Count"))
        For I = 0 To s1 - 1
            ' Str puts a leading space before non-negative numbers, so Trim turns " 0" into "0" to
            ' form the key "Table0".
            If InputGetFormField(nTables, "Table" & Trim(Str(I))) = tableName Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Exercises the SQLite layer end to end. It connects with an empty server and port, recreates
    ''' table T1 in Demo_Test.Sld and inserts two rows that differ only in their date. It then shows
    ''' each field of every row in message boxes before closing the set and the connection, and
    ''' returns True whatever happens, since errors are skipped.
    ''' </summary>
    Public Function TestDatabase()
        Dim Dtime As Date
        On Error Resume Next

        lsServer = ""
        lsPort = ""
        Call SQLitening.slsConnect(lsServer, Val(lsPort), "", "")

        Call SQLitening.slsOpen("Demo_Test.Sld", "C")
        Call SQLitening.slsExe("Drop Table If Exists T1", "")
        Call SQLitening.slsExe("Create Table If Not Exists T1 (id INTEGER PRIMARY KEY,date NUMERIC,F1 BLOB, F2 REAL, F3 INTEGER, F4)", "")
        ' The main key is set before the inserts, matching the rest of this module, where a key is
        ' set before slsBuildBindDat builds or slsFNX decodes a bound value.
        Call SQLitening.slSetProcessMods(GetMainKey())
        Dtime = #5/1/2008 8:30:52 AM#
        Call SQLitening.slsExe(SQLitening.slsBuildInsertOrUpdate("T1", "'" & Format(Now, "yyyy-MM-dd HH:mm") & "','" & SQLitening.slsBuildBindDat("Demo", "BN") & "','2.5','3'", "date,F1,F2,F3", ""), "")
        Call SQLitening.slsExe(SQLitening.slsBuildInsertOrUpdate("T1", "'" & Format(Dtime, "yyyy-MM-dd HH:mm") & "','" & SQLitening.slsBuildBindDat("Demo", "BN") & "','2.5','3'", "date,F1,F2,F3", ""), "")
        Call SQLitening.slsSel("SELECT * FROM T1", 0, "C")

        While slsGetRow(0)

            Call MsgBox(SQLitening.slsFNX("id", "", 0))
            Call MsgBox(SQLitening.slsFNX("date", "", 0))
            ' F1 is read with "D", the modifier this module uses to decode values written through
            ' slsBuildBindDat with "BN".
            Call MsgBox(SQLitening.slsFNX("F1", "D", 0))
            ' slF reads by column position: id is 1, date 2 and F1 3, so 4 is F2 and 5 is F3.
            Call MsgBox(SQLitening.slF(4, 0)) 'F2
            Call MsgBox(SQLitening.slF(5, 0)) 'F3

        End While


        Call InputCloseSelect()


        Call SQLitening.slClose()


        Return True

    End Function


    ''' <summary>
    ''' Performs no work and always reports success.
    ''' </summary>
    Public Function CreateDatabase2()
        On Error Resume Next

        Return True

    End Function
    Public Function CurrentTable()
        Return gTableName

    End Function
    ''' <summary>
    ''' Starts a new row: sets the target table and empties the name and value lists that InputAdd
    ''' fills. gUpdateFieldValue is not cleared here, but InputAdd restarts it when the name list is
    ''' empty, so InputClear must come before the first InputAdd of each row.
    ''' </summary>
    Public Sub InputClear(ByVal tableName)
        On Error Resume Next
        gTableName = Trim(tableName)
        gFieldValue = ""
        gFieldName = ""
    End Sub
    ''' <summary>
    ''' Builds the user name field with a key derived from the password by PadPassword. Encrypt
    ''' level 3 makes InputAdd skip its own key selection, so the key set here is still in effect
    ''' when the value is built. gTempPassKey holds the same key only during this call, which is
    ''' when WEBEncryptData level 3 can use it.
    ''' </summary>
    Public Sub InputAddPassword(ByVal strPassword As String, ByVal strUserName As String, ByVal fieldName As String)
        On Error Resume Next

        gTempPassKey = PadPassword(strPassword)
        Call SQLitening.slSetProcessMods(PadPassword(strPassword))

        Call InputAdd(strUserName, fieldName, 3, False)

        gTempPassKey = ""

    End Sub
    ''' <summary>
    ''' In web mode the result is the value's first character followed by the hex form of the whole
    ''' value, so "ab" becomes "a" plus ToHex("ab"); DecodeHexIfWebMode drops that first character
    ''' before decoding.
    ''' </summary>
    Public Function ToHexIfWebMode(ByVal fieldValue As String) As String

        If gWebMode = 1 Then
            Return fieldValue.Substring(0, 1) & ToHex(fieldValue)
        Else
            Return fieldValue
        End If
    End Function
    ''' <summary>
    ''' Level 2 selects the main key, level 1 the second key, and any other positive level decodes
    ''' with whichever key was last set. "U" is added to "D" when the data was compressed, and zero
    ''' or negative levels return the data unchanged.
    ''' </summary>
    Public Function InputDecrypt(rsData As String, Encrypt As Integer, Optional ByVal Compress As Boolean = False)
        Dim Cmd As String
        Cmd = ""
        If Compress = True Then Cmd = "U"
        If Encrypt > 0 Then
            If Encrypt = 2 Then
                Call SQLitening.slSetProcessMods(GetMainKey())
            ElseIf Encrypt = 1 Then
                Call SQLitening.slSetProcessMods(g2ndKey)
            End If
            Return SQLitening.slsConvertDat(rsData, "D" & Cmd)
        Else
            Return rsData
        End If

    End Function
    ''' <summary>
    ''' Counterpart of InputDecrypt, using "BN" plus "C" for compression. The value is trimmed only
    ''' when it is encoded, and the default level 2 uses the main key.
    ''' </summary>
    Public Function InputEncrypt(fieldValue As String, Optional Encrypt As Integer = 2, Optional ByVal Compress As Boolean = False)
        On Error Resume Next
        Dim Cmd As String
        Cmd = ""
        If Compress = True Then Cmd = "C"
        If Encrypt > 0 Then
            If Encrypt = 2 Then
                Call SQLitening.slSetProcessMods(GetMainKey())
            ElseIf Encrypt = 1 Then
                Call SQLitening.slSetProcessMods(g2ndKey)
            End If
            fieldValue = Trim(fieldValue)
            fieldValue = SQLitening.slsBuildBindDat(fieldValue, "BN" & Cmd)

        End If

        Return fieldValue
    End Function
    Public Function DecodeHexIfWebMode(ByVal fieldValue As String)
        If gWebMode = 1 Then
            Return DecodeHex(fieldValue.Substring(1))
        Else
            Return fieldValue

        End If
    End Function
    ''' <summary>
    ''' Raw Deflate with no header. The DeflateStream is closed before ToArray so its last
    ''' compressed block reaches the memory stream, whose bytes can still be read after closing.
    ''' </summary>
    Function Compress(ByVal data As Byte(), ByVal nCompress As Boolean) As Byte()
        If nCompress Then
            Dim output As New MemoryStream()
            Dim zip As New System.IO.Compression.DeflateStream(output, IO.Compression.CompressionMode.Compress)

            zip.Write(data, 0, data.Length)
            zip.Flush()
            zip.Close()

            Return output.ToArray()
        Else
            Return data
        End If
    End Function
    ''' <summary>
    ''' Inflates in 256-byte reads, keeping each chunk in a list and totalling their sizes, then
    ''' copies the chunks in order into one array of exactly that size. For example, reads of 256,
    ''' 256 and 88 bytes give three chunks and a 600-byte result.
    ''' </summary>
    Public Function Decompress(ByVal data As Byte(), ByVal nCompress As Boolean) As Byte()
        If nCompress Then
            Dim blockSize As Integer = 256

            ' Temporary buffer to hold each section of uncompressed data.
            Dim tempBytes As Byte() = New Byte(blockSize - 1) {}

            ' We copy the temporary buffer to this list for easy copying
            ' to the output array.
            Dim stagingList As New List(Of Byte())()

            ' Keep reading blocks till we run out of bytes
            Dim bytesRead As Integer = 0
            Dim totalBytes As Integer = 0

            Dim input As New MemoryStream(data)
            Dim zip As New System.IO.Compression.DeflateStream(input, IO.Compression.CompressionMode.Decompress)

            bytesRead = zip.Read(tempBytes, 0, blockSize)
            While bytesRead > 0
                ' If we got a full set of bytes, add the array to the staging list as is.
                If (bytesRead = blockSize) Then
                    stagingList.Add(tempBytes)
                    ' A full buffer goes into the list as is, so a fresh buffer is needed; reusing
                    ' it would let the next read overwrite the stored chunk.
                    tempBytes = New Byte(blockSize - 1) {}
                Else
                    ' If we got a partial set of bytes, copy a temp array to add
                    ' to the staging list.
                    Dim tmpArray As Byte() = New Byte(bytesRead - 1) {}
                    ' A short read is copied into a right-sized array so only the bytes actually
                    ' read are kept; Read may return fewer bytes than asked before the end, and
                    ' this branch covers that too.
                    Array.Copy(tempBytes, 0, tmpArray, 0, bytesRead)
                    stagingList.Add(tmpArray)
                End If

                totalBytes += bytesRead
                bytesRead = zip.Read(tempBytes, 0, blockSize)
            End While

            ' Create output array with known size.
            Dim outputBytes As Byte() = New Byte(totalBytes - 1) {}

            ' Copy from staging list to output array.
            bytesRead = 0
            For Each bytes As Byte() In stagingList
                Buffer.BlockCopy(bytes, 0, outputBytes, bytesRead, bytes.Length)
                bytesRead += bytes.Length
            Next

            Return outputBytes
        Else
            Return data
        End If
    End Function
    ''' <summary>
    ''' Level 3 uses the temporary password key, 2 the main key and 1 the second key; any other
    ''' level returns the message unchanged with no prefix. The key text is hashed with MD5 into 16
    ''' bytes that serve as the TripleDES key, in ECB mode with PKCS7 padding. The UTF-8 message
    ''' bytes are deflated first when nCompress is set.
    ''' </summary>
    Public Function WEBEncryptData(ByVal Message As String, ByVal Encrypt As Integer, ByVal nCompress As Boolean) As String
        Dim Key As String
        Key = ""

        If Encrypt = 3 Then
            Key = gTempPassKey
        ElseIf Encrypt = 2 Then
            Key = GetMainKey()
        ElseIf Encrypt = 1 Then
            Key = g2ndKey
        Else
            Return Message

        End If


        Dim results As Byte()

        Dim utf8 As New System.Text.UTF8Encoding()

        Dim hashProvider As New System.Security.Cryptography.MD5CryptoServiceProvider()

        Dim tdesKey As Byte() = hashProvider.ComputeHash(utf8.GetBytes(Key))

        Dim tdesAlgorithm As New System.Security.Cryptography.TripleDESCryptoServiceProvider()

        tdesAlgorithm.Key = tdesKey

        tdesAlgorithm.Mode = System.Security.Cryptography.CipherMode.ECB

        tdesAlgorithm.Padding = System.Security.Cryptography.PaddingMode.PKCS7

        Dim dataToEncrypt As Byte() = Compress(utf8.GetBytes(Message), nCompress)

        Try

            Dim encryptor As System.Security.Cryptography.ICryptoTransform = tdesAlgorithm.CreateEncryptor()
            results = encryptor.TransformFinalBlock(dataToEncrypt, 0, dataToEncrypt.Length)

        Finally

            ' Clear the buffers
            Call tdesAlgorithm.Clear()
            Call hashProvider.Clear()
        End Try
        ' The output is the message's first character followed by the Base64 ciphertext, and
        ' PadRight(1) supplies a space for an empty message. So "Hello" yields "H" plus Base64,
        ' and "" yields " " plus Base64.
        Return Message.PadRight(1).Substring(0, 1) & Convert.ToBase64String(results)
    End Function
    ''' <summary>
    ''' Reverses WEBEncryptData, so Encrypt and nCompress must match the values used when
    ''' encrypting, with the same key text. Errors from Base64 decoding, decryption or inflating are
    ''' not caught here; the Finally block only clears the providers.
    ''' </summary>
    Public Function WEBDecryptString(ByVal Message As String, ByVal Encrypt As Integer, ByVal nCompress As Boolean) As String
        Dim Key As String
        Key = ""

        If Encrypt = 3 Then 'Temp Password was used
            Key = gTempPassKey
        ElseIf Encrypt = 2 Then
            Key = GetMainKey()
        ElseIf Encrypt = 1 Then
            Key = g2ndKey
        Else
            Return Message

        End If

        ' Drops the one-character prefix that WEBEncryptData puts before the Base64 text.
        Message = Message.Substring(1)

        Dim results As Byte()

        Dim utf8 As New System.Text.UTF8Encoding()

        Dim hashProvider As New System.Security.Cryptography.MD5CryptoServiceProvider()

        Dim tdesKey As Byte() = hashProvider.ComputeHash(utf8.GetBytes(Key))

        Dim tdesAlgorithm As New System.Security.Cryptography.TripleDESCryptoServiceProvider()

        tdesAlgorithm.Key = tdesKey

        tdesAlgorithm.Mode = System.Security.Cryptography.CipherMode.ECB

        tdesAlgorithm.Padding = System.Security.Cryptography.PaddingMode.PKCS7


        Dim dataToDecrypt As Byte() = Convert.FromBase64String(Message)

        Try

            Dim decryptor As System.Security.Cryptography.ICryptoTransform = tdesAlgorithm.CreateDecryptor()
            ' Decryption happens before inflating, the reverse of the order in WEBEncryptData.
            results = Decompress(decryptor.TransformFinalBlock(dataToDecrypt, 0, dataToDecrypt.Length), nCompress)

        Finally

            ' Clear the buffers
            Call tdesAlgorithm.Clear()
            Call hashProvider.Clear()

        End Try

        Return utf8.GetString(results)
    End Function

    ''' <summary>
    ''' Appends one field to the row started by InputClear, keeping three comma lists in step:
    ''' column names, quoted values for an insert, and name='value' pairs for an update. Plain
    ''' values have every single quote replaced by "||", which InputGet turns back into a quote.
    ''' Encoded values are replaced only when they begin with a quote, and a blank value is stored
    ''' as an empty string without encoding.
    ''' </summary>
    Public Sub InputAdd(ByVal fieldValue As String, ByVal fieldName As String, Optional Encrypt As Integer = 0, Optional ByVal Compress As Boolean = False)
        On Error Resume Next
        Dim Cmd As String = ""
        If Compress = True Then Cmd = "C"

        If Encrypt > 0 Or Compress = True Then
            If Encrypt = 2 Then
                ' Levels 2 and 1 pick a key; level 3, or compression at level 0, keeps whichever
                ' key was set last, which is how InputAddPassword supplies its own key.
                Call SQLitening.slSetProcessMods(GetMainKey())

            ElseIf Encrypt = 1 Then

                Call SQLitening.slSetProcessMods(g2ndKey)
            End If


            If Len(Trim(fieldValue)) = 0 Then
                fieldValue = ""
            Else
                If Mid(fieldValue, 1, 1) = "'" Then
                    fieldValue = Replace(fieldValue, "'", "||")
                End If
                fieldValue = SQLitening.slsBuildBindDat(Trim(fieldValue), "BN" & Cmd)
            End If

        Else
            fieldValue = Replace(fieldValue, "'", "||")

        End If
        ' An empty name list marks the first field, so all three lists start fresh. Adding "Bob"
        ' as name and then "3" as age gives names "name,age", values "'Bob','3'" and pairs
        ' "name='Bob',age='3'".
        If Len(gFieldName) = 0 Then
            gFieldName = Trim(fieldName)
            gFieldValue = "'" & fieldValue & "'"
            gUpdateFieldValue = fieldName & "='" & fieldValue & "'"
        Else
            gFieldName = gFieldName & "," & Trim(fieldName)
            gFieldValue = gFieldValue & ",'" & fieldValue & "'"
            gUpdateFieldValue = gUpdateFieldValue & "," & fieldName & "='" & fieldValue & "'"
        End If
    End Sub
    ''' <summary>
    ''' Closes set 0 before and after so the query can use it, then reads column 1 of
    ''' last_insert_rowid(), the id of the last row inserted on this connection. With no row, the
    ''' text stays empty and Val turns it into "0".
    ''' </summary>
    Public Function GetLastID() As String
        Dim tString As String
        On Error Resume Next
        InputCloseSelect()
        tString = ""
        Call SQLitening.slsSel("SELECT last_insert_rowid()", 0, "C")

        If slsGetRow(0) Then
            tString = SQLitening.slF(1, 0)

        End If
        InputCloseSelect()
        Return Val(tString)
    End Function

    ''' <summary>
    ''' Finishes the script that InputUpdate and InputUpdateT queue while gBulkEnter is True. COMMIT
    ''' closes the transaction opened by the first queued statement, the script runs as one ExeQuery
    ''' call, and the queue is emptied for the next batch; an empty queue does nothing.
    ''' </summary>
    Public Sub RunBulkQuery(Optional ByVal Database As Integer = 0)

        If Len(gBulkQuery) > 0 Then
            gBulkQuery = gBulkQuery + "COMMIT;" & vbNewLine
            Call ExeQuery(gBulkQuery, Database)
            gBulkQuery = ""
        End If
    End Sub

    ''' <summary>
    ''' Writes the row built by InputClear and InputAdd. A positive ID without ForceInsert updates
    ''' that row using the name='value' pairs and returns ID. Otherwise, a statement from
    ''' slsBuildInsertOrUpdate is run with the name and value lists, and the new row id is returned.
    ''' With gBulkEnter set, the statement is only queued for RunBulkQuery and 1 is returned in
    ''' place of an id.
    ''' </summary>
    Public Function InputUpdate(Optional ByVal ID As Long = 0, Optional ByVal ForceInsert As Boolean = False, Optional ByVal Database As Integer = 0) As Long
        Dim FieldID As String
        On Error Resume Next
        ' Str(7) is " 7", so Trim gives "id=7".
        FieldID = "id=" & Trim(Str(ID)) & ""


        If ID > 0 And ForceInsert = False Then
            If gBulkEnter = True Then
                ' The first queued statement opens the transaction that RunBulkQuery later
                ' commits.
                If Len(gBulkQuery) = 0 Then gBulkQuery = gBulkQuery + "BEGIN TRANSACTION;" & vbNewLine
                gBulkQuery = gBulkQuery & "UPDATE " & gTableName & " SET " & gUpdateFieldValue & " WHERE " & FieldID & ";" & vbNewLine
                Return 1
            End If

            Call ExeQuery("UPDATE " & gTableName & " SET " & gUpdateFieldValue & " WHERE " & FieldID, Database)
            Return ID
        Else
            If ForceInsert = True Then
                ' ForceInsert adds the given ID as the id field, so the insert creates the row
                ' under that id.
                Call InputAdd(Trim(Str(ID)), "id", 0)
            End If
            If gBulkEnter = True Then
                If Len(gBulkQuery) = 0 Then gBulkQuery = gBulkQuery + "BEGIN TRANSACTION;" & vbNewLine
                gBulkQuery = gBulkQuery & SQLitening.slsBuildInsertOrUpdate(gTableName, gFieldValue, gFieldName, "") & ";" & vbNewLine
                Return 1
            End If

            Call ExeQuery(SQLitening.slsBuildInsertOrUpdate(gTableName, gFieldValue, gFieldName, ""), Database)

            Return GetLastID()
        End If

    End Function
    ''' <summary>
    ''' Same flow as InputUpdate, but direct statements go through ExeQueryT with NoSyncFile. Queued
    ''' statements share gBulkQuery with InputUpdate and are run by RunBulkQuery through ExeQuery,
    ''' which is not given NoSyncFile.
    ''' </summary>
    Public Function InputUpdateT(Optional ByVal ID As Long = 0, Optional ByVal ForceInsert As Boolean = False, Optional ByVal Database As Integer = 0, Optional ByVal NoSyncFile As Boolean = False) As Long
        Dim FieldID As String
        On Error Resume Next
        FieldID = "id=" & Trim(Str(ID)) & ""


        If ID > 0 And ForceInsert = False Then
            If gBulkEnter = True Then
                If Len(gBulkQuery) = 0 Then gBulkQuery = gBulkQuery + "BEGIN TRANSACTION;" & vbNewLine
                gBulkQuery = gBulkQuery & "UPDATE " & gTableName & " SET " & gUpdateFieldValue & " WHERE " & FieldID & ";" & vbNewLine
                Return 1
            End If

            Call ExeQueryT("UPDATE " & gTableName & " SET " & gUpdateFieldValue & " WHERE " & FieldID, Database, NoSyncFile)
            Return ID
        Else
            If ForceInsert = True Then
                Call InputAdd(Trim(Str(ID)), "id", 0)
            End If
            If gBulkEnter = True Then
                If Len(gBulkQuery) = 0 Then gBulkQuery = gBulkQuery + "BEGIN TRANSACTION;" & vbNewLine
                gBulkQuery = gBulkQuery & SQLitening.slsBuildInsertOrUpdate(gTableName, gFieldValue, gFieldName, "") & ";" & vbNewLine
                Return 1
            End If

            Call ExeQueryT(SQLitening.slsBuildInsertOrUpdate(gTableName, gFieldValue, gFieldName, ""), Database, NoSyncFile)

            Return GetLastID()
        End If

    End Function

    ''' <summary>
    ''' Selects the row with the given id into set SetNumber and fetches it, returning whether one
    ''' was found. The set stays open on that row so InputGet can read its fields, and the caller
    ''' closes it with InputCloseSelect using the same set number.
    ''' </summary>
    Public Function InputSelectIDT(ByVal TableName As String, ByVal ID As Long, Optional ByVal SetNumber As Integer = 0, Optional ByVal Database As Integer = 0)
        On Error Resume Next
        Call SelQueryT("Select * FROM " & TableName & " WHERE id='" & Trim(Str(ID)) & "'", SetNumber, Database)

        If slsGetRow(SetNumber) = True Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Same as InputSelectIDT but through SelQuery; with no ID given, the row with id 1 is
    ''' selected.
    ''' </summary>
    Public Function InputSelectID(ByVal TableName As String, Optional ByVal ID As Long = 1, Optional ByVal SetNumber As Integer = 0, Optional ByVal Database As Integer = 0)
        On Error Resume Next
        Call SelQuery("Select * FROM " & TableName & " WHERE id='" & Trim(Str(ID)) & "'", SetNumber, Database, True)

        If slsGetRow(SetNumber) = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Errors from closing are ignored, so closing a set that is not open does not disturb the
    ''' caller.
    ''' </summary>
    Public Sub InputCloseSelect(Optional ByVal SetNumber As Integer = 0)
        On Error Resume Next
        Call SQLitening.slCloseSet(SetNumber)
    End Sub
    ''' <summary>
    ''' Reads a field of the current row in set SetNumber. Level 2 selects the main key, level 1 the
    ''' second key, and other levels decode with the key set last. Quote restoring mirrors InputAdd:
    ''' a decoded value changes only when it begins with "||", while a plain value has every "||"
    ''' turned back into a quote, so "O||Brien" reads as "O'Brien". Nothing becomes an empty string.
    ''' </summary>
    Public Function InputGet(fieldName As String, Optional Encrypted As Integer = 0, Optional ByVal Compress As Boolean = False, Optional ByVal SetNumber As Integer = 0) As String
        On Error Resume Next
        Dim ReturnStr As String
        Dim Cmd As String

        Cmd = ""
        If Compress = True Then Cmd = "U"
        If Encrypted > 0 Then
            If Encrypted = 2 Then
                Call SQLitening.slSetProcessMods(GetMainKey())
            ElseIf Encrypted = 1 Then
                Call SQLitening.slSetProcessMods(g2ndKey)
            End If

            ReturnStr = slsFNX(fieldName, "D" & Cmd, SetNumber, Encrypted)
            If Mid(ReturnStr, 1, 2) = "||" Then ReturnStr = Replace(ReturnStr, "||", "'")

        Else
            ReturnStr = slsFN(fieldName, SetNumber)
            ReturnStr = Replace(ReturnStr, "||", "'")
        End If
        If IsNothing(ReturnStr) Then ReturnStr = ""
        Return ReturnStr


    End Function
    ''' <summary>
    ''' Variant of InputGet with a required level; it decodes with the "DI" modifier and passes 0
    ''' rather than the level as the last argument of slsFNX.
    ''' </summary>
    Public Function InputGetI(fieldName As String, Encrypted As Integer, Optional ByVal Compress As Boolean = False, Optional ByVal SetNumber As Integer = 0) As String
        On Error Resume Next
        Dim ReturnStr As String
        Dim Cmd As String
        Cmd = ""
        If Compress = True Then Cmd = "U"
        If Encrypted > 0 Then
            If Encrypted = 2 Then
                Call SQLitening.slSetProcessMods(GetMainKey())
            ElseIf Encrypted = 1 Then
                Call SQLitening.slSetProcessMods(g2ndKey)
            End If

            ReturnStr = slsFNX(fieldName, "DI" & Cmd, SetNumber, 0)
            If Mid(ReturnStr, 1, 2) = "||" Then ReturnStr = Replace(ReturnStr, "||", "'")

        Else
            ReturnStr = slsFN(fieldName, SetNumber)
            ReturnStr = Replace(ReturnStr, "||", "'")
        End If
        If IsNothing(ReturnStr) Then ReturnStr = ""
        Return ReturnStr

    End Function

    Public Function DateString(ByVal nDate As DateTime) As String
        On Error Resume Next

        ' The pattern has fixed separators and goes from year down to day, so the text sorts in
        ' date order whatever the culture.
        Return Format(nDate, "yyyy-MM-dd")

    End Function
    ''' <summary>
    ''' Same pattern as DateTimeNow, with seconds and a 24-hour clock, so both return the same text
    ''' for the same moment.
    ''' </summary>
    Public Function DateNow() As String
        On Error Resume Next

        Return Format(Now, "yyyy-MM-dd HH:mm:ss")

    End Function
    Public Function DateTimeNow() As String
        On Error Resume Next

        Return Format(Now, "yyyy-MM-dd HH:mm:ss")

    End Function
    ''' <summary>
    ''' Parses with DateTime.Parse under the current culture and joins the culture's short date and
    ''' short time patterns. Empty input returns an empty string at once. Text that fails to parse
    ''' jumps to Bye, which also returns an empty string; Bye is reached only through an error,
    ''' because the line before it returns.
    ''' </summary>
    Public Function DateTimeConvert(ByVal tDate As String) As String
        Dim DateA As DateTime
        On Error GoTo Bye

        If Len(tDate) = 0 Then Return ""
        DateA = DateTime.Parse(tDate)

        Return Format(DateA, "d") & " " & Format(DateA, "t")

Bye:
        Return ""
    End Function
    ''' <summary>
    ''' Like DateTimeConvert but removes spaces from the time part only, so a short time of "2:30
    ''' PM" becomes "2:30PM".
    ''' </summary>
    Public Function DateTimeConvertB(ByVal tDate As String) As String
        Dim DateA As DateTime
        On Error GoTo Bye

        If Len(tDate) = 0 Then Return ""
        DateA = DateTime.Parse(tDate)

        Return Format(DateA, "d") & " " & Replace(Format(DateA, "t"), " ","")

Bye:
        Return ""
    End Function
    ''' <summary>
    ''' Time part only, with spaces removed as in DateTimeConvertB.
    ''' </summary>
    Public Function TimeConvertB(ByVal tDate As String) As String
        Dim DateA As DateTime
        On Error GoTo Bye

        If Len(tDate) = 0 Then Return ""
        DateA = DateTime.Parse(tDate)


        Return Replace(Format(DateA, "t"), " ","")

Bye:
        Return ""
    End Function
    ''' <summary>
    ''' Short date only, with the same empty and unparseable handling as DateTimeConvert.
    ''' </summary>
    Public Function DateConvert(ByVal tDate As String) As String
        Dim DateA As DateTime
        On Error GoTo Bye

        If Len(tDate) = 0 Then Return ""
        DateA = DateTime.Parse(tDate)

        Return Format(DateA, "d")

Bye:
        Return ""
    End Function
    ''' <summary>
    ''' Returns Nothing, which for a Date is its default value, both for empty text and for text
    ''' that fails to parse, so callers cannot tell those cases apart.
    ''' </summary>
    Public Function ReturnDate(ByVal tDate As String) As Date
        Dim DateA As DateTime
        On Error GoTo Bye

        If Len(tDate) = 0 Then Return Nothing
        DateA = DateTime.Parse(tDate)

        Return DateA

Bye:
        Return Nothing
    End Function
    ''' <summary>
    ''' Identical to ReturnDate; both keep the time of day.
    ''' </summary>
    Public Function ReturnDateTime(ByVal tDate As String) As Date
        Dim DateA As DateTime
        On Error GoTo Bye

        If Len(tDate) = 0 Then Return Nothing
        DateA = DateTime.Parse(tDate)

        Return DateA

Bye:
        Return Nothing
    End Function
    ''' <summary>
    ''' Short time only under the current culture; empty or unparseable input gives an empty string.
    ''' </summary>
    Public Function TimeConvert(ByVal tDate As String) As String
        Dim DateA As DateTime
        On Error GoTo Bye
        If Len(tDate) = 0 Then Return ""

        DateA = DateTime.Parse(tDate)

        Return Format(DateA, "t")

Bye:
        Return ""
    End Function


End Module
