' Saves a custom form's definition and keeps its data table in step with it. SaveToDatabase checks
' the name, writes settings into the form's glb keys, then creates or changes the table named by
' the form's ID code. It then writes the form's row in tform and refreshes the form's cache.
' Dropping fields rebuilds the table inside a transaction and puts the old table back if the row
' count changes. UpdateVersionDate raises the version with no database write, and GetResourceField
' reads one column of a stored type-2 form.
Imports System.Data.SqlClient
Imports System.Math
Imports Ionic.Zip
Imports Microsoft.Win32

Partial Module mdlGlobal

    ''' <summary>
    ''' When nonzero, SaveToDatabase skips copying the dialog's checkboxes, clearing EncFrom keys
    ''' and calling ExportFormToWeb.
    ''' </summary>
    Public gDownloadSave As Long
    ''' <summary>
    ''' SaveToDatabase sets this to True just before each successful return.
    ''' </summary>
    Public gSearchComboInit As Boolean

    ''' <summary>
    ''' Saves in a fixed order: validate the name, stamp the glb keys, change the table, then write
    ''' the tform row, so tform records only what passed the checks. Type 3 goes to SaveFormToFile
    ''' before any check. Returns False with a message on a bad or duplicate name or a failed field
    ''' delete.
    ''' </summary>
    Public Function SaveToDatabase(ByVal cf As CustomForm, Optional ByVal IgnoreFormName As Boolean = False)
        ' A runtime error makes execution go on to the next statement, so a failed query does not
        ' stop the save; the result comes only from the explicit Return lines.
        On Error Resume Next


        ShowWaitMessage("Processing please wait...", True, "")

        ' Called before any key or table is changed.
        Backup(False)

        Dim FTypeQty, i As Double
        Dim tempRowID As Long
        Dim IDCode, FormName As String
        Dim saveString As String = ""
        Dim FieldCount As Long
        Dim FormType As Long

        Dim FTypeQtyIn As String = ""
        Dim FTypeQtyOut As String = ""
        Dim FTypeDebit As String = ""
        Dim FTypeCredit As String = ""
        Dim FTypeResource As String = ""
        Dim FTypeInvoiceNo As String = ""


        FormType = cf.FormType


        ' A new form gets a fresh ID before glbIDCode is read, so it is not mistaken for the form
        ' it was copied from.
        If frmCustomForm.chkNew.Checked Then
            cf.UpdateFieldKey(-1, "glbIDCode", GenerateFormID(), False)
        End If

        ' Type 3 forms never reach the database path or the name checks below.
        If (FormType = 3) Then
            ShowWaitMessage("", False, "")
            Return SaveFormToFile(FormType, "Resources", cf)
        End If

        ' i holds the old version and is forced to 1 for an official build when the form has a
        ' parent; it is written back as glbOVersion and the oversion column.
        i = cf.LoadFieldKey(-1, 16042, "glbOVersion", -1)

        FTypeQty = Val(cf.LoadFieldKey(-1, 23623, "glbVersion", -1))
        If Not (IsNothing(cf.Parent)) Then
            If gOfficial = 1 Then
                i = 1
            End If
        End If

        IDCode = cf.LoadFieldKey(-1, 1299, "glbIDCode", -1)

        ' Type 1 always saves under this fixed name and, when it has no ID yet, under the table
        ' name tclientdetails.
        If FormType = 1 Then
            cf.FormName = "Client Details"
        End If
        FormName = cf.FormName
        FormType = cf.FormType
        ' For type 2 and above the dialog's service name replaces cf.FormName, unless the caller
        ' passes IgnoreFormName.
        If FormType >= 2 And frmCustomForm.Visible Then
            If Not (IgnoreFormName) Then
                FormName = Trim(frmCustomForm.txtServiceName.Text)
            End If
            If Len(FormName) = 0 Then
                ShowWaitMessage("", False, "")
                MsgBox("Please enter Service Name")
                Return False
            End If

            ' Rows with this form's own ID code are left out of the count, so saving the same form
            ' again under its current name passes.
            Dim ExistingTotal As Long = GetTotal("tform WHERE formname='" + InputEncrypt(FormName, 2, False) + "' and idcode<>'" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True)
            If ExistingTotal > 0 Then
                ShowWaitMessage("", False, "")
                MsgBox("Service Name already exists. Please change the Service Name.")
                Return False
            End If

        End If

        If Len(FormName) = 0 Then
            ShowWaitMessage("", False, "")
            MsgBox("Please enter Service Name")
            Return False
        End If

        ' Checks the dialog text in upper case, so "Service" and "case note" are refused too, even
        ' when IgnoreFormName keeps the form's own name.
        If UCase(frmCustomForm.txtServiceName.Text) = "SERVICE" Or UCase(frmCustomForm.txtServiceName.Text) = "CASE NOTE" Then
            ShowWaitMessage("", False, "")
            MsgBox("Service Name already exists. Please change the Service Name.")
            Return False
        End If

        cf.UpdateFieldKey(-1, "glbType", Trim(Str(FormType)), True)
        cf.UpdateFieldKey(-1, "glbFormName", FormName, False)

        If gDownloadSave = 0 Then
            cf.UpdateFieldKey(-1, "glbFTGroup", GetBoolStr(frmCustomForm.chkGroup.Checked), False)
            cf.UpdateFieldKey(-1, "glbFTClient", GetBoolStr(frmCustomForm.chkClient.Checked), False)
            cf.UpdateFieldKey(-1, "glbFTGeneric", GetBoolStr(frmCustomForm.chkGeneric.Checked), False)
            cf.UpdateFieldKey(-1, "glbFTEmployee", GetBoolStr(frmCustomForm.chkEmployee.Checked), False)
            cf.UpdateFieldKey(-1, "glbFTOrganization", GetBoolStr(frmCustomForm.chkOrganization.Checked), False)
            cf.UpdateFieldKey(-1, "glbFTSearch", GetBoolStr(frmCustomForm.chkSearch.Checked), False)
            cf.UpdateFieldKey(-1, "glbFTGroupClients", GetBoolStr(frmCustomForm.chkGroupClients.Checked), False)
        End If

        ' Also covers a stored code of "0". The new code is written back to glbIDCode before the
        ' table name is derived from it.
        If Len(IDCode) = 0 Or IDCode = "0" Then
            If FormType = 1 Then
                IDCode = "tclientdetails"
                frmCustomForm.CustomContainer1.CustomForm1.ClientFields = ""

            Else
                IDCode = GenerateFormID()
            End If
            cf.UpdateFieldKey(-1, "glbIDCode", IDCode, True)
        End If
        cf.IDCode = IDCode

        ' The version goes up by 0.001 on each save. Str(1.004 + 0.001) gives " 1.005", and Trim
        ' removes the leading space that Str puts before positive numbers.
        FTypeQty = FTypeQty + 0.001

        cf.UpdateFieldKey(-1, "glbVersion", Trim(Str(FTypeQty)), False)
        cf.UpdateFieldKey(-1, "glbOVersion", JStrD(i), False)

        cf.UpdateFieldKey(-1, "glbDate", DateTimeNow(), False)
        cf.UpdateFieldKey(-1, "glbFormID", ConvertCodeToNumber(IDCode), True)

        cf.UpdateFieldKey(-1, "glbOfficial", JStrL(gOfficial), True)

        cf.UpdateFieldKey(-1, "glbRead", frmCustomForm.CustomContainer1.CustomForm1.ReadPermission, False)
        cf.UpdateFieldKey(-1, "glbWrite", frmCustomForm.CustomContainer1.CustomForm1.WritePermission, False)

        cf.UpdateFieldKey(-1, "glbClientFields", frmCustomForm.CustomContainer1.CustomForm1.ClientFields, False)
        cf.UpdateFieldKey(-1, "glbDescriptionField", frmCustomForm.CustomContainer1.CustomForm1.DescriptionField, False)
        ' Stored as a share of the form width, not in pixels. For example, 300 / 1200 is saved as
        ' 0.25.
        cf.UpdateFieldKey(-1, "glbSplitterDistance", JStrD(frmCustomForm.CustomContainer1.CustomForm1.SplitContainer1.SplitterDistance / frmCustomForm.CustomContainer1.CustomForm1.Width), False)

        ' The filter value goes through InputEncrypt with the same argument 2 that is used below
        ' when idcode is written. tempRowID stays 0 when no row matches, and that value is what
        ' InputUpdate receives.
        SelQuery("SELECT * FROM tform WHERE idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True)

        If slsGetRow(0) Then
            tempRowID = InputGet("id", 0, False, 0)
        End If

        InputCloseSelect(0)
        Dim SecondQuery As String = ""
        ' The extra columns for type 2 and for client details go after the base columns, both when
        ' the table is first created and when it is rebuilt.
        If cf.FormType = 2 Then
            SecondQuery = ",case_id,session_id,dss_service,dss_outlet_activity,group_id INTEGER,client_id INTEGER,shared_id INTEGER"
        ElseIf cf.FormType = 1 Or IDCode = "tclientdetails" Then
            SecondQuery = ",slk,sad,participation_type,data_source,client_type INTEGER"
        End If

        If CheckTableExsists(IDCode, 0) = False Then 'If table does not exists then that means new form is added

            Dim Executed As Boolean = False
            Dim q As String
            ' Field columns are given no type, which SQLite accepts.
            q = "Create Table If Not Exists " & QuoteIdentifier(IDCode) & " (id INTEGER PRIMARY KEY,date NUMERIC,mod_date NUMERIC,emp_id INTEGER,outlet_id INTEGER,bool_op,bool_op_b" & SecondQuery

            FieldCount = Val(cf.LoadFieldKey(-1, 21230, "glbField_Count", -1))
            For FieldIndex As Long = 0 To FieldCount - 1
                ' Fields marked for deletion (FieldDelete = 2) never become columns in a new
                ' table.
                If Val(cf.LoadFieldKey(FieldIndex, 29405, "FieldDelete", -1)) <> 2 Then
                    q = q + ("," + QuoteIdentifier(cf.LoadFieldKey(FieldIndex, 65172, "FieldName", -1)))
                End If
            Next

            ' Marked fields are removed from the form in a second pass, after the column list is
            ' built. Reordering runs once, and only when something was removed.
            For FieldIndex As Long = 0 To FieldCount - 1
                If Val(cf.LoadFieldKey(FieldIndex, 29405, "FieldDelete", -1)) = 2 Then
                    cf.DeleteFieldFromList(cf.LoadFieldKey(FieldIndex, 65172, "FieldName", -1))
                    Executed = True
                End If
            Next
            If Executed = True Then
                cf.ReOrderFieldsAfterDelete(0)
            End If

            q += ")"

            ExeQuery(q, 0)

        Else ' if table already exists
            FieldCount = Val(cf.LoadFieldKey(-1, 21230, "glbField_Count", -1))
            Dim sEncodeType As String
            Dim sName As String
            Dim eDeleteType As Integer

            ' Clears every field's EncFrom key. This happens only when gDownloadSave is 0.
            If gDownloadSave = 0 Then
                For FieldIndex As Long = 0 To FieldCount - 1
                    sEncodeType = cf.LoadFieldKeyNull(FieldIndex, 54668, "EncFrom", -1)
                    If sEncodeType.Length > 0 Then
                        cf.DeleteFieldKey(CInt(FieldIndex), "EncFrom")
                    End If

                Next
            End If

            Dim ColumnNameStr As String = ""
            Dim DeleteColumnNameList As New List(Of String)

            ' A field with FieldDelete 0 gets a column only if the column is missing and the name
            ' is longer than 10 characters. Marked fields are only collected here and removed
            ' after the loop.
            For FieldIndex As Long = 0 To FieldCount - 1
                eDeleteType = Val(cf.LoadFieldKey(FieldIndex, 29405, "FieldDelete", -1))
                If eDeleteType = 0 Then
                    sName = cf.LoadFieldKey(FieldIndex, 65172, "FieldName", -1)
                    If ColumnNameExists(IDCode, sName) = False And Len(sName) > 10 Then
                        ExeQuery("ALTER TABLE " & QuoteIdentifier(IDCode) & " ADD " & QuoteIdentifier(sName), 0)
                    End If
                ElseIf eDeleteType = 2 Then 'delete field case
                    sName = cf.LoadFieldKey(FieldIndex, 65172, "FieldName", -1)
                    If ColumnNameExists(IDCode, sName) = True Then
                        ColumnNameStr = ColumnNameStr & "," & sName
                    End If
                    DeleteColumnNameList.Add(sName)
                End If
            Next

            ' Fields are removed after the scan, so the field indexes used in the scan stay the
            ' same while it runs.
            For DeleteIndex As Integer = 0 To DeleteColumnNameList.Count - 1
                cf.DeleteFieldFromList(DeleteColumnNameList(DeleteIndex))
                cf.ReOrderFieldsAfterDelete(0)
            Next

            ' ColumnNameStr starts with a comma, for example ",fa,fb". It holds only marked names
            ' that really exist as columns, so a rebuild happens only when a column must go.
            If Len(ColumnNameStr) > 0 Then 'field deleted case

                Dim InitialQry, TempColStr, TempColInsertStr As String

                TempColStr = ""
                TempColInsertStr = ""

                ' Column indexes run from 1 to the count returned by SQLitening.
                SelQuery("SELECT * FROM " & QuoteIdentifier(IDCode), 0, 0, True)
                Dim TotalColumn As Long = SQLitening.slGetColumnCount(0)
                Dim ColumnName As String

                Dim DefaultColumn As String = "id INTEGER PRIMARY KEY,date NUMERIC,mod_date NUMERIC,emp_id INTEGER,outlet_id INTEGER" & SecondQuery

                For ColumnIndex As Long = 1 To TotalColumn
                    ColumnName = slsGetColumnName(CInt(ColumnIndex), 0)
                    ' A column is kept if its name is not found, as a whole entry, in the comma list
                    ' of dropped names.
                    If InStr(ColumnNameStr & ",", "," & ColumnName & ",") = 0 Then
                        ' Columns whose name appears anywhere in the default text are already
                        ' declared in the new table, so only the other kept columns are added to
                        ' its definition. Every kept column is still copied.
                        If InStr(DefaultColumn, ColumnName) = 0 Then

                            TempColStr = TempColStr + ","
                            TempColStr = TempColStr + QuoteIdentifier(ColumnName)

                        End If

                        If ColumnIndex > 1 Then TempColInsertStr = TempColInsertStr + ","
                        TempColInsertStr = TempColInsertStr + QuoteIdentifier(ColumnName)
                    End If

                Next

                InputCloseSelect(0)
                ' Clears any tempTable left from an earlier rebuild, so the rename below can
                ' succeed.
                ExeQuery("Drop Table If Exists tempTable", 0)

                Dim TotalRowCount As Long = GetTotal(QuoteIdentifier(IDCode), 0, 0, True)
                InitialQry = "BEGIN TRANSACTION;"
                ' SQLite gets no DROP COLUMN here. A new table holding only the kept columns is
                ' filled, the old table is renamed to tempTable and the new one takes its name,
                ' all in one transaction.
                InitialQry = InitialQry & "CREATE TABLE t1_backup(" & DefaultColumn & TempColStr & ");"
                InitialQry = InitialQry & "INSERT INTO t1_backup(" & TempColInsertStr & ") SELECT " & TempColInsertStr & " FROM " & QuoteIdentifier(IDCode) & ";"
                InitialQry = InitialQry & "ALTER TABLE " & QuoteIdentifier(IDCode) & " RENAME TO tempTable;"
                InitialQry = InitialQry & "ALTER TABLE t1_backup RENAME TO " & QuoteIdentifier(IDCode) & " ;"
                InitialQry = InitialQry & "COMMIT;"
                ExeQuery(InitialQry, 0)

                Dim BackupTotalCount As Long = GetTotal(QuoteIdentifier(IDCode), 0, 0, True)

                ' If the row count differs after the copy, the new table is dropped, tempTable
                ' gets its old name back, and the save stops before tform is written.
                If BackupTotalCount <> TotalRowCount Then
                    ExeQuery("DROP TABLE " & QuoteIdentifier(IDCode), 0)
                    ExeQuery("ALTER TABLE tempTable RENAME TO " & QuoteIdentifier(IDCode) & " ;", 0)
                    ShowWaitMessage("", False, "")
                    MsgBox("Error Deleting Fields")
                    Return False
                Else
                    ExeQuery("DROP TABLE tempTable", 0)
                End If


                ' Frees the space left after the old table is dropped.
                ExeQuery("VACUUM", 0)

            End If

            'Add missing fields:

            Dim ListOfColumnWithoutDelete As New List(Of String)

            ' Older tables may lack system columns. Types 1 and 2 get any missing ones added with
            ' no type, and other types add none.
            If cf.FormType = 2 Then
                ListOfColumnWithoutDelete.Add("case_id")
                ListOfColumnWithoutDelete.Add("session_id")
                ListOfColumnWithoutDelete.Add("dss_service")
                ListOfColumnWithoutDelete.Add("dss_outlet_activity")

                ListOfColumnWithoutDelete.Add("group_id")
                ListOfColumnWithoutDelete.Add("client_id")
                ListOfColumnWithoutDelete.Add("shared_id")

                ListOfColumnWithoutDelete.Add("date")
                ListOfColumnWithoutDelete.Add("mod_date")
                ListOfColumnWithoutDelete.Add("emp_id")
                ListOfColumnWithoutDelete.Add("outlet_id")
                ListOfColumnWithoutDelete.Add("bool_op")
                ListOfColumnWithoutDelete.Add("bool_op_b")


            ElseIf cf.FormType = 1 Then
                ListOfColumnWithoutDelete.Add("slk")
                ListOfColumnWithoutDelete.Add("sad")
                ListOfColumnWithoutDelete.Add("data_source")
                ListOfColumnWithoutDelete.Add("participation_type")
                ListOfColumnWithoutDelete.Add("client_type")

                ListOfColumnWithoutDelete.Add("date")
                ListOfColumnWithoutDelete.Add("mod_date")
                ListOfColumnWithoutDelete.Add("emp_id")
                ListOfColumnWithoutDelete.Add("outlet_id")
                ListOfColumnWithoutDelete.Add("bool_op")
                ListOfColumnWithoutDelete.Add("bool_op_b")

            End If

            For Each MissingColumn As String In ListOfColumnWithoutDelete
                If ColumnNameExists(IDCode, MissingColumn) = False Then
                    ExeQuery("ALTER TABLE " & QuoteIdentifier(IDCode) & " ADD " & QuoteIdentifier(MissingColumn), 0)
                End If
            Next

        End If

        ' Finds the field that holds each named role. The results are stored in the tform columns
        ' below.
        FTypeQtyIn = cf.GetFTypeFieldName("Quantity In")
        FTypeQtyOut = cf.GetFTypeFieldName("Quantity Out")
        FTypeDebit = cf.GetFTypeFieldName("Debit")
        FTypeCredit = cf.GetFTypeFieldName("Credit")
        FTypeResource = cf.GetFTypeFieldName("Resource")
        FTypeInvoiceNo = cf.GetFTypeFieldName("Invoice Number")

        ' Empty properties are filled from the glb keys written above.
        If Len(cf.DescriptionField) = 0 Then
            cf.DescriptionField = cf.LoadFieldKey(-1, 37571, "glbDescriptionField", -1)
        End If
        If Len(cf.ClientFields) = 0 Then
            cf.ClientFields = cf.LoadFieldKey(-1, 13531, "glbClientFields", -1)
        End If
        If Len(cf.ReadPermission) = 0 Then
            cf.ReadPermission = cf.LoadFieldKey(-1, 24331, "glbRead", -1)
        End If
        If Len(cf.WritePermission) = 0 Then
            cf.WritePermission = cf.LoadFieldKey(-1, 24342, "glbWrite", -1)
        End If

        ' The serialized form definition goes into the data column. It is the only value added
        ' with the last argument True.
        saveString = saveString + cf.GetFormData()

        InputClear("tform")
        InputAdd(DateTimeNow(), "mod_date", 0, False)
        InputAdd(DateNow(), "date", 0, False)
        InputAdd(Trim(Str(FormType)), "type", 2, False)

        InputAdd(Trim(Str(i)), "oversion", 2, False)
        InputAdd(Trim(Str(FTypeQty)), "version", 2, False)

        InputAdd(Trim(Str(gEmployeeID)), "emp_id", 0, False)

        InputAdd(Trim(cf.ReadPermission), "read", 2, False)
        InputAdd(Trim(cf.WritePermission), "write", 2, False)
        InputAdd(Trim(cf.ClientFields), "cfields", 2, False)

        InputAdd(FTypeQtyIn, "inqty", 0, False)
        InputAdd(FTypeQtyOut, "outqty", 0, False)
        InputAdd(FTypeDebit, "debit", 0, False)
        InputAdd(FTypeCredit, "credit", 0, False)
        InputAdd(FTypeResource, "resource", 0, False)
        InputAdd(FTypeInvoiceNo, "invnumber", 0, False)

        InputAdd(JStrL(gOfficial), "official", 2, False)

        ' Every save marks the row as modified.
        InputAdd("1", "modified", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 62076, "glbFTClient", -1), "client", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 16965, "glbFTGeneric", -1), "generic", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 62513, "glbFTEmployee", -1), "employee", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 36625, "glbFTOrganization", -1), "organization", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 42581, "glbFTSearch", -1), "search", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 20000, "glbFTGroupClients", -1), "group_clients", 2, False)
        InputAdd(cf.LoadFieldKey(-1, 35655, "glbKeyboardShortcut", -1), "key", 2, False)

        InputAdd(IDCode, "idcode", 2, False)
        InputAdd(saveString, "data", 2, True)
        InputAdd(FormName, "formname", 2, False)

        ' Writes the collected values to row tempRowID of tform.
        InputUpdate(tempRowID, False, 0)

        ' Client details needs a link row for client 1. If none exists, row 1 of tclientdetails
        ' and a link to group 1 are written. In web mode the link gets its ID from
        ' GenerateLinkClientID.
        If IDCode = "tclientdetails" Then
            If GetTotal("tlink_client WHERE client_id='1'", 0, 0, True) = 0 Then
                InputClear(IDCode)
                InputAdd(DateTimeNow(), "mod_date", 0, False)
                InputUpdate(1, False, 0)
                InputClear("tlink_client")
                InputAdd(DateTimeNow(), "mod_date", 0, False)
                InputAdd("1", "client_id", 0, False)
                InputAdd("1", "group_id", 0, False)
                If gWebMode = 1 Then
                    InputUpdate(GenerateLinkClientID(), True, 0)
                Else
                    InputUpdate(0, False, 0)
                End If
            End If
        End If

        WriteLog("SAVE", "Form " + FormName, 0, 0)

        If cf.FormType = 1 Then
            GetClientFields()
        End If

        ' Only runs when the build is not official and the save is not a download save.
        If gOfficial = 0 And gDownloadSave = 0 Then
            ExportFormToWeb()
        End If

        ShowWaitMessage("", False, "")

        ' The cache is refreshed only after the tform row has been written.
        cf.SaveToCache(IDCode)
        gSearchComboInit = True
        Return True

    End Function

    ''' <summary>
    ''' Puts the name in double quotes and doubles any quote inside it, so ab"c becomes "ab""c" and
    ''' names with spaces or symbols work as SQL identifiers.
    ''' </summary>
    Private Function QuoteIdentifier(ByVal Name As String) As String
        Return """" & Replace(Name, """", """""") & """"
    End Function

    ''' <summary>
    ''' Raises the version by 0.001 and stamps the date, the same way SaveToDatabase does, but only
    ''' in the form's keys. Nothing goes to the database.
    ''' </summary>
    Public Sub UpdateVersionDate(ByVal cf As CustomForm)
        On Error Resume Next
        Dim FTypeQty As Double

        FTypeQty = Val(cf.LoadFieldKey(-1, 23623, "glbVersion", -1))
        FTypeQty = FTypeQty + 0.001
        cf.UpdateFieldKey(-1, "glbVersion", Trim(Str(FTypeQty)), False)
        cf.UpdateFieldKey(-1, "glbDate", DateTimeNow(), False)
    End Sub

    ''' <summary>
    ''' Returns the resource column of the type 2 form that has this ID code, or an empty string
    ''' when there is no such form.
    ''' </summary>
    Public Function GetResourceField(ByVal IDCode As String)
        On Error Resume Next
        Dim FormName As String

        FormName = ""
        ' Both filter values go through InputEncrypt with argument 2, the same as in
        ' SaveToDatabase's lookup by idcode.
        SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' AND idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True)
        If slsGetRow(0) Then
            FormName = InputGet("resource", 0, False, 0)
        End If

        InputCloseSelect(0)
        Return FormName
    End Function

End Module
