''' <summary>
''' Maps the comma-separated columns of a chosen file onto the fields of a selected database form,
''' then imports the file's data lines as records. Picking a form sets idcode. Opening a file runs
''' LoadForm, which reads the file into lines and builds four lists that share one index: nArray,
''' nArrayFieldName, nArrayEncrypted and cmbBox. It also builds one DataGridView1 row per header
''' column, where the user picks a target label. Import walks the data lines and writes each record
''' through InputClear/InputAdd/InputUpdate, adds link and service rows, and collects the IDs into
''' IDList for LoadRecord paging. ConvertValuesSetup, btnConvert and convertValue can first rewrite
''' source values to dropdown values; all of these depend on LoadForm having filled lines and the
''' lists.
''' </summary>
Public Class frmMatchTables
    ''' <summary>
    ''' Path of the loaded comma-separated file; btnConvert repoints it to the _converted.csv copy
    ''' it writes.
    ''' </summary>
    Public FileName = ""
    ''' <summary>
    ''' Code of the selected form, set by cmbForm_SelectedIndexChanged; it is used as the table name
    ''' in queries and selects the special handling for "tclientdetails" and "tcasenote".
    ''' </summary>
    Private idcode As String
    ''' <summary>
    ''' Position in IDList of the record shown by LoadRecord; the prev/next buttons clamp it to the
    ''' list bounds.
    ''' </summary>
    Private CurrentRecordView As Int32
    ''' <summary>
    ''' Every line of the loaded file; lines(0) is the header and data starts at index 1, which is
    ''' why loops here begin at 1.
    ''' </summary>
    Private lines As String()
    ''' <summary>
    ''' One combo column per entry in nArray, at the same index; it holds items only when LoadForm
    ''' filled it from a reference list, and ConvertValuesSetup uses those items as conversion
    ''' targets.
    ''' </summary>
    Dim cmbBox As New List(Of DataGridViewComboBoxColumn)
    ''' <summary>
    ''' Display labels of the target fields, parallel to nArray; GetIndexByFieldName searches it to
    ''' turn a chosen label into a list index.
    ''' </summary>
    Dim nArrayFieldName As New List(Of String)
    Dim nArray As New List(Of String)
    ''' <summary>
    ''' Encryption mode per field, parallel to nArray, passed to InputAdd and InputGet for that
    ''' field.
    ''' </summary>
    Dim nArrayEncrypted As New List(Of Int32)
    ''' <summary>
    ''' Number of data lines Import has processed in the current run, skipped lines included.
    ''' </summary>
    Dim count_imported As Int32
    ''' <summary>
    ''' IDs of records written by Import, in order; btnOpen clears it and LoadRecord pages through
    ''' it.
    ''' </summary>
    Private IDList As New List(Of Long)


    ''' <summary>
    ''' Rebuilds the field lists and both grids for the current idcode and FileName, so idcode must
    ''' already be set. Fixed leading fields (id, date and, except for client details, client_id)
    ''' come first, followed by the form's own fields. Every entry is added to all four parallel
    ''' lists at once, so index j means the same field in each list.
    ''' </summary>
    Public Sub LoadForm()
        count_imported = 0
        Dim i As Int32
        Dim cform As New CustomForm
        Dim sbFieldType As String
        Dim sbFieldName As String
        Dim sbEncrypted As Int32
        cmbBox.Clear()
        nArrayFieldName.Clear()
        nArray.Clear()
        nArrayEncrypted.Clear()
        Dim FormField As New DataGridViewComboBoxColumn
        ' Values are separated at every comma with no quote handling; Import splits data lines the
        ' same way, so position i in a data line lines up with grid row i.
        lines = System.IO.File.ReadAllLines(FileName)
        Dim header As String() = lines(0).Split(",")
        Dim Count As Int32
        Count = 0
        ' Count ends up equal to the number of header columns; a header "a,b,c" gives Count 3.
        For i = 0 To header.GetUpperBound(0)
            Count = Count + 1
        Next
        ' Case notes use a fixed field set; any other form reads its field definitions from the
        ' tform row whose idcode matches.
        If idcode <> "tcasenote" Then

            cform.InitTempForm()
            FormField.Items.Clear()

            ' The idcode is encrypted with mode 2 before the comparison, the same mode InputGet
            ' uses to read tform columns.
            SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt(idcode, 2, False) & "'", 0, 0, True)
            Do While slsGetRow(0)
                InputGet("formname", 2, False, 0)
                cform.LoadData(InputGet("data", 2, True, 0))
                ' Number of field definitions in the loaded form; the fields are read by index 0
                ' to NFields-1 below.
                Dim NFields As Int32 = cform.LoadFieldKey(-1, 21230, "glbField_Count", -1)
                ' Fields are added only when the glbShowGrid key is not "1"; otherwise this tform
                ' row contributes nothing.
                If cform.LoadFieldKey(-1, 33439, "glbShowGrid", -1) <> "1" Then
                    ' Client details get two fixed leading fields and other forms get three. Each
                    ' one also gets a placeholder combo, so cmbBox stays aligned with nArray for
                    ' the form fields that follow.
                    If idcode = "tclientdetails" Then
                        nArrayEncrypted.Add(0)
                        nArrayEncrypted.Add(0)

                        FormField.Items.Add("ID")
                        FormField.Items.Add("Date Created")
                        nArray.Add("id")
                        nArray.Add("date")
                        nArrayFieldName.Add("id")
                        nArrayFieldName.Add("date")
                        For m As Int32 = 0 To 1
                            Dim newcmb1 As New DataGridViewComboBoxColumn
                            cmbBox.Add(newcmb1)
                        Next
                    Else
                        nArrayEncrypted.Add(0)
                        nArrayEncrypted.Add(0)
                        nArrayEncrypted.Add(0)

                        FormField.Items.Add("ID")
                        FormField.Items.Add("Date Created")
                        FormField.Items.Add("Client ID")
                        nArray.Add("id")
                        nArray.Add("date")
                        nArray.Add("client_id")
                        nArrayFieldName.Add("id")
                        nArrayFieldName.Add("date")
                        nArrayFieldName.Add("client_id")
                        For m As Int32 = 0 To 2
                            Dim newcmb1 As New DataGridViewComboBoxColumn
                            cmbBox.Add(newcmb1)
                        Next
                    End If
                    ' For each form field, the label, column name, encryption mode and a new combo
                    ' column are appended at the same index, and the label is also offered in the
                    ' mapping dropdown.
                    For j As Int32 = 0 To NFields - 1
                        Dim newcmb As New DataGridViewComboBoxColumn
                        cmbBox.Add(newcmb)
                        sbFieldType = cform.LoadFieldKey(j, 4725, "FieldType", -1)
                        sbFieldName = cform.LoadFieldKey(j, 23645, "LabelName", -1)
                        nArrayFieldName.Add(sbFieldName)
                        FormField.Items.Add(sbFieldName)
                        nArray.Add(cform.LoadFieldKey(j, 65172, "FieldName", -1))
                        sbEncrypted = cform.IsEncrypted(j)
                        nArrayEncrypted.Add(sbEncrypted)
                        Dim DSSID As String = cform.LoadFieldKey(j, 11238, "DSS_RefFieldName", -1)
                        ' When the field refers to a reference list (any value other than "0"),
                        ' the combo just added is filled from it. This makes the field eligible
                        ' for value conversion in ConvertValuesSetup.
                        If DSSID <> "0" Then
                            DSSDropDownCombo(cmbBox(cmbBox.Count - 1), DSSID, cform.LoadFieldKey(j, 50951, "DSS_RefFieldType", -1), 2)
                        End If
                    Next
                End If
            Loop
        Else
            ' Case notes have five fixed fields; the title and note are stored scrambled while id,
            ' date and client_id are stored as they are.
            FormField.Items.Add("ID")
            FormField.Items.Add("Date Created")
            FormField.Items.Add("Client ID")
            FormField.Items.Add("Case Note Title")
            FormField.Items.Add("Case Note")
            nArray.Add("id")
            nArray.Add("date")
            nArray.Add("client_id")
            nArray.Add("title")
            nArray.Add("note")
            nArrayFieldName.Add("id")
            nArrayFieldName.Add("date")
            nArrayFieldName.Add("client_id")
            nArrayFieldName.Add("title")
            nArrayFieldName.Add("note")
            nArrayEncrypted.Add(0)
            nArrayEncrypted.Add(0)
            nArrayEncrypted.Add(0)
            nArrayEncrypted.Add(EncrptChar.Scrambled)
            nArrayEncrypted.Add(EncrptChar.Scrambled)
            ' Five placeholder combos, one for each fixed case-note field, keep cmbBox the same
            ' length as nArray.
            For m As Int32 = 0 To 4
                Dim newcmb1 As New DataGridViewComboBoxColumn
                cmbBox.Add(newcmb1)
            Next
        End If
        ' Both grids are cleared before being rebuilt, so reopening a file discards any earlier
        ' mapping and conversion rows.
        DataGridView1.Columns.Clear()
        DataGridView1.Rows.Clear()


        DataGridView2.Columns.Clear()
        DataGridView2.Rows.Clear()


        ' These three labels go only into the dropdown and not into nArray. GetIndexByFieldName
        ' therefore returns -1 for them, and Import recognises them by the source header text
        ' instead.
        If idcode = "tclientdetails" Then
            FormField.Items.Add("Partner Name")
            FormField.Items.Add("Number Dependents")
            FormField.Items.Add("Dependents Description")
        End If


        ' Column 0 holds the source header, column 1 the chosen target label, and column 2 the
        ' value LoadRecord shows for the current record.
        DataGridView1.Columns.Add("[TextBox]", "Source Fields")
        DataGridView1.Columns.Add(FormField)
        DataGridView1.Columns.Add("[TextBox]", "Record")
        ' One row per header column, so row index i equals column position i in every data line.
        For j As Int32 = 0 To Count - 1
            DataGridView1.Rows.Add()
            DataGridView1.Rows(j).Cells(0).Value = header(j)
        Next


        ' DataGridView2 holds source field, distinct source value and a replacement combo whose
        ' items ConvertValuesSetup sets cell by cell.
        Dim newcmb2 As New DataGridViewComboBoxColumn

        DataGridView2.Columns.Add("[TextBox]", "Source Field")
        DataGridView2.Columns.Add("[TextBox]", "Source Value")
        DataGridView2.Columns.Add(newcmb2)
    End Sub


    ''' <summary>
    ''' Linear search returning the first index whose label equals Name, or -1 if there is none.
    ''' With duplicate labels the first one wins, and the index is valid for nArray, nArrayEncrypted
    ''' and cmbBox alike.
    ''' </summary>
    Public Function GetIndexByFieldName(ByVal Name As String)
        For j As Int32 = 0 To nArrayFieldName.Count - 1
            If Name = nArrayFieldName(j) Then
                Return j
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Fills the client type choices (default CLIENT), the form list (two fixed entries followed by
    ''' every tform row of type "2", sorted by name) and the outlet activity list.
    ''' </summary>
    Private Sub frmMatchTables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbClientType.Items.Clear()
        cmbClientType.Items.Add("CLIENT")
        cmbClientType.Items.Add("ORGANIZATION")
        cmbClientType.Items.Add("EMPLOYEE")
        cmbClientType.Text = "CLIENT"
        cmbForm.Items.Add("Client Details")
        cmbForm.Items.Add("Case Notes")
        SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2, False) & "' ORDER BY formname", 0, 0, True)
        Do While slsGetRow(0)
            cmbForm.Items.Add(InputGet("formname", 2, False, 0))
        Loop
        cmbOutletActivity.Items.Clear()
        cmbService.Items.Clear()
        OutletActivitiesDropDown(cmbOutletActivity, False)
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' A form must be chosen first, because LoadForm needs idcode. Any exception from reading or
    ''' parsing the file is caught and reported with its line number.
    ''' </summary>
    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        Try
            IDList.Clear()
            If cmbForm.Text.Length > 0 Then
                OpenFileDialog1.ShowDialog()
                FileName = OpenFileDialog1.FileName
                LoadForm()
            Else
                MsgBox("Please Select Form")
            End If

            Me.Text = FileName
        Catch ex As Exception
            Dim st As New StackTrace(ex, True)
            Dim sf As StackFrame = st.GetFrame(0)
            ' Taken from the innermost stack frame; it is 0 when no line information is available.
            Dim line As Int64 = sf.GetFileLineNumber()
            MsgBox(ex.Message & " line" & JStrL(line))
        End Try
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        ' Clamped at 0, so pressing prev on the first record reloads that same record.
        CurrentRecordView -= 1
        CurrentRecordView = Math.Max(CurrentRecordView, 0)
        LoadRecord()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        CurrentRecordView += 1
        ' With an empty IDList this gives Math.Min(1, -1) = -1, and LoadRecord then exits without
        ' querying.
        CurrentRecordView = Math.Min(CurrentRecordView, IDList.Count - 1)
        LoadRecord()
    End Sub
    ''' <summary>
    ''' Loads the imported record at CurrentRecordView by its ID and shows, in column 2 of each
    ''' mapped grid row, the stored value of that row's target field.
    ''' </summary>
    Public Sub LoadRecord()
        If CurrentRecordView < 0 Or CurrentRecordView >= IDList.Count Then Exit Sub
        SelQuery("SELECT *  FROM " & idcode & " WHERE id='" & JStrL(IDList.Item(CurrentRecordView)) & "'", 0, 0, True)
        Do While slsGetRow(0) ' Proccess each record
            For i = 0 To DataGridView1.RowCount - 1
                Dim rid As Int32 = -1
                ' The chosen label's position in the combo's item list doubles as the nArray
                ' index, because LoadForm added items and list entries in the same order.
                If Not IsNothing(DataGridView1.Rows(i).Cells(1).Value) Then rid = DirectCast(DataGridView1.Columns(1), DataGridViewComboBoxColumn).Items.IndexOf(DataGridView1.Rows(i).Cells(1).Value)
                ' The three client-detail labels added after the lists have positions at or beyond
                ' nArray.Count, so they are skipped here.
                If rid = -1 Or rid >= nArray.Count Then Continue For
                ' The case note is read with the flag set to True, matching the True that Import
                ' passes when it adds the note.
                If idcode = "tcasenote" And nArray.Item(rid) = "note" Then
                    DataGridView1.Rows(i).Cells(2).Value = InputGet(nArray(rid), nArrayEncrypted.Item(rid), True, 0)
                Else
                    DataGridView1.Rows(i).Cells(2).Value = InputGet(nArray(rid), nArrayEncrypted.Item(rid), False, 0)
                End If
            Next
        Loop
    End Sub
    ''' <summary>
    ''' Imports Count data lines starting at txtStartRow, or all remaining lines when Count is -1.
    ''' For each line it maps each grid row's value to its target field and writes the record, then
    ''' any link rows and service rows. A summary log is written beside the source file. Uses lines
    ''' and the parallel lists from LoadForm.
    ''' </summary>
    Public Sub Import(Count As Int32)
        System.GC.Collect()

        ' The database connection is closed and reopened before the run starts.
        CloseDatabase()
        Reconnect(0)

        Dim MissingClients As String = ""
        ' The log path is the file path without its extension plus "_count.txt", so clients.csv
        ' becomes clients_count.txt.
        Dim logFile As String = System.IO.Path.ChangeExtension(FileName, Nothing) & "_count.txt"
        Try
            Dim SRecord As New List(Of ServiceRecord)
            Dim StartLine As Int32 = Math.Max(1, Val(txtStartRow.Text))
            Me.count_imported = 0
            ' -1 becomes the index of the last line, which equals the number of data lines;
            ' count_imported was just reset, so the subtraction leaves Count unchanged.
            If Count = -1 Then Count = lines.GetUpperBound(0)
            Count = Count - Me.count_imported
            Dim CreateService As Boolean = False
            Dim ExistingClients As New List(Of Long)
            Dim uid As Long
            Dim CaseID As String
            Dim LastId As Long
            Dim ndate As String
            Dim TotalDep As Long
            Dim Partner As String
            Dim ServiceName As String
            Dim LDescription As String
            Dim LDSSOutletActivty As Long
            Dim LServiceID As Long
            Dim padclient As String

            ' For forms other than client details, all client IDs are preloaded so that a line
            ' naming an unknown client can be skipped and logged.
            If idcode <> "tclientdetails" Then
                SelQuery("SELECT id FROM tclientdetails", 0, 0, True)
                Do While slsGetRow(0)
                    Dim idt As Long = Val(InputGet("id", EncrptChar.Normal, False, 0))
                    If Not ExistingClients.Contains(idt) Then
                        ExistingClients.Add(idt)
                    End If
                Loop
            End If

            ' Only forms other than client details and case notes also produce a tgservice row for
            ' each imported line.
            If idcode = "tclientdetails" Or idcode = "tcasenote" Then
                CreateService = False
            Else
                CreateService = True
            End If
            Dim renew As Boolean
            Dim form_id As String
            Dim udate As String = DateTimeNow()
            Dim dateflag As Boolean = False
            Dim ClientRecord As String = ""
            InputClear(idcode)
            InputAdd("1", "emp_id", 0, False)

            If idcode = "tclientdetails" Then
                InputAdd("2", "data_source", 0, False)
            End If
            TotalDep = 0
            LDescription = ""
            ' Outlet activity and service come from the dropdowns; a mapped column can replace
            ' nServiceID during the loop, and the new value stays in effect for later lines.
            Dim nDSSOutletActivty As Long = GetActivityID(cmbOutletActivity.Text)
            Dim nServiceID As Long = GetServiceID(nDSSOutletActivty, cmbService.Text)
            ' Offset added to client IDs read from the file; for example, file ID 25 with an
            ' offset of 1000 becomes 1025.
            padclient = Val(txtPadClient.Text)
            ' For this one idcode the outlet activity is set to 7 whatever the dropdown shows.
            If idcode = "cid_c4f8151a57020" Then
                nDSSOutletActivty = 7
            End If


            ' Source columns whose header reads exactly one of the three extra labels are mapped
            ' to that label automatically, since those labels are handled by header text further
            ' down.
            For i = 0 To DataGridView1.RowCount - 1
                If DataGridView1.Rows(i).Cells(0).Value = "Partner Name" Then
                    DataGridView1.Rows(i).Cells(1).Value = DataGridView1.Rows(i).Cells(0).Value
                ElseIf DataGridView1.Rows(i).Cells(0).Value = "Number Dependents" Then
                    DataGridView1.Rows(i).Cells(1).Value = DataGridView1.Rows(i).Cells(0).Value
                ElseIf DataGridView1.Rows(i).Cells(0).Value = "Dependents Description" Then
                    DataGridView1.Rows(i).Cells(1).Value = DataGridView1.Rows(i).Cells(0).Value
                End If
            Next

            For z = StartLine To Math.Min(StartLine + Count - 1, lines.GetUpperBound(0))
                Dim SkipRecord As Boolean = False
                ClientRecord = ""
                form_id = ""
                dateflag = False
                Dim Data As String()
                Data = lines(z).Split(",")
                ' A line needs at least RowCount-1 values (9 for 10 grid rows); otherwise it is
                ' passed over without a log entry.
                If Data.Length < DataGridView1.RowCount - 1 Then
                    System.GC.Collect()
                    Continue For
                End If
                Dim NewSRecord As New ServiceRecord
                NewSRecord.form_idcode = idcode

                ' Each line starts a fresh field set for the idcode table, so nothing carries over
                ' from the previous line's record.
                InputClear(idcode)

                Partner = ""
                For i = 0 To DataGridView1.RowCount - 1
                    ' Once SkipRecord is set, the remaining columns of the line are ignored.
                    If Not IsNothing(DataGridView1.Rows(i).Cells(1).Value) And Not SkipRecord Then
                        If DataGridView1.Rows(i).Cells(1).Value.ToString.Length > 0 Then

                            Dim rid As Int32 = GetIndexByFieldName(DataGridView1.Rows(i).Cells(1).Value)
                            ' The date is converted by DateTimeConvertBack and stored with
                            ' mod_date set to the run's start time; dateflag stops the default
                            ' date being added later.
                            If DataGridView1.Rows(i).Cells(1).Value = "Date Created" Then
                                Data(i) = DateTimeConvertBack(Data(i))
                                InputAdd(Data(i), "date", 0, False)
                                InputAdd(udate, "mod_date", 0, False)
                                dateflag = True
                                NewSRecord.ndate = Data(i)
                            ElseIf DataGridView1.Rows(i).Cells(1).Value = "Client ID" Then
                                ' A file client ID of 1 becomes 1111111, and the offset is added
                                ' after that. An ID not found in ExistingClients is logged with
                                ' the line index and the whole line is skipped.
                                gClientID = Val(Data(i))
                                If gClientID = 1 Then gClientID = 1111111
                                If padclient > 0 Then
                                    gClientID = gClientID + padclient
                                End If
                                InputAdd(JStrL(gClientID), "client_id", 0, False)

                                If Not ExistingClients.Contains(gClientID) Then
                                    MissingClients += "missing client=" & JStrL(gClientID) & " line=" & JStrL(z) & vbCrLf
                                    SkipRecord = True
                                End If
                            ElseIf DataGridView1.Rows(i).Cells(1).Value = "ID" Then
                                ' The ID column becomes the record ID. For client details the same
                                ' 1111111 and offset rules apply, and ClientRecord is rewritten
                                ' only when an offset is used; for example, ID 1 with offset 100
                                ' gives 1111211.
                                ClientRecord = Data(i)

                                If idcode = "tclientdetails" Then
                                    gClientID = Val(Data(i))
                                    If gClientID = 1 Then gClientID = 1111111
                                    If padclient > 0 Then
                                        gClientID = gClientID + padclient
                                        ClientRecord = JStrL(gClientID)
                                    End If
                                    NewSRecord.ClientID = gClientID
                                End If
                            ElseIf DataGridView1.Rows(i).Cells(0).Value = "Partner Name" Then
                                Partner = Trim(CorrectDataInput(FixApsR(Data(i)), False))
                            ElseIf DataGridView1.Rows(i).Cells(0).Value = "Number Dependents" Then
                                TotalDep = Val(Data(i))
                            ElseIf DataGridView1.Rows(i).Cells(0).Value = "Dependents Description" Then
                                LDescription = Trim(CorrectDataInput(FixApsR(Data(i)), False))
                            ElseIf DataGridView1.Rows(i).Cells(1).Value = "Case Note Title" Then
                                InputAdd(CorrectDataInput(FixApsR(Trim(Data(i))), False), "title", EncrptChar.Scrambled, False)
                            ElseIf DataGridView1.Rows(i).Cells(1).Value = "Case Note" Then
                                ' A case note with blank text causes the whole line to be skipped.
                                If Trim(Data(i)).Length = 0 Then
                                    SkipRecord = True
                                Else
                                    InputAdd(CorrectDataInput(Trim(Data(i)), False), "note", EncrptChar.Scrambled, True)
                                End If
                            Else
                                ' The label was not found among the target fields.
                                If rid = -1 Then
                                    MsgBox("Wrong Match Up")
                                End If
                                Dim nvalue As String = CorrectDataInput(Trim(Data(i)), False)
                                ' Dollar signs are removed only from fields stored unencrypted, so
                                ' "$12.50" is stored as "12.50".
                                If nArrayEncrypted(rid) = EncrptChar.Normal Then
                                    nvalue = Replace(nvalue, "$", "")
                                End If

                                If nArray(rid) = "f_c4f58c79dc989" Then ' Dob has weird format
                                    nvalue = DateTimeConvertBack(nvalue)
                                End If
                                If IsNothing(nvalue) Then
                                    nvalue = ""
                                End If
                                InputAdd(nvalue, nArray(rid), nArrayEncrypted(rid), False)
                                ' For client details, this column also stores a value from
                                ' GetAddressKey as "sad", and sets a second field to "1.00"
                                ' whenever the value is not empty.
                                If idcode = "tclientdetails" And nArray(rid) = "f_c4f58fb876629" Then
                                    InputAdd(GetAddressKey(nvalue), "sad", EncrptChar.Scrambled, False)
                                    If nvalue.Length > 0 Then
                                        InputAdd("1.00", "f_c4f58e80c8589", 0, False)
                                    End If
                                End If
                                ' When no service is chosen in the dropdown, this column's value
                                ' becomes the service description and the service ID is looked up
                                ' from it.
                                If nArray(rid) = "f_c4f7ef9720280" And cmbService.Text = "" Then
                                    NewSRecord.description = nvalue
                                    nServiceID = GetServiceIDFromResource(nvalue)
                                End If
                                ' Debit and credit go through Val, so text that is not numeric
                                ' gives 0.
                                If nArray(rid) = "f_c4f7f54882000" Then
                                    NewSRecord.DebitAmount = Val(nvalue)
                                End If
                                If nArray(rid) = "f_103748c35385f9" Then
                                    NewSRecord.CreditAmount = Val(nvalue)
                                End If
                            End If
                        End If
                    End If

                Next


                InputAdd("1", "emp_id", 0, False)
                ' With no ID column value, a new ID is generated: a client ID for client details,
                ' a service ID for case notes and a session ID otherwise.
                If ClientRecord.Length = 0 And idcode = "tclientdetails" Then
                    ClientRecord = JStrL(GenerateClientID())
                    NewSRecord.ClientID = Val(ClientRecord)
                    gClientID = Val(ClientRecord)
                ElseIf ClientRecord.Length = 0 And idcode = "tcasenote" Then
                    ClientRecord = JStrL(GenerateServiceID())
                ElseIf ClientRecord.Length = 0 Then
                    ClientRecord = JStrL(GetNewSessionID())
                End If


                ' form_id is reset on every line, so each service line gets a new ID that serves
                ' as both case_id and group_id. Its ServiceRecord later uses the same ID for the
                ' tgservice row.
                If CreateService Then
                    If form_id.Length = 0 Then
                        form_id = JStrL(GenerateServiceID())

                    End If

                    InputAdd(form_id, "case_id", 0, False)
                    InputAdd(form_id, "group_id", 0, False)
                    InputAdd(ClientRecord, "session_id", 0, False)
                    InputAdd(JStrL(nDSSOutletActivty), "dss_outlet_activity", 0, False)
                    InputAdd(JStrL(nServiceID), "dss_service", 0, False)
                    ' gClientID is the value set by this line's Client ID column; if the line has
                    ' none, it keeps whatever value it held before.
                    NewSRecord.ClientID = gClientID
                    NewSRecord.CaseID = Val(form_id)
                    NewSRecord.DSSOutletActivty = JStrL(nDSSOutletActivty)

                    InputAdd("0", "shared_id", 0, False)
                End If
                ' Without a Date Created column, date and mod_date both default to the time the
                ' run started.
                If Not dateflag Then
                    InputAdd(udate, "date", 0, False)
                    InputAdd(udate, "mod_date", 0, False)
                    NewSRecord.ndate = udate
                End If
                If idcode = "tcasenote" Then
                    InputAdd(GetBoolStr(False), "readonly", EncrptChar.Scrambled, False)
                    InputAdd("0", "shared_id", 0, False)
                End If
                If idcode = "tclientdetails" Then
                    ' The client type text is stored as 1, 2 or 3.
                    If cmbClientType.Text = "CLIENT" Then
                        InputAdd("1", "client_type", 0, False)
                    ElseIf cmbClientType.Text = "ORGANIZATION" Then
                        InputAdd("2", "client_type", 0, False)
                    ElseIf cmbClientType.Text = "EMPLOYEE" Then
                        InputAdd("3", "client_type", 0, False)
                    End If

                End If
                InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                ' A skipped line writes no record, link or service row, but it still advances the
                ' counters and start row below.
                If Not SkipRecord Then
                    If CreateService Then
                        SRecord.Add(NewSRecord)
                    End If
                    ' Records without a service are written under the explicit ID in ClientRecord;
                    ' service records are written with 0, and the value InputUpdate returns
                    ' becomes ClientRecord.
                    If Not CreateService Then
                        InputUpdate(Val(ClientRecord), True, 0)
                    Else
                        ClientRecord = JStrL(InputUpdate(0, False, 0))
                    End If
                    IDList.Add(ClientRecord)
                    'SO create link clienthere so link client records and partners.
                    If idcode = "tclientdetails" Then
                        ' Each imported client gets one link row under a new group ID. The link
                        ' type is "Partner" when a partner name was read and "Single" otherwise,
                        ' and the partner and dependent rows below reuse the same gLinkGroupID.
                        InputClear("tlink_client")
                        InputAdd(DateTimeNow, "mod_date", 0, False)
                        InputAdd(JStrL(gClientID), "client_id", 0, False)
                        gLinkGroupID = GenerateGroupID()
                        InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                        If Partner.Length > 0 Then
                            InputAdd("Partner", "link_type", EncrptChar.Scrambled, False)
                        Else
                            InputAdd("Single", "link_type", EncrptChar.Scrambled, False)
                        End If
                        InputUpdate(0, False, 0)
                    End If


                    If Partner.Length > 0 Then

                        ' The partner text is split on single spaces: with two or more words the
                        ' first two go to first and last, and any further words are dropped; a
                        ' single word is stored whole in first.
                        Dim nPartners As String() = Partner.Split(" ")

                        InputClear("tlink_client")
                        InputAdd(DateTimeNow, "mod_date", 0, False)
                        InputAdd("GENERIC", "client_id", 0, False)
                        InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                        If nPartners.Length >= 2 Then
                            InputAdd(nPartners(0), "first", EncrptChar.Scrambled, False)
                            InputAdd(nPartners(1), "last", EncrptChar.Scrambled, False)
                        Else
                            InputAdd(Partner, "first", EncrptChar.Scrambled, False)
                        End If

                        InputAdd("Partner", "link_type", EncrptChar.Scrambled, False)
                        InputUpdate(0, False, 0)
                    End If
                    If TotalDep > 0 Then

                        ' A dependents row stores the count in add_count and description and the
                        ' description text in first; total_dep is then set on every link row in
                        ' the group.
                        InputClear("tlink_client")
                        InputAdd(DateTimeNow, "mod_date", 0, False)
                        InputAdd("GENERIC", "client_id", 0, False)
                        InputAdd(JStrL(gLinkGroupID), "group_id", 0, False)
                        InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                        InputAdd(JStrL(TotalDep), "add_count", 0, False)
                        InputAdd(JStrL(TotalDep), "description", EncrptChar.Scrambled, False)
                        InputAdd(LDescription, "first", EncrptChar.Scrambled, False)
                        InputAdd("Dependent", "link_type", EncrptChar.Scrambled, False)
                        InputUpdate(0, False, 0)
                        ExeQuery("UPDATE tlink_client SET total_dep='" & JStrL(TotalDep) & "' WHERE group_id='" & JStrL(gLinkGroupID) & "'", 0)
                    End If
                End If


                ' SRecord is cleared after every line, so this loop writes at most the current
                ' line's tgservice row, using CaseID as its explicit ID.
                For Each Record As ServiceRecord In SRecord
                    InputClear("tgservice")
                    InputAdd(Record.ndate, "mod_date", 0, False)
                    InputAdd(Record.ndate, "date", 0, False)
                    gClientID = Record.ClientID

                    InputAdd(JStrL(gClientID), "client_id", 0, False)
                    InputAdd(Record.form_idcode, "form_idcode", 2, False)
                    InputAdd(JStrL(gOutletID), "outlet_id", 0, False)
                    InputAdd(JStrL(1), "emp_id", 0, False)
                    InputAdd(JStrD(Record.DebitAmount), "debit", 0, False)
                    InputAdd(JStrD(Record.CreditAmount), "credit", 0, False)
                    InputAdd("0.00", "inqty", 0, False)
                    InputAdd("0.00", "outqty", 0, False)
                    InputAdd(Record.DSSOutletActivty, "dss_outlet_activity", 0, False)
                    InputAdd("0", "num_u_clients", 0, False)

                    ' For a description Food this builds
                    ' "QtyIn_Food=<debit>;;QtyOut_Food=<credit>;;Debit_Food=<debit>;;Credit_Food=<credit>;;",
                    ' where the debit amount also serves as the quantity in and the credit amount
                    ' as the quantity out.
                    Dim ResInfo As String = "QtyIn_" & Record.description & "=" & JStrD(Record.DebitAmount) & ";;" &
                             "QtyOut_" & Record.description & "=" & JStrD(Record.CreditAmount) & ";;" &
                             "Debit_" & Record.description & "=" & JStrD(Record.DebitAmount) & ";;" &
                             "Credit_" & Record.description & "=" & JStrD(Record.CreditAmount) & ";;"
                    InputAdd(ResInfo, "res_info", EncrptChar.Scrambled, False)
                    InputAdd(Record.description, "description", EncrptChar.Scrambled, False)
                    InputAdd("0", "shared_id", 0, False)
                    InputUpdate(Record.CaseID, True, 0)
                Next
                SRecord.Clear()

                ' The start row box moves past the lines processed so far; starting at 1, it reads
                ' 21 after 20 lines, so pressing import again resumes from there.
                count_imported += 1
                MissingClients &= "ID=" & JStrL(CLng(ClientRecord)) & vbCrLf
                MissingClients &= "Count=" & JStrL(count_imported) & vbCrLf
                txtStartRow.Text = JStrL(count_imported + StartLine)
                ' Lets the form repaint and respond between lines while a long import runs.
                System.Windows.Forms.Application.DoEvents()
            Next
            saveTextFile(logFile, MissingClients)
        Catch ex As Exception
            Dim st As New StackTrace(ex, True)
            Dim sf As StackFrame = st.GetFrame(0)
            Dim line As Int64 = sf.GetFileLineNumber()
            ' The log is also saved when an exception ends the run, so the entries made before the
            ' failure are kept.
            saveTextFile(logFile, MissingClients)
            MsgBox(ex.Message & " line" & JStrL(line))
        End Try
    End Sub

    Private Sub btnImport20_Click(sender As Object, e As EventArgs) Handles btnImport20.Click
        ' Imports the next 20 lines from the start row.
        Import(20)
    End Sub

    Private Sub btnImportAll_Click(sender As Object, e As EventArgs) Handles btnImportAll.Click
        ' Imports every remaining line from the start row.
        Import(-1)
    End Sub

    ''' <summary>
    ''' The two fixed entries map straight to their table codes; any other form name is looked up in
    ''' tform. If no row matches, idcode keeps its previous value, and if several match, the last
    ''' one wins.
    ''' </summary>
    Private Sub cmbForm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbForm.SelectedIndexChanged
        If cmbForm.Text = "Client Details" Then
            idcode = "tclientdetails"
        ElseIf cmbForm.Text = "Case Notes" Then
            idcode = "tcasenote"
        Else
            SelQuery("SELECT * FROM tform WHERE type='" & InputEncrypt("2", 2, False) & "'" & "AND formname='" & InputEncrypt(cmbForm.Text, 2, False) & "'", 0, 0, True)
            Do While slsGetRow(0)
                idcode = InputGet("idcode", 2, False, 0)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' For each grid row mapped to a field whose combo has items, it adds one DataGridView2 row per
    ''' distinct value in that source column, each offering the field's items as replacements. It
    ''' also writes the distinct values of the one resource column to _resource.txt.
    ''' </summary>
    Public Sub ConvertValuesSetup()
        Dim items As String = ""
        For i = 0 To DataGridView1.Rows.Count - 1
            If Not IsNothing(DataGridView1.Rows(i).Cells(1).Value) Then
                For j = 0 To nArrayFieldName.Count - 1 'Look for tag
                    ' cmbBox(j) belongs to label j because LoadForm filled both lists in the same
                    ' pass.
                    If DataGridView1.Rows(i).Cells(1).Value = nArrayFieldName(j) And cmbBox(j).Items.Count > 0 Then
                        Dim list As New List(Of String)
                        GetList(i, list)
                        For Each item As String In list
                            ' Each new row is inserted at the top, so the values appear in reverse
                            ' of GetList order.
                            DataGridView2.Rows.Insert(0)
                            DataGridView2.Rows(0).Cells(0).Value = DataGridView1.Rows(i).Cells(0).Value
                            ' The Tag holds the source column index, and convertValue uses it to
                            ' pick the rows that apply to a column.
                            DataGridView2.Rows(0).Cells(0).Tag = i
                            DataGridView2.Rows(0).Cells(1).Value = item

                            Dim cell As DataGridViewComboBoxCell = DataGridView2.Rows(0).Cells(2)
                            cell.Items.Clear()
                            For k = 0 To cmbBox(j).Items.Count - 1
                                cell.Items.Add(cmbBox(j).Items.Item(k))
                            Next

                            System.Windows.Forms.Application.DoEvents()
                        Next
                    End If

                    If nArray(j) = "f_c4f7ef9720280" And DataGridView1.Rows(i).Cells(1).Value = nArrayFieldName(j) Then
                        Dim list As New List(Of String)
                        GetList(i, list)
                        For Each item As String In list
                            items &= item & vbCrLf
                        Next
                    End If

                Next
            End If
        Next

        If items.Length > 0 Then
            saveTextFile(System.IO.Path.ChangeExtension(FileName, Nothing) & "_resource.txt", items)
        End If


    End Sub
    ''' <summary>
    ''' Collects the distinct trimmed, upper-cased values at column index across all data lines,
    ''' skipping the header; " yes", "Yes" and "NO" give "YES" and "NO".
    ''' </summary>
    Public Sub GetList(ByVal index As Int32, ByRef list As List(Of String))
        For i = 1 To lines.GetUpperBound(0)
            Dim item As String = UCase(Trim(lines(i).Split(",")(index)))
            If Not list.Contains(item) Then
                list.Add(item)
            End If

        Next
    End Sub
    Private Sub btnImportSetup_Click(sender As Object, e As EventArgs) Handles btnImportSetup.Click
        ConvertValuesSetup()
    End Sub

    ''' <summary>
    ''' Passes every data value through convertValue with its column index, rebuilding each line in
    ''' place, and saves the result with the header unchanged as _converted.csv. FileName and lines
    ''' then point to the new file, so a later Import reads the converted values.
    ''' </summary>
    Private Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Dim newFile As String = ""
        Dim ConvertFile As String = System.IO.Path.ChangeExtension(FileName, Nothing) & "_converted.csv"
        newFile &= lines(0) & vbCrLf
        For i = 1 To lines.GetUpperBound(0)
            Dim Vals As String() = lines(i).Split(",")
            lines(i) = ""
            For j = 0 To Vals.GetUpperBound(0)
                Vals(j) = convertValue(j, Vals(j))
                lines(i) &= Vals(j)
                If j < Vals.GetUpperBound(0) Then
                    lines(i) &= ","
                End If
            Next
            newFile &= lines(i) & vbCrLf
        Next
        saveTextFile(ConvertFile, newFile)
        FileName = ConvertFile
        Me.Text = FileName
        lines = System.IO.File.ReadAllLines(FileName)
    End Sub


    ''' <summary>
    ''' Upper-cases the value and compares it with every DataGridView2 row tagged with the same
    ''' column. The last matching row that has a replacement chosen supplies the result; otherwise
    ''' the original value is returned unchanged. For example, "yes" in column 3 matches a row
    ''' tagged 3 holding "YES" and becomes that row's chosen value.
    ''' </summary>
    Public Function convertValue(ByVal index As Int32, ByVal nvalue As String) As String
        Dim nupper As String = UCase(nvalue)
        For i = 0 To DataGridView2.RowCount - 1
            If Not IsNothing(DataGridView2.Rows(i).Cells(0).Tag) Then
                If DataGridView2.Rows(i).Cells(0).Tag = index Then
                    If DataGridView2.Rows(i).Cells(1).Value = nupper And Not IsNothing(DataGridView2.Rows(i).Cells(2).Value) Then
                        nvalue = DataGridView2.Rows(i).Cells(2).Value
                    End If
                End If
            End If

        Next

        Return nvalue
    End Function

    Private Sub cmbOutletActivity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOutletActivity.SelectedIndexChanged
        ' Refills the service list for the chosen outlet activity, and Import looks the service up
        ' under that activity.
        ServiceTypeDropDown(cmbService, cmbOutletActivity.Text)

    End Sub

    Private Sub btnExecute_Click(sender As Object, e As EventArgs) Handles btnExecute.Click
        ' Runs the text of txtExecute through ExeQuery as it is.
        ExeQuery(txtExecute.Text, 0)
    End Sub

    ''' <summary>
    ''' Holds one line's values for its tgservice row. They are filled while the columns are mapped
    ''' and written once the main record has been written; CaseID is the generated ID that is also
    ''' used as case_id and group_id.
    ''' </summary>
    Class ServiceRecord
        Public CaseID As Long
        Public DebitAmount As Double
        Public CreditAmount As Double
        Public form_idcode As String
        Public ClientID As Long
        Public ndate As String
        Public DSSOutletActivty As String
        Public description As String
    End Class

End Class
