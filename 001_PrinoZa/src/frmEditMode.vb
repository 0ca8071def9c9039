Imports Ionic.Zip
Imports Microsoft.VisualBasic.Devices
Imports System.Globalization
Imports System.Management
Imports System.Threading.Thread

Public Class frmEditMode

    ''' <summary>
    ''' ColType holds one type marker per DataGridView1 column index: "[CheckBox]",
    ''' "[DropDownMenu]", "[TextBox]", "[Date]", "[Time]", "[DateTime]" or "id". Save, the cell
    ''' validation and editing handlers and the row loaders all branch on it. It must therefore be
    ''' resized and refilled whenever DataGridView1's columns are rebuilt, or the markers will
    ''' describe the wrong columns.
    ''' </summary>
    Dim ColType() As String
    ''' <summary>
    ''' Per-column format marker for DataGridView1: "(Decimal)", "(Name)" or "(Numeric)".
    ''' TextBox_KeyPress reads it to filter keystrokes or to capitalise words, using the index of
    ''' the current cell's column.
    ''' </summary>
    Dim ColFormat() As String
    ''' <summary>
    ''' Per-column mandatory flag for DataGridView1, filled while SelectClientRecords builds
    ''' columns. ShowMandatoryOnly reads it to decide which field columns stay visible.
    ''' </summary>
    Dim ColMandatory() As Boolean
    ''' <summary>
    ''' Service-grid counterpart of ColType, indexed by DataGridView2 column. SaveServices,
    ''' SelectServiceRecords and the DataGridView2 handlers branch on these markers.
    ''' </summary>
    Dim ColServiceType() As String
    ''' <summary>
    ''' Service-grid counterpart of ColFormat. TextBox_KeyPress reads it when ModeClient is False.
    ''' </summary>
    Dim ColServiceFormat() As String
    ''' <summary>
    ''' Holds each service column's VisibleIf key from the form definition, set while
    ''' SelectServiceRecords builds the columns.
    ''' </summary>
    Dim ColServiceVisibleIf() As String
    ''' <summary>
    ''' -1 means no client is chosen; btnAdd_Click and cmbService_SelectedIndexChanged test for it.
    ''' An id of 1 makes SelectClientRecords collapse the upper panel instead of loading rows.
    ''' </summary>
    Dim SelectedClientID As Long = -1
    ''' <summary>
    ''' While False, the next DataGridView1 RowEnter or RowLeave leaves the highlight colour alone.
    ''' RowEnter sets it back to True, so each False suppresses at most one RowEnter. Code that
    ''' inserts rows sets it False first.
    ''' </summary>
    Dim ChangeSelectColor As Boolean = True
    ''' <summary>
    ''' Table name of the service being edited. It is spliced directly into SQL as the table in
    ''' SelectServiceRecords, SaveServices, UpdateGroupRecord and btnDelete_Click. An empty value
    ''' makes SaveServices return without writing.
    ''' </summary>
    Public ServiceIDCode As String

    ''' <summary>
    ''' Field definition of the current service form, loaded from a tform row's data. It supplies
    ''' field order, field type, drop-down options and which columns are encrypted when reading and
    ''' writing service records.
    ''' </summary>
    Public FL_Service As CustomForm
    ''' <summary>
    ''' Field definition of the client details form (idcode tclientdetails). It is used the same way
    ''' for DataGridView1 and is reloaded by LoadFromFind and, in add-client mode, by
    ''' btnAddClient_Click.
    ''' </summary>
    Dim FL_Client As CustomForm

    ''' <summary>
    ''' client_type of the selected client. A client field gets a column only when its
    ''' glbClientFilter text contains this value in brackets, and Save writes it as client_type for
    ''' new clients.
    ''' </summary>
    Public ClientFilterID As Integer

    ''' <summary>
    ''' 1 when the form was opened on client search results: entering a client row reloads the
    ''' service grid. 2 when it was opened on a service table: entering a service row reloads the
    ''' client grid.
    ''' </summary>
    Dim Mode As Integer
    ''' <summary>
    ''' Name of the service whose columns DataGridView2 currently holds. SelectServiceRecords
    ''' rebuilds the columns only when cmbService.Text differs from it; LoadFromFind clears it to
    ''' force a rebuild.
    ''' </summary>
    Dim PrevService As String
    ''' <summary>
    ''' Kept parallel to cmbService.Items: entry i is the idcode (table name) of combo item i. Both
    ''' lists are cleared and filled together in AddDropDownMenu.
    ''' </summary>
    Private dServiceIDCode As New List(Of String)
    ''' <summary>
    ''' Client filter the current DataGridView1 columns were built for. A different ClientFilterID
    ''' triggers a column rebuild in SelectClientRecords.
    ''' </summary>
    Dim PrevClientFilter As Long
    ''' <summary>
    ''' Records which grid opened the editing control: True for DataGridView1, False for
    ''' DataGridView2. TextBox_KeyPress uses it to pick ColFormat or ColServiceFormat.
    ''' </summary>
    Dim ModeClient As Boolean
    ''' <summary>
    ''' Set by btnMergeClients_Click. The next DataGridView1 RowEnter then runs the merge in
    ''' SelectNextPerson and clears the flag.
    ''' </summary>
    Dim NextPersonSelect As Boolean
    ''' <summary>
    ''' Client id from the row that was selected when Merge was clicked; it is the second argument
    ''' to ChangeClientIDService.
    ''' </summary>
    Dim SelectedMergeClientID As Long

    ''' <summary>
    ''' When 1, the form only adds a client. Load hides the service panel and the merge and
    ''' related-client buttons. btnAddClient_Click loads the client form itself, hides the link
    ''' columns and shows only mandatory fields.
    ''' </summary>
    Public ModeAddClient As Integer = 0
    ''' <summary>
    ''' Filled when the form closes: each row's client id in brackets, comma-separated. For example,
    ''' ids 12 and 15 give "[12],[15]".
    ''' </summary>
    Public ClientList As String = ""
    ''' <summary>
    ''' When True, Load fills the service grid from SessionListIDcode filtered by SessionList,
    ''' instead of from the search results.
    ''' </summary>
    Public LoadSessionList As Boolean = False
    ''' <summary>
    ''' Raw SQL condition placed after WHERE when LoadSessionList is True.
    ''' </summary>
    Public SessionList As String
    ''' <summary>
    ''' Service table idcode used when LoadSessionList is True. Its tform formname is also copied
    ''' into cmbService.Text.
    ''' </summary>
    Public SessionListIDcode As String

    ''' <summary>
    ''' Lists every tform form in cmbService except the "Client Details" form and any form whose
    ''' glbShowGrid is "1". For each name it adds, it appends the form's idcode to dServiceIDCode at
    ''' the same index. One CustomForm is reused, with LoadData called for each row.
    ''' </summary>
    Public Sub AddDropDownMenu()
        On Error Resume Next

        ' Both lists are cleared here so that their indexes stay aligned for the lookups in
        ' SelectServiceRecords and LoadFromFind.
        dServiceIDCode.Clear()
        Dim formName As String = ""
        Dim formTmp As String = ""
        Dim FL As New CustomForm
        cmbService.Items.Clear()
        FL.InitTempForm()
        SelQuery("SELECT * FROM tform", 0, 0, True)
        While slsGetRow(0) = True
            formName = InputGet("formname", 2, False, 0)
            formTmp = InputGet("idcode", 2, False, 0)
            FL.LoadData(InputGet("data", 2, True, 0))
            Dim nFieldCount As Integer = CInt(FL.LoadFieldKey(-1, 21230, "glbField_Count", -1))
            ' And evaluates both sides. A form is added only when its glbShowGrid is not "1" and
            ' its name is not "Client Details".
            If FL.LoadFieldKey(-1, 33439, "glbShowGrid", -1) <> "1" And formName <> "Client Details" Then
                cmbService.Items.Add(formName)
                dServiceIDCode.Add(formTmp)
            End If
        End While
        ' The combo is limited to its list items, while Append auto-completion lets typing jump to
        ' a matching service name.
        cmbService.AutoCompleteMode = AutoCompleteMode.Append
        cmbService.DropDownStyle = ComboBoxStyle.DropDownList
        cmbService.AutoCompleteSource = AutoCompleteSource.ListItems
    End Sub

    ''' <summary>
    ''' Fills a combo column's items for the special field types of the service field FieldName.
    ''' "Resource" lists active resources tied to this service and outlet. "List User" lists
    ''' employee display names. "List Organization" and "List Employee" list client records of
    ''' client_type 2 and 3. Any other type leaves the column untouched, which is why callers test
    ''' Items.Count afterwards and fall back to AddComboItems.
    ''' </summary>
    Public Sub SetFieldType(ByVal IDCode As String, ByVal FL As CustomForm, ByVal FieldName As String, ByRef cmbEdit As DataGridViewComboBoxColumn)
        On Error Resume Next

        Dim nIndex As Long = FL.FindField(FieldName)
        Dim nFType As String = FL.LoadFieldKey(nIndex, 4580, "FType", -1)

        Dim listRecord As New List(Of String)

        If nFType = "Resource" Then
            ' Substring matching on fservices. A resource qualifies when the text names this
            ' service code (or ALL_SERVICES) and also contains the outlet in brackets (or
            ' [[ALL]]). For example, with gOutletName "North" the second test looks for "[North]".
            SelQuery("SELECT * FROM tresources WHERE (fservices LIKE '%" & SqlText(IDCode) & "%' OR fservices LIKE '%ALL_SERVICES%') " & _
                     " AND (fservices LIKE '%[" & SqlText(gOutletName) & "]%' OR fservices LIKE '%[[ALL]]%') AND active='1.00'", 6, 0, True)
            ' Names are collected first and copied afterwards, so nCount always equals
            ' listRecord.Count.
            Dim nCount As Integer = 0
            While slsGetRow(6) = True
                listRecord.Add(InputGet("resourcename", 1, False, 6))
                nCount += 1
            End While
            cmbEdit.Items.Clear()
            For i = 0 To (nCount - 1)
                cmbEdit.Items.Add(listRecord(i))
            Next
        ElseIf nFType = "List User" Then
            cmbEdit.Items.Clear()
            SelQuery("SELECT * FROM temployee", 6, 0, True)
            While slsGetRow(6) = True
                ' The employee whose username equals the literal admin999 is left out of the list.
                If InputGet("username", 2, False, 6) <> "admin999" Then
                    cmbEdit.Items.Add(InputGet("displayname", 2, False, 6))
                End If
            End While
        ElseIf nFType = "List Organization" Then
            cmbEdit.Items.Clear()
            Dim rMainEncrypt As Integer
            ' GetOrgMainField returns the column to display and sets rMainEncrypt through ByRef.
            ' An empty column name skips the query and leaves the list empty.
            Dim rMainField As String = GetOrgMainField(rMainEncrypt)
            If Len(rMainField) > 0 Then
                SelQuery("SELECT * FROM tclientdetails WHERE client_type='2'", 6, 0, True)
                While slsGetRow(6) = True
                    cmbEdit.Items.Add(InputGet(rMainField, rMainEncrypt, False, 6))
                End While
            End If
        ElseIf nFType = "List Employee" Then
            cmbEdit.Items.Clear()
            Dim rMainEncrypt As Integer
            Dim rMainEncrypt2 As Integer
            Dim rMainField As String = GetFieldOfType("FirstName", rMainEncrypt)
            Dim rMainField2 As String = GetFieldOfType("LastName", rMainEncrypt2)
            ' Both field columns must be known. The two values are joined with a space and
            ' trimmed, so a missing second part leaves no trailing blank.
            If Len(rMainField) > 0 And Len(rMainField2) > 0 Then
                SelQuery("SELECT * FROM tclientdetails WHERE client_type='3'", 6, 0, True)
                While slsGetRow(6) = True
                    cmbEdit.Items.Add(Trim(InputGet(rMainField, rMainEncrypt, False, 6) & " " & InputGet(rMainField2, rMainEncrypt2, False, 6)))
                End While
            End If
        End If
        ' Slot 6 is closed after every branch, including when no query was opened.
        InputCloseSelect(6)
    End Sub

    ''' <summary>
    ''' Returns the client_type stored for ClientID. If several rows match, the last one read wins.
    ''' If none match, the result is 0, ClientFilter's starting value.
    ''' </summary>
    Public Function GetFilterID(ClientID As Long)
        On Error Resume Next

        SelQuery("SELECT client_type FROM tclientdetails WHERE id='" & JStrL(ClientID) & "'", 0, 0, True)
        Dim ClientFilter As Integer
        While slsGetRow(0)
            ClientFilter = InputGet("client_type", 0, False, 0)
        End While
        Return ClientFilter
    End Function


    ''' <summary>
    ''' Rebuilds DataGridView1 around the service row selected in DataGridView2, or only builds
    ''' empty columns when LoadTableOnly is True. The client id comes from DataGridView2 column 2
    ''' and the link group from that cell's Tag. Columns are rebuilt only when the grid has none,
    ''' when LoadTableOnly is set, or when the client filter changed, because field visibility
    ''' depends on ClientFilterID. Rows are then loaded for every client in the link group.
    ''' </summary>
    Private Sub SelectClientRecords(Optional LoadTableOnly As Boolean = False)
        On Error Resume Next

        Dim nValue As String = ""
        Dim FieldType As String = ""
        ' With nothing selected there is no client to show, unless only the table layout is
        ' wanted.
        If DataGridView2.SelectedCells.Count = 0 And LoadTableOnly = False Then
            Exit Sub
        End If
        Dim SelectedGroupID As Long
        If LoadTableOnly = False Then
            ' Column 2 of DataGridView2 is Client ID in both the LoadFromFind layout and the
            ' SelectServiceRecords layout.
            SelectedClientID = Val(DataGridView2.Rows(DataGridView2.SelectedCells(0).RowIndex).Cells(2).Value)
            ' Ids of 1 or below use filter 1 without querying tclientdetails.
            If SelectedClientID > 1 Then
                ClientFilterID = GetFilterID(SelectedClientID)
            Else
                ClientFilterID = 1
            End If
            ' Client id 1 collapses and disables the upper panel. It exits before any column or
            ' row work, so DataGridView1 keeps whatever it held.
            If SelectedClientID = 1 Then
                SplitContainer1.Panel1.Hide()
                SplitContainer1.SplitterDistance = SplitContainer1.Panel1MinSize
                SplitContainer1.Panel1.Enabled = False
                Exit Sub
            Else
                ' The panel is restored, at half the container's height, only when the id-1 case
                ' had disabled it.
                If SplitContainer1.Panel1.Enabled = False Then
                    SplitContainer1.Panel1.Show()
                    SplitContainer1.SplitterDistance = SplitContainer1.Height / 2
                    SplitContainer1.Panel1.Enabled = True
                End If
            End If
            ' LoadFromFind stores the link group id in the Tag of each Client ID cell; 0 there
            ' means the client has no group.
            SelectedGroupID = Val(DataGridView2.Rows(DataGridView2.SelectedCells(0).RowIndex).Cells(2).Tag)
        End If
        ' Or evaluates every test; any one of them forces a rebuild of the columns.
        If DataGridView1.Columns.Count = 0 Or LoadTableOnly = True Or ClientFilterID <> PrevClientFilter Then
            ' The filter is recorded before the columns are cleared, so a later call with the same
            ' filter reuses these columns.
            PrevClientFilter = ClientFilterID
            DataGridView1.Columns.Clear()
            If LoadTableOnly = False Then
                If DataGridView2.SelectedCells.Count = 0 Then
                    MsgBox("Please Select a Service Record")
                    Exit Sub
                End If
            End If
            ' These arrays are sized again below once the client form's field count is known.
            ' ReDim without Preserve discards the previous contents.
            Dim RecordTotal As Integer = 3
            ReDim ColType(frmFind.lvResults.Columns.Count + RecordTotal)
            ReDim ColFormat(frmFind.lvResults.Columns.Count + RecordTotal)
            ReDim ColMandatory(frmFind.lvResults.Columns.Count + RecordTotal)
            ' The five fixed columns are 0 group id, 1 relationship, 2 type, 3 Client ID and 4
            ' Date Created. Save treats columns 0 to 2 as tlink_client fields and 3 onward as
            ' tclientdetails fields, so this order must hold.
            DataGridView1.Columns.Add("", "Related Group ID")
            Dim cmbEdit3 As New DataGridViewComboBoxColumn
            cmbEdit3.Name = "Relationship"
            ' The relationship column's items come from the description values in tlink_client.
            AutoFillD(cmbEdit3, "tlink_client", "description", 1, True)
            DataGridView1.Columns.Add(cmbEdit3)
            Dim cmbEdit2 As New DataGridViewComboBoxColumn
            cmbEdit2.Name = "Type"
            cmbEdit2.Items.Add("Single")
            cmbEdit2.Items.Add("Partner")
            cmbEdit2.Items.Add("Dependent")
            DataGridView1.Columns.Add(cmbEdit2)
            DataGridView1.Columns.Add("", "Client ID")
            ' The Tag holds the database column name. The row loader and Save read and write every
            ' column from index 3 by its Tag.
            DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = "id"
            DataGridView1.Columns(DataGridView1.Columns.Count - 1).ReadOnly = True

            DataGridView1.Columns.Add("", "Date Created")
            DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = "date"
            Dim AllNull As Boolean = False

            InputCloseSelect(0)
            Dim nFieldCount As Integer = Val(FL_Client.LoadFieldKey(-1, 21230, "glbField_Count", -1))
            ' The +4 leaves room for the fixed columns. For example, 20 form fields give slots 0
            ' to 24, which covers 5 fixed columns plus 20 field columns.
            ReDim ColType(nFieldCount + 4)
            ReDim ColFormat(nFieldCount + 4)
            ReDim ColMandatory(nFieldCount + 4)

            ' Slot 0 stays empty. Slot 3 ("id") makes the loader assign the id as plain text, and
            ' slot 4 is converted with DateTimeConvert on load and with DateConvertBackDT type 0
            ' on save.
            ColType(1) = "[DropDownMenu]"
            ColType(2) = "[DropDownMenu]"
            ColType(3) = "id"
            ColType(4) = "[DateTime]"

            ' When glbShowGrid is "1", only the five fixed columns are built.
            If FL_Client.LoadFieldKey(-1, 33439, "glbShowGrid", -1) <> "1" Then
                ' Two passes over the fields. The second passes AllNull = True to FindMinMaxOrder
                ' and FindIndexFromOrder, and both passes use the same column-building code.
                For tri = 0 To 1
                    If tri = 1 Then
                        AllNull = True
                    End If
                    Dim startOrder As Integer
                    Dim endOrder As Integer
                    Dim maxOrder As Integer
                    FL_Client.FindMinMaxOrder(startOrder, endOrder, AllNull, maxOrder)

                    ' Order values are walked from endOrder down to 0, so columns are appended in
                    ' descending order.
                    For di As Integer = endOrder To 0 Step -1
                        Dim lstIndex As Integer = FL_Client.FindIndexFromOrder(di, AllNull, nFieldCount)

                        ' -1000000 is the value FindIndexFromOrder gives when no field has this
                        ' order value; any other result is used as a field index.
                        If lstIndex <> -1000000 Then
                            ' A field gets a column only when FieldDelete is 0 and glbClientFilter
                            ' contains the bracketed filter id. For example, filter 2 needs "[2]",
                            ' which a value such as "[1][2]" contains.
                            If Val(FL_Client.LoadFieldKey(lstIndex, 29405, "FieldDelete", -1)) = 0 And InStr(FL_Client.LoadFieldKey(lstIndex, 39988, "glbClientFilter", -1), "[" & JStrL(ClientFilterID) & "]") > 0 Then
                                FieldType = FL_Client.LoadFieldKey(lstIndex, 4725, "FieldType", -1)
                                Dim LabelName As String = FL_Client.LoadFieldKey(lstIndex, 23645, "LabelName", -1)
                                Dim Format As String = FL_Client.LoadFieldKey(lstIndex, 60411, "Format", -1)
                                Dim Mandatory As String = FL_Client.LoadFieldKey(lstIndex, 7804, "Mandatory", -1)
                                Dim nAddWorked As Boolean = False
                                ' Start Group fields are shown as check boxes too.
                                If FieldType = "Check Box" Or FieldType = "Start Group" Then
                                    Dim cmbCheckColumnName As New DataGridViewCheckBoxColumn()
                                    cmbCheckColumnName.HeaderText = LabelName
                                    DataGridView1.Columns.Add(cmbCheckColumnName)
                                    DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = FL_Client.LoadFieldKey(lstIndex, 65172, "FieldName", -1)
                                    ' The marker is stored at the new column's index, keeping
                                    ' ColType aligned with the grid's column positions.
                                    ColType(DataGridView1.Columns.Count - 1) = "[CheckBox]"
                                    nAddWorked = True
                                ElseIf FieldType = "Drop Down Menu" Then

                                    Dim cmbEdit As New DataGridViewComboBoxColumn()
                                    cmbEdit.HeaderText = LabelName
                                    cmbEdit.Name = "cmb"
                                    Dim nFieldName As String = FL_Client.LoadFieldKey(lstIndex, 65172, "FieldName", -1)

                                    ' AddComboItems takes the options from a reference list, from
                                    ' the field's fixed DL_ list, or from existing tclientdetails
                                    ' values.
                                    AddComboItems(cmbEdit, FL_Client, nFieldName, "tclientdetails")
                                    DataGridView1.Columns.Add(cmbEdit)

                                    DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = nFieldName
                                    ColType(DataGridView1.Columns.Count - 1) = "[DropDownMenu]"
                                    nAddWorked = True

                                ElseIf FieldType = "Text Box" Or FieldType = "Date" Then
                                    ' Every text column gets the name "[TextBox]". Code finds
                                    ' columns by index or Tag, never by this name.
                                    DataGridView1.Columns.Add("[TextBox]", LabelName)
                                    DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = FL_Client.LoadFieldKey(lstIndex, 65172, "FieldName", -1)
                                    ColType(DataGridView1.Columns.Count - 1) = "[TextBox]"
                                    nAddWorked = True
                                    If FieldType = "Text Box" Then
                                        ColType(DataGridView1.Columns.Count - 1) = "[TextBox]"
                                    ElseIf FieldType = "Date" Then
                                        ' A Date field whose Format is "Time" is marked "[Time]".
                                        ' Other Date fields are marked "[Date]" and shown as
                                        ' dd/MM/yyyy.
                                        If Format = "Time" Then
                                            ColType(DataGridView1.Columns.Count - 1) = "[Time]"
                                        Else
                                            ColType(DataGridView1.Columns.Count - 1) = "[Date]"
                                            DataGridView1.Columns(DataGridView1.Columns.Count - 1).DefaultCellStyle.Format = "dd/MM/yyyy"
                                        End If
                                    End If
                                End If

                                If nAddWorked = True Then

                                    ' Columns labelled Mobile or Email count as mandatory whatever
                                    ' their Mandatory key says.
                                    If Mandatory = "True" Or LabelName = "Mobile" Or LabelName = "Email" Then
                                        ColMandatory(DataGridView1.Columns.Count - 1) = True
                                    Else
                                        ColMandatory(DataGridView1.Columns.Count - 1) = False
                                    End If
                                    ' Decimal and Total fields hold Double values shown with two
                                    ' decimals and right-aligned. For example, 1234.5 displays as
                                    ' 1,234.50 under a culture that uses comma grouping.
                                    If Format = "Decimal" Or Format = "Total" Then
                                        ColFormat(DataGridView1.Columns.Count - 1) = "(Decimal)"
                                        DataGridView1.Columns(DataGridView1.Columns.Count - 1).DefaultCellStyle.Format = "n2"
                                        DataGridView1.Columns(DataGridView1.Columns.Count - 1).ValueType = GetType(Double)
                                        DataGridView1.Columns(DataGridView1.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    ElseIf Format = "Name" Then
                                        ColFormat(DataGridView1.Columns.Count - 1) = "(Name)"
                                    ElseIf Format = "Numeric" Then
                                        ColFormat(DataGridView1.Columns.Count - 1) = "(Numeric)"
                                    End If

                                End If
                            End If
                        End If
                    Next di
                Next tri

            End If
        End If

        'Add The All Nulls:
        DataGridView1.Rows.Clear()
        ' With LoadTableOnly the grid ends with columns and no rows, ready for btnAddClient_Click
        ' to insert one.
        If LoadTableOnly = True Then Exit Sub

        Dim nRow As Integer = 0

        'Find all records in link_client
        Dim lstClientArray As List(Of Long) = New List(Of Long)

        ' A group id of 0 lists only the selected client. Otherwise every client_id linked to that
        ' group in tlink_client is listed.
        If SelectedGroupID = 0 Then
            lstClientArray.Add(SelectedClientID)
        Else
            SelQuery("SELECT * FROM tlink_client WHERE group_id='" & JStrL(SelectedGroupID) & "'", 0, 0, True)
            While slsGetRow(0)
                lstClientArray.Add(Val(InputGet("client_id", 0, False, 0)))
            End While
        End If
        'Add the details
        Dim TableQuery As String = ""
        ' Builds a column list from the Tags of columns 3 onward, each qualified with the table,
        ' for example "tclientdetails.id,tclientdetails.date,...". The list follows the grid
        ' order, so InputGet can later read each column by its Tag.
        For tcm = 3 To DataGridView1.Columns.Count - 1
            TableQuery += "tclientdetails." + DataGridView1.Columns(tcm).Tag
            If tcm < DataGridView1.Columns.Count - 1 Then
                TableQuery += ","
            End If
        Next

        For clientArrayIndex As Integer = 0 To lstClientArray.Count - 1
            ' Joins one client with its tlink_client rows. GROUP BY group_id gives one row per
            ' link group the client belongs to, and the gp1, ds1 and lt1 aliases feed columns 0 to
            ' 2.
            SelQuery("SELECT tlink_client.group_id as gp1, tlink_client.description as ds1, tlink_client.link_type as lt1," & _
                    TableQuery & " FROM tclientdetails,tlink_client WHERE tclientdetails.id=tlink_client.client_id AND tclientdetails.id='" & JStrL(lstClientArray(clientArrayIndex)) & "' GROUP BY tlink_client.group_id", 0, 0, True)
            ' Inserting rows raises RowEnter, so the highlight change is suppressed while the row
            ' is filled.
            ChangeSelectColor = False
            While slsGetRow(0)
                ' nRow never changes, so each new row is inserted at index 0 and filled there.
                ' Earlier rows move down, and the grid ends in the reverse of the query order.
                DataGridView1.Rows.Insert(0)
                DataGridView1.Rows(nRow).Cells(0).Value = InputGet("gp1", 0, False, 0)

                Dim cmb As DataGridViewComboBoxColumn = DataGridView1.Columns(1)
                Dim cmbValue As String = InputGet("ds1", 1, False, 0)
                ' AddCmbItem makes sure the value is among the column's items; a combo cell
                ' holding a value outside its items would raise DataError.
                AddCmbItem(cmb, cmbValue)
                DataGridView1.Rows(nRow).Cells(1).Value = cmbValue

                Dim cmb2 As DataGridViewComboBoxColumn = DataGridView1.Columns(2)
                Dim cmbValue2 As String = InputGet("lt1", 1, False, 0)
                AddCmbItem(cmb2, cmbValue2)
                DataGridView1.Rows(nRow).Cells(2).Value = cmbValue2

                For tcm = 3 To DataGridView1.Columns.Count - 1
                    ' IsEncryptedName gives the encryption mode InputGet needs for that column.
                    Dim DBField = InputGet(DataGridView1.Columns(tcm).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(tcm).Tag), False, 0)

                    If ColType(tcm) = "[CheckBox]" Then
                        ' Stored flags such as "1.00" give Val 1 and show as checked; anything
                        ' else shows unchecked.
                        If Val(DBField) = 1 Then
                            DataGridView1.Rows(nRow).Cells(tcm).Value = True
                        Else
                            DataGridView1.Rows(nRow).Cells(tcm).Value = False
                        End If
                    ElseIf ColType(tcm) = "[DropDownMenu]" Then
                        cmb = DataGridView1.Columns(tcm)
                        AddCmbItem(cmb, DBField)
                        DataGridView1.Rows(nRow).Cells(tcm).Value = DBField
                    Else
                        ' Only column 4 carries "[DateTime]" in this layout, so only Date Created
                        ' goes through DateTimeConvert.
                        If ColType(tcm) = "[DateTime]" Then DBField = DateTimeConvert(DBField)
                        DataGridView1.Rows(nRow).Cells(tcm).Value = DBField
                    End If
                Next
                ChangeSelectColor = True

                ' The row that belongs to the selected client becomes current. This assignment
                ' itself raises RowEnter.
                If (Val(DataGridView1.Rows(nRow).Cells(3).Value) = SelectedClientID) Then
                    DataGridView1.CurrentCell = DataGridView1(0, nRow)
                End If
            End While
        Next

    End Sub


    ''' <summary>
    ''' Fills DataGridView2 with records of the service chosen in cmbService for the client in row
    ''' RowIndex of DataGridView1, or with SessionList records when LoadSessionList is set. Columns
    ''' are rebuilt, with a fresh FL_Service, only when the service name differs from PrevService.
    ''' Rows are records owned by the client or shared with the client's link group.
    ''' </summary>
    Private Sub SelectServiceRecords(Optional ByVal RowIndex As Integer = -1)
        On Error Resume Next

        Dim nValue As String = ""
        Dim FieldType As String = ""
        Dim ServiceGroupID As Long
        ' Rows are cleared before any early exit, so an early return leaves an empty service grid.
        DataGridView2.Rows.Clear()
        If cmbService.Text.Length = 0 And LoadSessionList = False Then Exit Sub

        If DataGridView1.SelectedCells.Count = 0 And LoadSessionList = False And RowIndex < 0 Then
            MsgBox("Please Select Client")
            Exit Sub
        End If

        ' RowEnter comes before the selection moves to the entered row, so it hands on that row.
        If RowIndex < 0 Then RowIndex = DataGridView1.SelectedCells(0).RowIndex
        ' Column 3 of DataGridView1 holds the client id.
        SelectedClientID = Val(DataGridView1.Rows(RowIndex).Cells(3).Value)

        ' Finds the chosen name among the combo items and takes the idcode at the same index from
        ' dServiceIDCode. If the text matches no item, nValue stays empty.
        For i As Integer = 0 To cmbService.Items.Count - 1
            If cmbService.Text = cmbService.Items(i) Then
                nValue = dServiceIDCode(i)
                ServiceIDCode = nValue
            End If
        Next

        ' For a session list, the table comes from SessionListIDcode. The combo text is set to
        ' that form's name, which then drives the rebuild check below.
        If LoadSessionList = True Then
            nValue = SessionListIDcode
            SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt(nValue, 2, False) & "'", 0, 0, True)
            While slsGetRow(0)
                cmbService.Text = InputGet("formname", 2, False, 0)
            End While
        End If

        ' The five fixed columns are 0 Case ID (group_id), 1 Record ID (id), 2 Client ID, 3 Client
        ' Name and 4 Date Created. SaveServices and SelectClientRecords depend on these positions.
        If cmbService.Text <> PrevService Then
            PrevService = cmbService.Text
            DataGridView2.Columns.Clear()
            FL_Service = New CustomForm

            DataGridView2.Columns.Add("", "Case ID")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "group_id"
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True

            DataGridView2.Columns.Add("", "Record ID")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "id"
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True
            DataGridView2.Columns.Add("", "Client ID")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "client_id"
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True
            DataGridView2.Columns.Add("", "Client Name")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "client_name"
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True
            DataGridView2.Columns.Add("", "Date Created")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "date"
            Dim AllNull As Boolean = False

            ' Both slots are closed before slot 0 is reused for the tform query.
            InputCloseSelect(6)
            InputCloseSelect(0)
            ' Form names are stored encrypted, so the combo text is encrypted before matching.
            ' SqlText then doubles any quote in it.
            SelQuery("SELECT * FROM tform WHERE formname='" & SqlText(InputEncrypt(cmbService.Text, 2, False)) & "'", 0, 0, True)
            While slsGetRow(0)
                ' nValue becomes this form's idcode, which is used below as the table to read
                ' records from.
                nValue = InputGet("idcode", 2, False, 0)

                FL_Service.LoadData(InputGet("data", 2, True, 0))

                ' glbFTGroup controls whether records of this service can be added to an existing
                ' group.
                If GetBool(FL_Service.LoadFieldKey(-1, 62970, "glbFTGroup", -1)) = True Then
                    btnAddToGroup.Enabled = True
                Else
                    btnAddToGroup.Enabled = False
                End If

                Dim nFieldCount As Integer = FL_Service.LoadFieldKey(-1, 21230, "glbField_Count", -1)
                ' The +5 covers the five fixed columns. For example, 10 fields give slots 0 to 15.
                ReDim ColServiceType(nFieldCount + 5)
                ReDim ColServiceFormat(nFieldCount + 5)
                ReDim ColServiceVisibleIf(nFieldCount + 5)

                ' The "id" columns are copied as plain text when loading. Column 4 goes through
                ' ReturnDateTime.
                ColServiceType(0) = "id"
                ColServiceType(1) = "id"
                ColServiceType(2) = "id"
                ColServiceType(3) = "id"
                ColServiceType(4) = "[DateTime]"

                If FL_Service.LoadFieldKey(-1, 33439, "glbShowGrid", -1) <> "1" Then
                    For tri = 0 To 1
                        If tri = 1 Then
                            AllNull = True
                        End If
                        Dim startOrder As Integer
                        Dim endOrder As Integer
                        Dim maxOrder As Integer
                        FL_Service.FindMinMaxOrder(startOrder, endOrder, AllNull, maxOrder)

                        For di As Integer = endOrder To 0 Step -1
                            Dim lstIndex As Integer = FL_Service.FindIndexFromOrder(di, AllNull, nFieldCount)

                            If lstIndex <> -1000000 Then
                                ' Unlike the client grid, service fields are not filtered by
                                ' glbClientFilter; only deleted fields are skipped.
                                If Val(FL_Service.LoadFieldKey(lstIndex, 29405, "FieldDelete", -1)) = 0 Then
                                    FieldType = FL_Service.LoadFieldKey(lstIndex, 4725, "FieldType", -1)
                                    Dim LabelName As String = FL_Service.LoadFieldKey(lstIndex, 23645, "LabelName", -1)
                                    Dim FieldName As String = FL_Service.LoadFieldKey(lstIndex, 65172, "FieldName", -1)
                                    Dim Format As String = FL_Service.LoadFieldKey(lstIndex, 60411, "Format", -1)
                                    Dim nAddWorked As Boolean = False
                                    If FieldType = "Check Box" Or FieldType = "Start Group" Then
                                        Dim cmbCheckColumnName As New DataGridViewCheckBoxColumn()
                                        cmbCheckColumnName.HeaderText = LabelName
                                        DataGridView2.Columns.Add(cmbCheckColumnName)
                                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = FieldName
                                        ColServiceType(DataGridView2.Columns.Count - 1) = "[CheckBox]"
                                        nAddWorked = True
                                    ElseIf FieldType = "Drop Down Menu" Then
                                        Dim cmbEdit As New DataGridViewComboBoxColumn()
                                        cmbEdit.HeaderText = LabelName
                                        cmbEdit.Name = "cmb"

                                        ' Special field types are tried first. A column still
                                        ' empty afterwards gets its items from AddComboItems.
                                        SetFieldType(ServiceIDCode, FL_Service, FieldName, cmbEdit)
                                        If cmbEdit.Items.Count = 0 Then
                                            AddComboItems(cmbEdit, FL_Service, FieldName, ServiceIDCode)
                                        End If

                                        DataGridView2.Columns.Add(cmbEdit)

                                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = FieldName
                                        ColServiceType(DataGridView2.Columns.Count - 1) = "[DropDownMenu]"
                                        nAddWorked = True
                                    ElseIf FieldType = "Text Box" Or FieldType = "Date" Then
                                        DataGridView2.Columns.Add("[TextBox]", LabelName)
                                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = FieldName
                                        If FieldType = "Text Box" Then
                                            ColServiceType(DataGridView2.Columns.Count - 1) = "[TextBox]"
                                        ElseIf FieldType = "Date" Then
                                            If Format = "Time" Then
                                                ColServiceType(DataGridView2.Columns.Count - 1) = "[Time]"
                                            Else
                                                ColServiceType(DataGridView2.Columns.Count - 1) = "[Date]"
                                                DataGridView2.Columns(DataGridView2.Columns.Count - 1).DefaultCellStyle.Format = "dd/MM/yyyy"
                                            End If
                                        End If
                                        nAddWorked = True
                                    End If

                                    If nAddWorked = True Then
                                        If Format = "Decimal" Or Format = "Total" Then
                                            ColServiceFormat(DataGridView2.Columns.Count - 1) = "(Decimal)"
                                            DataGridView2.Columns(DataGridView2.Columns.Count - 1).DefaultCellStyle.Format = "n2"
                                            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ValueType = GetType(Double)
                                            DataGridView2.Columns(DataGridView2.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                        ElseIf Format = "Name" Then
                                            ColServiceFormat(DataGridView2.Columns.Count - 1) = "(Name)"
                                        ElseIf Format = "Numeric" Then
                                            ColServiceFormat(DataGridView2.Columns.Count - 1) = "(Numeric)"
                                        End If
                                        ' Each built column records its field's VisibleIf key at
                                        ' the column's index.
                                        ColServiceVisibleIf(DataGridView2.Columns.Count - 1) = FL_Service.LoadFieldKey(lstIndex, 18711, "VisibleIf", -1)
                                    End If

                                End If

                            End If

                        Next di
                    Next tri

                End If
            End While

        End If

        ' Gets the client's link group as nSID. Records whose shared_id equals it are listed
        ' alongside the client's own records.
        Dim nSID As Long = frmRelatedClients.GetLinkGroup(SelectedClientID, ServiceGroupID)
        ' nValue holds either the combo lookup result or the idcode from the rebuild query; a
        ' session list overrides it just below.
        ServiceIDCode = nValue
        Dim nRow As Integer = 0
        If LoadSessionList = True Then
            ServiceIDCode = SessionListIDcode
            ' SessionList is a complete WHERE condition and is used as given.
            SelQuery("SELECT * FROM " & SessionListIDcode & " WHERE " & SessionList, 0, 0, True)
        Else
            ' Lists records shared with the client's link group or owned directly by the client.
            SelQuery("SELECT * FROM " & nValue & " WHERE shared_id='" & JStrL(nSID) & "' OR client_id='" & JStrL(SelectedClientID) & "'", 0, 0, True)
        End If
        While slsGetRow(0)

            ' Same insert-at-top pattern as the client grid: nRow stays 0, so rows end in the
            ' reverse of query order.
            DataGridView2.Rows.Insert(0)
            For i = 0 To DataGridView2.Columns.Count - 1
                Dim DBField As String
                ' The Client Name cell is looked up from the Client ID in the column just before
                ' it. It joins two fixed tclientdetails fields with a space and uses slot 1, so
                ' the slot 0 record loop stays open.
                If DataGridView2.Columns(i).Tag = "client_name" Then
                    SelQuery("SELECT * FROM tclientdetails WHERE id='" & JStrL(CLng(DataGridView2.Rows(nRow).Cells(i - 1).Value)) & "' ", 1, 0, True)
                    While slsGetRow(1)
                        DBField = InputGet("f_c4f58ac347409", 1, False, 1) & " " & InputGet("f_c4f58b67f8629", 1, False, 1)
                    End While
                Else
                    ' Every other column is read from the current record by its Tag, with that
                    ' column's encryption mode.
                    DBField = InputGet(DataGridView2.Columns(i).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(i).Tag), False, 0)
                End If

                If ColServiceType(i) = "[CheckBox]" Then
                    If Val(DBField) = 1 Then
                        DataGridView2.Rows(nRow).Cells(i).Value = True
                    Else
                        DataGridView2.Rows(nRow).Cells(i).Value = False
                    End If
                ElseIf ColServiceType(i) = "[DropDownMenu]" Then
                    Dim cmb As DataGridViewComboBoxColumn = DataGridView2.Columns(i)
                    AddCmbItem(cmb, DBField)
                    DataGridView2.Rows(nRow).Cells(i).Value = DBField
                ElseIf ColServiceType(i) = "[DateTime]" Or ColServiceType(i) = "[Date]" Then
                    ' Date and DateTime values both go through ReturnDateTime before they reach
                    ' the cell.
                    DataGridView2.Rows(nRow).Cells(i).Value = ReturnDateTime(DBField)
                Else
                    DataGridView2.Rows(nRow).Cells(i).Value = DBField
                End If
            Next

        End While

    End Sub

    ''' <summary>
    ''' Shows the current row counts of both grids in their labels.
    ''' </summary>
    Public Sub UpdateCount()
        On Error Resume Next

        lblClientCount.Text = "Client Records = " & JStrL(DataGridView1.Rows.Count)
        lblServiceCount.Text = "Service Records = " & JStrL(DataGridView2.Rows.Count)
    End Sub

    ''' <summary>
    ''' Checks DataGridView1 before the form closes and may cancel the close. Clearing CurrentCell
    ''' ends any edit in progress, so its CellEndEdit save runs first. Mandatory fields must then be
    ''' non-empty. Next, each row's address values go through LookUpAddress, and ClientList is
    ''' built. Last, mandatory drop-downs must hold listed values.
    ''' </summary>
    Private Sub frmEditMode_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DataGridView1.CurrentCell = Nothing
        DataGridView2.CurrentCell = Nothing
        Dim nAddressCol As Integer
        Dim nStateCol As Integer
        Dim nPostCol As Integer


        For i = 0 To DataGridView1.ColumnCount - 1
            If DataGridView1.Columns(i).Visible = True Then
                Dim nClientIndex As Long = FL_Client.GetIndex(DataGridView1.Columns(i).Tag)

                If nClientIndex <> -1 Then
                    ' Runs only for visible columns whose field is marked Mandatory. The first
                    ' empty cell found shows a message and stops the close.
                    If FL_Client.LoadFieldKey(nClientIndex, 7804, "Mandatory", -1) = True Then
                        For r = 0 To DataGridView1.Rows.Count - 1
                            ' Len of an unset cell value is 0, so never-filled cells count as
                            ' empty.
                            If Len(DataGridView1.Rows(r).Cells(i).Value) = 0 Then
                                MsgBox("Please fill in " & DataGridView1.Columns(i).HeaderText)
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ' Finds the three columns, by these fixed field tags, that feed LookUpAddress as
        ' nAddressCol, nStateCol and nPostCol.
        For i = 0 To DataGridView1.ColumnCount - 1
            If DataGridView1.Columns(i).Tag = "f_c4f590e37f1e9" Then
                nAddressCol = i
            End If
            If DataGridView1.Columns(i).Tag = "f_c4f591195a3a9" Then
                nStateCol = i
            End If
            If DataGridView1.Columns(i).Tag = "f_c4f591d3057a9" Then
                nPostCol = i
            End If
        Next

        ClientList = ""
        For r = 0 To DataGridView1.Rows.Count - 1
            Dim TmpPost As String = DataGridView1.Rows(r).Cells(nPostCol).Value
            Dim TmpState As String = DataGridView1.Rows(r).Cells(nStateCol).Value
            Dim TmpAddress As String = DataGridView1.Rows(r).Cells(nAddressCol).Value
            Dim aRes As Boolean

            ' On a False result, the three locals are written back to the row and saved with the
            ' row tagged "S". The close is then cancelled so the user can check the change.
            aRes = LookUpAddress(TmpPost, TmpState, TmpAddress)
            If aRes = False Then
                DataGridView1.Rows(r).Tag = "S"

                ' The returned values are added to the combo items before assignment so the cells
                ' accept them.
                Dim cmb As DataGridViewComboBoxColumn = DataGridView1.Columns(nStateCol)
                If cmb.Items.Contains(TmpState) = False Then cmb.Items.Add(TmpState)
                Dim cmb2 As DataGridViewComboBoxColumn = DataGridView1.Columns(nAddressCol)
                If cmb2.Items.Contains(TmpAddress) = False Then cmb2.Items.Add(TmpAddress)
                DataGridView1.Rows(r).Cells(nPostCol).Value = TmpPost
                DataGridView1.Rows(r).Cells(nStateCol).Value = TmpState
                DataGridView1.Rows(r).Cells(nAddressCol).Value = TmpAddress
                ' Repaints and pumps messages so the grid shows the new values before the modal
                ' message box appears.
                DataGridView1.Refresh()
                DataGridView1.Update()
                Application.DoEvents()
                MsgBox("The Address has been corrected, please check the correction.")
                Save(nPostCol, r)
                Save(nStateCol, r)
                Save(nAddressCol, r)

                e.Cancel = True
                Exit Sub
            End If

            ' Each accepted row adds its bracketed client id. The list only reaches the end when
            ' no row needed address changes.
            If ClientList.Length > 0 Then ClientList += ","
            ClientList += "[" & DataGridView1.Rows(r).Cells(3).Value.ToString & "]"

        Next

        ' Second pass: each mandatory drop-down column must hold a value that appears among its
        ' items.
        For i = 0 To DataGridView1.ColumnCount - 1
            If (i <> nAddressCol Or i <> nPostCol Or i <> nStateCol) AndAlso DataGridView1.Columns(i).Visible Then
                Dim nClientIndex As Long = FL_Client.GetIndex(DataGridView1.Columns(i).Tag)

                If nClientIndex <> -1 Then
                    If FL_Client.LoadFieldKey(nClientIndex, 7804, "Mandatory", -1) = True And ColType(i) = "[DropDownMenu]" Then
                        For r = 0 To DataGridView1.Rows.Count - 1
                            ' The nAddressCol and nStateCol columns are excluded here, since their
                            ' items may just have been extended above.
                            If i <> nAddressCol And i <> nStateCol And FindCmbOption(CType(DataGridView1.Columns(i), System.Windows.Forms.DataGridViewComboBoxColumn), DataGridView1.Rows(r).Cells(i).Value) = False Then
                                MsgBox("Please Correct Drop Down Selection at " & DataGridView1.Columns(i).HeaderText)
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Scans the column's items in order and returns True on the first one equal to FindItem. It
    ''' returns False when none match, including when the list is empty.
    ''' </summary>
    Public Function FindCmbOption(ByVal cmb As DataGridViewComboBoxColumn, ByVal FindItem As String)

        'return true if found
        For i2 = 0 To cmb.Items.Count - 1
            If cmb.Items(i2) = FindItem Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Re-enables the two frmMain timers; LoadFromFind disables TimerKeyboard while this form is in
    ''' use.
    ''' </summary>
    Private Sub frmEditMode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        On Error Resume Next

        frmMain.TimerKeyboard.Enabled = True
        frmMain.TimerCheckCalendar.Enabled = True
    End Sub

    ''' <summary>
    ''' Replaces the combo's items with the service type names of the OutletActivity whose ID
    ''' matches. It stops at the first match. An unknown ActivityID leaves the combo empty.
    ''' </summary>
    Public Sub ServiceTypeDropDown(ByRef combo As DataGridViewComboBoxColumn, ActivityID As Long)
        combo.Items.Clear()
        For Each OA As OutletActivity In OutletActivityList
            If OA.ID = ActivityID Then
                For Each svt As ServiceType In OA.ServiceList
                    AddCmbItem(combo, svt.Name)
                Next
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the form from frmFind.lvResults. It resets the column caches, loads FL_Client and
    ''' fills cmbService. For tclientdetails results it sets Mode 1 and calls FillClient. For any
    ''' other gEditTable it sets Mode 2 and builds the service grid directly from the result
    ''' columns, then locks cmbService to that service. The result list is cleared at the end.
    ''' </summary>
    Sub LoadFromFind()
        On Error Resume Next

        ResetAutoLogout()
        ShowWaitMessage("Loading Records, please wait...", True, "")
        ' Resetting both caches forces the next client or service selection to rebuild its
        ' columns.
        PrevClientFilter = 0
        PrevService = ""

        frmMain.TimerKeyboard.Enabled = False
        SelectedClientID = -1
        ServiceIDCode = ""
        cmbService.Text = ""
        DataGridView1.Columns.Clear()
        DataGridView1.Rows.Clear()
        DataGridView2.Columns.Clear()
        DataGridView2.Rows.Clear()
        FL_Client = New CustomForm
        SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt("tclientdetails", 2, False) & "'", 0, 0, True)
        While slsGetRow(0)
            FL_Client.LoadData(InputGet("data", 2, True, 0))
        End While

        DataGridView1.AllowUserToAddRows = False
        DataGridView2.AllowUserToAddRows = False
        DataGridView1.MultiSelect = False
        DataGridView2.MultiSelect = False

        cmbService.Enabled = True
        AddDropDownMenu()

        If gEditTable = "tclientdetails" Then
            FillClient()
            Mode = 1
            ' With no client rows, the client columns are still built so btnAddClient_Click has a
            ' layout to insert into.
            If DataGridView1.Rows.Count = 0 Then
                SelectClientRecords(True)
            End If

        ElseIf gEditTable.Length > 0 Then
            Mode = 2
            ServiceIDCode = gEditTable
            ' With no result rows, the wait message is hidden and both grids stay empty.
            If frmFind.lvResults.Items.Count = 0 Then
                ShowWaitMessage("", False, "")
                Exit Sub
            End If

            FL_Service = New CustomForm
            SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt(ServiceIDCode, 2, False) & "'", 0, 0, True)
            While slsGetRow(0)
                FL_Service.LoadData(InputGet("data", 2, True, 0))
            End While

            If GetBool(FL_Service.LoadFieldKey(-1, 62970, "glbFTGroup", -1)) = True Then
                btnAddToGroup.Enabled = True
            Else
                btnAddToGroup.Enabled = False
            End If

            DataGridView2.Columns.Clear()
            DataGridView2.Rows.Clear()
            ' Results column t maps to grid column t + 2. For example, 8 result columns give grid
            ' columns 4 to 9 for results 2 to 7, inside slots 0 to 10.
            ReDim ColServiceType(frmFind.lvResults.Columns.Count + 2)
            ReDim ColServiceFormat(frmFind.lvResults.Columns.Count + 2)

            ' The four fixed columns are 0 Case ID, 1 Record ID, 2 Client ID and 3 a service type
            ' combo. Result columns 0 and 1 are read as row keys below rather than shown as
            ' columns.
            DataGridView2.Columns.Add("group_id", "Case ID")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "group_id"
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True
            ColServiceType(0) = "id"

            DataGridView2.Columns.Add("id", "Record ID")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "id"
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True
            ColServiceType(1) = "id"

            DataGridView2.Columns.Add("client_id", "Client ID")
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = True
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "client_id"
            ColServiceType(2) = "id"

            Dim ResColumn As Boolean = False
            Dim cmbEdit As New DataGridViewComboBoxColumn()
            cmbEdit.HeaderText = "DSS Service Type"
            cmbEdit.Name = "cmb"
            DataGridView2.Columns.Add(cmbEdit)
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).ReadOnly = False
            ' Column 3's Tag is dss_service. SaveServices turns its text back into an id using the
            ' activity id kept in the cell's Tag.
            DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = "dss_service"
            ColServiceType(3) = "[DropDownMenu]"

            Dim dActivityID As Long
            Dim dSvtID As Long

            For t = 2 To frmFind.lvResults.Columns.Count - 1
                Dim d2 As ColumnHeader = frmFind.lvResults.Columns(t)
                ' Header tags have the form "[Type](Format)field". For "[Date](Numeric)visit",
                ' FieldType is "[Date]" (up to the first "]"), FieldFormat is "(Numeric)" (from
                ' "(" at 7 to ")" at 15, length 9) and Tag is "visit".
                Dim Tag = Mid(d2.Tag, InStr(d2.Tag, ")") + 1)
                Dim FieldType As String = Mid(d2.Tag, 1, InStr(d2.Tag, "]"))
                Dim FieldFormat As String = Mid(d2.Tag, InStr(d2.Tag, "("), InStr(d2.Tag, ")") - InStr(d2.Tag, "(") + 1)
                ' The format is stored at the shifted index straight away; the block after the
                ' type branches stores recognised formats again by column count.
                ColServiceFormat(t + 2) = FieldFormat
                ResColumn = False
                ' DateTime fields get a column named "[Date]" but keep the "[DateTime]" marker,
                ' which SaveServices uses to pick format type 0.
                If FieldType = "[DateTime]" Then
                    ColServiceType(t + 2) = "[DateTime]"
                    DataGridView2.Columns.Add("[Date]", frmFind.lvResults.Columns(t).Text)
                    DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = Tag
                    ResColumn = True
                ElseIf FieldType = "[CheckBox]" Then
                    Dim nCheckCol As New DataGridViewCheckBoxColumn()
                    nCheckCol.Name = Mid(d2.Tag, 10)
                    ColServiceType(t + 2) = "[CheckBox]"
                    nCheckCol.HeaderText = frmFind.lvResults.Columns(t).Text
                    DataGridView2.Columns.Add(nCheckCol)
                    DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = Tag
                    ResColumn = True
                ElseIf FieldType = "[DropDownMenu]" Then

                    Dim cmbEdit2 As New DataGridViewComboBoxColumn()
                    cmbEdit2.HeaderText = frmFind.lvResults.Columns(t).Text
                    cmbEdit2.Name = "cmb"

                    ' Same order as in SelectServiceRecords: special field types first, then the
                    ' generic option sources if the column is still empty.
                    SetFieldType(ServiceIDCode, FL_Service, Tag, cmbEdit2)
                    If cmbEdit2.Items.Count = 0 Then
                        AddComboItems(cmbEdit2, FL_Service, Tag, ServiceIDCode)
                    End If

                    DataGridView2.Columns.Add(cmbEdit2)
                    DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = Tag
                    ColServiceType(t + 2) = "[DropDownMenu]"
                    ResColumn = True
                Else
                    DataGridView2.Columns.Add("[TextBox]", frmFind.lvResults.Columns(t).Text)
                    DataGridView2.Columns(DataGridView2.Columns.Count - 1).Tag = Tag
                    If FieldType = "[TextBox]" Then
                        ColServiceType(DataGridView2.Columns.Count - 1) = "[TextBox]"
                        ColServiceType(t + 2) = FieldType
                    ElseIf FieldType = "[Time]" Then
                        ColServiceType(DataGridView2.Columns.Count - 1) = "[Time]"
                        ColServiceType(t + 2) = FieldType
                    Else
                        ColServiceType(DataGridView2.Columns.Count - 1) = "[Date]"
                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).DefaultCellStyle.Format = "dd/MM/yyyy"
                        ColServiceType(t + 2) = FieldType
                    End If
                    ResColumn = True
                End If
                If ResColumn Then
                    If FieldFormat = "(Decimal)" Then
                        ColServiceFormat(DataGridView2.Columns.Count - 1) = "(Decimal)"
                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).DefaultCellStyle.Format = "n2"
                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).ValueType = GetType(Double)
                        DataGridView2.Columns(DataGridView2.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ElseIf FieldFormat = "(Name)" Then
                        ColServiceFormat(DataGridView2.Columns.Count - 1) = "(Name)"
                    ElseIf FieldFormat = "(Numeric)" Then
                        ColServiceFormat(DataGridView2.Columns.Count - 1) = "(Numeric)"
                    End If
                End If

            Next

            ' Activity ids already loaded into column 3, so that ServiceTypeDropDown runs once per
            ' distinct activity.
            Dim ActivityIDList As New List(Of Long)
            For y = 0 To frmFind.lvResults.Items.Count - 1
                ' SubItems(1).Text becomes Case ID and SubItems(0).Text becomes Client ID, while
                ' the Record ID comes from SubItems(0).Tag. The Client ID cell's Tag receives
                ' SubItems(1).Tag, which SelectClientRecords later reads as the link group.
                DataGridView2.Rows.Add("")
                DataGridView2.Rows(y).Cells(0).Value = frmFind.lvResults.Items(y).SubItems(1).Text
                DataGridView2.Rows(y).Cells(2).Value = frmFind.lvResults.Items(y).SubItems(0).Text
                DataGridView2.Rows(y).Cells(1).Value = frmFind.lvResults.Items(y).SubItems(0).Tag
                DataGridView2.Rows(y).Cells(2).Tag = frmFind.lvResults.Items(y).SubItems(1).Tag

                ' SubItems(2).Tag holds an activity id and a service type id separated by a space.
                ' For example, "7 3" gives activity 7 and type 3. Other shapes, or activity 0,
                ' leave column 3 blank.
                Dim ActivityText() As String = frmFind.lvResults.Items(y).SubItems(2).Tag.ToString().Split(" ")
                If ActivityText.Length = 2 Then
                    dActivityID = Val(ActivityText(0))
                    dSvtID = Val(ActivityText(1))
                    If dActivityID <> 0 Then
                        If ActivityIDList.Contains(dActivityID) = False Then
                            Dim cmb3 As DataGridViewComboBoxColumn = DataGridView2.Columns(3)
                            ServiceTypeDropDown(cmb3, dActivityID)
                            ActivityIDList.Add(dActivityID)
                        End If
                        ' The cell shows the text from GetServiceActivity and keeps the activity
                        ' id in its Tag. SaveServices needs that Tag to map the text back to an
                        ' id.
                        DataGridView2.Rows(y).Cells(3).Value = GetServiceActivity(dActivityID, dSvtID)
                        DataGridView2.Rows(y).Cells(3).Tag = dActivityID
                    End If
                End If

                ' Copies the values using the same t + 2 shift as the columns.
                For i = 2 To frmFind.lvResults.Columns.Count - 1
                    If ColServiceType(i + 2) = "[CheckBox]" Then
                        If Val(frmFind.lvResults.Items(y).SubItems(i).Text) = 1 Then
                            DataGridView2.Rows(y).Cells(i + 2).Value = True
                        Else
                            DataGridView2.Rows(y).Cells(i + 2).Value = False
                        End If
                    ElseIf ColServiceType(i + 2) = "[DropDownMenu]" Then
                        Dim cmb As DataGridViewComboBoxColumn = DataGridView2.Columns(i + 2)
                        AddCmbItem(cmb, frmFind.lvResults.Items(y).SubItems(i).Text)
                        DataGridView2.Rows(y).Cells(i + 2).Value = frmFind.lvResults.Items(y).SubItems(i).Text
                    ElseIf ColServiceType(i + 2) = "[DateTime]" Or ColServiceType(i + 2) = "[Date]" Then
                        DataGridView2.Rows(y).Cells(i + 2).Value = ReturnDateTime(frmFind.lvResults.Items(y).SubItems(i).Text)
                    Else
                        DataGridView2.Rows(y).Cells(i + 2).Value = frmFind.lvResults.Items(y).SubItems(i).Text
                    End If
                Next
            Next

            ' Selects the combo item whose idcode matches gEditTable, then disables the combo so
            ' the service cannot be switched while editing these results.
            For i = 0 To cmbService.Items.Count - 1
                If gEditTable = dServiceIDCode(i) Then
                    cmbService.Text = cmbService.Items(i)
                End If
            Next
            cmbService.Enabled = False
        End If

        ' Clears both the items and the columns of the search results once they have been copied.
        frmFind.lvResults.Clear()

        ShowWaitMessage("", False, "")
        UpdateCount()
    End Sub

    ''' <summary>
    ''' Three start-up paths. A session list shows the service panel and loads it straight away.
    ''' Add-client mode hides the service panel. Otherwise the grids are loaded from the search
    ''' results and the merge and related-client buttons are shown.
    ''' </summary>
    Private Sub frmEditMode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If LoadSessionList = True Then
            SplitContainer1.Panel2.Show()
            SelectServiceRecords()
            btnMergeClients.Visible = False
            btnAddRelatedClient.Visible = False
        ElseIf ModeAddClient = 1 Then
            SplitContainer1.Panel2.Hide()
            btnMergeClients.Visible = False
            btnAddRelatedClient.Visible = False
        Else
            LoadFromFind()
            SplitContainer1.Panel2.Show()
            btnMergeClients.Visible = True
            btnAddRelatedClient.Visible = True
        End If
        DataGridView1.AllowUserToAddRows = False
        DataGridView2.AllowUserToAddRows = False
    End Sub

    ''' <summary>
    ''' Fills a combo column for field FieldName. A non-empty DSS_RefFieldName other than "0" hands
    ''' the work to DSSDropDownCombo. Otherwise the field's own list DL_ 0 to DL_Count-1 is used. If
    ''' that list is empty and the field is not FixedList, AutoFillD supplies values from nTable.
    ''' </summary>
    Public Sub AddComboItems(ByRef cmb As DataGridViewComboBoxColumn, ByVal FL As CustomForm, ByVal FieldName As String, ByVal nTable As String)
        On Error Resume Next

        Dim idxField As Integer = FL.FindField(FieldName)
        cmb.Items.Clear()
        Dim RefDropDownType As String = FL.LoadFieldKey(idxField, 11238, "DSS_RefFieldName", -1)
        Dim RefFieldType As String = FL.LoadFieldKey(idxField, 50951, "DSS_RefFieldType", -1)

        If RefDropDownType.Length > 0 And RefDropDownType <> "0" Then
            DSSDropDownCombo(cmb, RefDropDownType, RefFieldType, 0)
        Else
            ' For example, DL_Count 3 reads the DL_ key at indexes 0, 1 and 2.
            Dim idx As Long = FL.LoadFieldKey(idxField, 38117, "DL_Count", -1)
            For i = 0 To idx - 1
                cmb.Items.Add(FL.LoadFieldKey(idxField, 8918, "DL_", CInt(i)))
            Next

            If FL.LoadFieldKey(idxField, 3490, "FixedList", -1) = False And idx = 0 Then
                AutoFillD(cmb, nTable, FieldName, FL.IsEncrypted(idxField), False)
            End If
            InputCloseSelect(6)
        End If
    End Sub

    ''' <summary>
    ''' Parses nValue into Cell using the current culture. If parsing fails, the error is skipped
    ''' and Cell keeps its earlier value.
    ''' </summary>
    Public Sub AssignDate(ByRef Cell As Object, ByVal nValue As String)
        On Error Resume Next
        Cell = DateTime.Parse(nValue)
    End Sub

    ''' <summary>
    ''' Builds DataGridView1 from client search results. Three fixed link columns come first, then
    ''' one column per result column at index t + 3, so result column 0 lands in column 3, the
    ''' client id position Save expects. Each row then gets its link details, rows are sorted by
    ''' column 0, and rows are shaded in alternating bands by group.
    ''' </summary>
    Public Sub FillClient()
        On Error Resume Next

        DataGridView1.Columns.Clear()
        DataGridView1.Rows.Clear()
        Dim RecordTotal As Integer = 3
        ' For example, 6 result columns give slots 0 to 9 and grid columns 0 to 8.
        ReDim ColType(frmFind.lvResults.Columns.Count + RecordTotal)
        ReDim ColFormat(frmFind.lvResults.Columns.Count + RecordTotal)
        DataGridView1.Columns.Add("", "Related Group ID")

        Dim cmbEdit As New DataGridViewComboBoxColumn
        cmbEdit.Name = "Relationship"
        AutoFillD(cmbEdit, "tlink_client", "description", 1, False)
        DataGridView1.Columns.Add(cmbEdit)

        Dim cmbEdit2 As New DataGridViewComboBoxColumn
        cmbEdit2.Name = "Type"
        cmbEdit2.Items.Add("Single")
        cmbEdit2.Items.Add("Partner")
        cmbEdit2.Items.Add("Dependent")
        DataGridView1.Columns.Add(cmbEdit2)

        Dim ResColumn As Boolean = False
        ColType(1) = "[DropDownMenu]"
        ColType(2) = "[DropDownMenu]"
        Dim FieldType As String

        For t = 0 To frmFind.lvResults.Columns.Count - 1
            Dim d2 As ColumnHeader = frmFind.lvResults.Columns(t)
            ' Parses the header tag the same way as LoadFromFind: type up to "]", format in
            ' parentheses, field name after ")".
            Dim Tag As String = Mid(d2.Tag, InStr(d2.Tag, ")") + 1)
            FieldType = Mid(d2.Tag, 1, InStr(d2.Tag, "]"))
            Dim FieldFormat As String = Mid(d2.Tag, InStr(d2.Tag, "("), InStr(d2.Tag, ")") - InStr(d2.Tag, "(") + 1)
            ColFormat(t + 3) = FieldFormat
            ResColumn = False
            If FieldType = "[DateTime]" Then
                ColType(t + 3) = "[DateTime]"
                DataGridView1.Columns.Add(Mid(d2.Tag, 11), frmFind.lvResults.Columns(t).Text)
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = Tag
                ResColumn = True
            ElseIf FieldType = "[Date]" Then
                ColType(t + 3) = "[Date]"
                DataGridView1.Columns.Add(Mid(d2.Tag, 7), frmFind.lvResults.Columns(t).Text)
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = Tag
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).DefaultCellStyle.Format = "dd/MM/yyyy"
                ResColumn = True
            ElseIf FieldType = "[Time]" Then
                ColType(t + 3) = "[Time]"
                DataGridView1.Columns.Add(Mid(d2.Tag, 7), frmFind.lvResults.Columns(t).Text)
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = Tag
                ResColumn = True
            ElseIf FieldType = "[CheckBox]" Then
                Dim nCheckCol As New DataGridViewCheckBoxColumn()
                nCheckCol.Name = Mid(d2.Tag, 10)
                ColType(t + 3) = "[CheckBox]"
                nCheckCol.HeaderText = frmFind.lvResults.Columns(t).Text
                DataGridView1.Columns.Add(nCheckCol)
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = Tag
                ResColumn = True
            ElseIf FieldType = "[DropDownMenu]" Then
                Dim cmbEdit3 As New DataGridViewComboBoxColumn()
                cmbEdit3.HeaderText = frmFind.lvResults.Columns(t).Text
                cmbEdit3.Name = "cmb"
                ColType(t + 3) = "[DropDownMenu]"
                AddComboItems(cmbEdit3, FL_Client, Tag, "tclientdetails")
                DataGridView1.Columns.Add(cmbEdit3)
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = Tag
                ResColumn = True
            Else
                DataGridView1.Columns.Add("[TextBox]", frmFind.lvResults.Columns(t).Text)
                DataGridView1.Columns(DataGridView1.Columns.Count - 1).Tag = Tag
                ColType(t + 3) = "[TextBox]"
                ResColumn = True
            End If
            If ResColumn = True Then
                ' Decimal columns hold Double values shown with two decimals and right-aligned.
                If FieldFormat = "(Decimal)" Then
                    ColFormat(DataGridView1.Columns.Count - 1) = "(Decimal)"
                    DataGridView1.Columns(DataGridView1.Columns.Count - 1).DefaultCellStyle.Format = "n2"
                    DataGridView1.Columns(DataGridView1.Columns.Count - 1).ValueType = GetType(Double)
                    DataGridView1.Columns(DataGridView1.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ElseIf FieldFormat = "Name" Then
                    ColFormat(DataGridView1.Columns.Count - 1) = "(Name)"
                ElseIf FieldFormat = "Numeric" Then
                    ColFormat(DataGridView1.Columns.Count - 1) = "(Numeric)"
                End If
            End If

        Next
        Dim nRelated As String = ""
        Dim nDescription As String = ""
        Dim nType As String = ""
        For i = 0 To frmFind.lvResults.Items.Count - 1
            DataGridView1.Rows.Add("")
            For y As Integer = 0 To frmFind.lvResults.Columns.Count - 1
                If ColType(y + 3) = "[CheckBox]" Then
                    If Val(frmFind.lvResults.Items(i).SubItems(y).Text) = 1 Then
                        DataGridView1.Rows(i).Cells(y + 3).Value = True
                    Else
                        DataGridView1.Rows(i).Cells(y + 3).Value = False
                    End If
                ElseIf ColType(y + 3) = "[DropDownMenu]" Then
                    Dim cmb As DataGridViewComboBoxColumn = DataGridView1.Columns(y + 3)
                    AddCmbItem(cmb, frmFind.lvResults.Items(i).SubItems(y).Text)
                    DataGridView1.Rows(i).Cells(y + 3).Value = frmFind.lvResults.Items(i).SubItems(y).Text
                ElseIf ColType(y + 3) = "[DateTime]" Or ColType(y + 3) = "[Date]" Or ColType(y + 3) = "[Time]" Then
                    ' Starts from the cell's current value. AssignDate replaces it only when the
                    ' result text parses as a date.
                    Dim nDRTime = (DataGridView1.Rows(i).Cells(y + 3).Value)
                    AssignDate(nDRTime, frmFind.lvResults.Items(i).SubItems(y).Text)
                    DataGridView1.Rows(i).Cells(y + 3).Value = nDRTime
                Else
                    DataGridView1.Rows(i).Cells(y + 3).Value = frmFind.lvResults.Items(i).SubItems(y).Text
                End If
            Next
            'Add link information
            frmRelatedClients.GetLinkDetails(Val(DataGridView1.Rows(i).Cells(3).Value), nRelated, nDescription, nType, FieldType)
            DataGridView1.Rows(i).Cells(0).Value = nDescription
            DataGridView1.Rows(i).Cells(0).Tag = nRelated
            Dim cmb3 As DataGridViewComboBoxColumn = DataGridView1.Columns(1)
            AddCmbItem(cmb3, nType)
            DataGridView1.Rows(i).Cells(1).Value = nType
            cmb3 = DataGridView1.Columns(2)
            AddCmbItem(cmb3, FieldType)
            DataGridView1.Rows(i).Cells(2).Value = FieldType

        Next

        ' Sorting on column 0 puts the rows of each group next to each other. Sorting raises
        ' Sorted, which whitens every row before the banding below is applied.
        DataGridView1.Sort(DataGridView1.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

        If DataGridView1.Rows.Count > 0 Then
            DataGridView1.CurrentCell = DataGridView1(0, 0)
            ' The first row becomes current and its client becomes the selected client.
            SelectedClientID = Val(DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(3).Value)
        End If
        Dim PrevGroupID As Long
        Dim NewColor As Boolean = False
        For i = 0 To DataGridView1.Rows.Count - 1
            ' NewColor flips each time the group value changes. For example, groups 5, 5, 8, 9
            ' shade rows 1 and 2, leave row 3 plain and shade row 4.
            If Not (PrevGroupID = Val(DataGridView1.Rows(i).Cells(0).Value)) Then
                If NewColor = True Then
                    NewColor = False
                Else
                    NewColor = True
                End If
            End If
            PrevGroupID = Val(DataGridView1.Rows(i).Cells(0).Value)
            If NewColor = True Then
                DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.AntiqueWhite
            End If

        Next
        ' Client ID is generated on insert and must not be edited.
        DataGridView1.Columns(3).ReadOnly = True

    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    ''' <summary>
    ''' Rows tagged "N" are skipped. Any other row is tagged "S" and only the edited cell is written
    ''' by Save.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        On Error Resume Next
        ResetAutoLogout()

        If DataGridView1.Rows(e.RowIndex).Tag <> "N" Then
            DataGridView1.Rows(e.RowIndex).Tag = "S"
            Save(e.ColumnIndex, e.RowIndex)
        End If
    End Sub

    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        On Error Resume Next

        Dim nValue As String = e.FormattedValue
        ' Column 2 keeps its fixed three choices. Other drop-downs accept typed text: AddCmbItem
        ' returns the value to store, and that value is put into the current cell.
        If ColType(e.ColumnIndex) = "[DropDownMenu]" And e.ColumnIndex <> 2 Then
            Dim cmb As DataGridViewComboBoxColumn = DataGridView1.Columns(e.ColumnIndex)
            nValue = AddCmbItem(cmb, e.FormattedValue)
            DataGridView1.CurrentCell.Value = nValue
        End If

    End Sub

    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        On Error Resume Next
        ' Cancelling here stops the grid's default error dialog for values it cannot display.
        e.Cancel = True
    End Sub


    ''' <summary>
    ''' Editable drop-downs (not column 2) switch to DropDown style so text can be typed. The
    ''' KeyPress handler is removed before it is added, so a reused editing control never gets it
    ''' twice. ModeClient tells TextBox_KeyPress to use the client format array.
    ''' </summary>
    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing
        On Error Resume Next
        If ColType(DataGridView1.CurrentCellAddress.X) = "[DropDownMenu]" And DataGridView1.CurrentCellAddress.X <> 2 Then
            Dim comboBox As DataGridViewComboBoxColumn = DataGridView1.Columns(DataGridView1.CurrentCellAddress.X)
            Dim cobo As ComboBox = TryCast(e.Control, ComboBox)
            If cobo IsNot Nothing Then
                cobo.DropDownStyle = ComboBoxStyle.DropDown
            End If
            cmbAmt = TryCast(e.Control, ComboBox)
            If Not IsNothing(cmbAmt) Then
                RemoveHandler cmbAmt.KeyPress, AddressOf TextBox_KeyPress
                AddHandler cmbAmt.KeyPress, AddressOf TextBox_KeyPress
                ModeClient = True
            End If
        ElseIf ColType(DataGridView1.CurrentCellAddress.X) = "[TextBox]" Then
            txtAmt = TryCast(e.Control, TextBox)
            If Not IsNothing(txtAmt) Then
                RemoveHandler txtAmt.KeyPress, AddressOf TextBox_KeyPress
                AddHandler txtAmt.KeyPress, AddressOf TextBox_KeyPress

                ModeClient = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes row i of DataGridView1. A row tagged "S" writes only column x: a tclientdetails field
    ''' for the row's client id when x is 3 or more, or the tlink_client record kept in cell 0's Tag
    ''' when x is below 3. A row tagged "N" or "NR" gets a new client id, all field columns and a
    ''' new tlink_client row, and its tag is cleared.
    ''' </summary>
    Public Sub Save(ByVal x As Integer, ByVal i As Integer)
        On Error Resume Next
        ResetAutoLogout()
        Dim TableUpdate As String = "tclientdetails"
        Dim DataID As Long
        If DataGridView1.Rows(i).Tag = "S" Then
            If x >= 3 Then
                InputClear(TableUpdate)
                DataID = Val(DataGridView1.Rows(i).Cells(3).Value)

                ' The second argument of DateConvertBackDT picks the stored shape: 0 date and
                ' time, 1 date, 2 time.
                If ColType(x) = "[DateTime]" Then
                    InputAdd(DateConvertBackDT(DataGridView1.Rows(i).Cells(x).Value, 0, False), DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                ElseIf ColType(x) = "[Date]" Then
                    Dim isDOB As Boolean = False
                    ' Only the column with this field tag passes isDOB = True, which lets
                    ' DateConvertBackDT accept a plain number there.
                    If DataGridView1.Columns(x).Tag = "f_c4f58c79dc989" Then
                        isDOB = True
                    End If

                    InputAdd(DateConvertBackDT(DataGridView1.Rows(i).Cells(x).Value, 1, isDOB), DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                ElseIf ColType(x) = "[Time]" Then
                    InputAdd(DateConvertBackDT(DataGridView1.Rows(i).Cells(x).Value, 2, False), DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                ElseIf ColType(x) = "[CheckBox]" Then
                    ' An unset check box is stored as "0.00", the same as unchecked.
                    If Not IsNothing(DataGridView1.Rows(i).Cells(x).Value) Then

                        If DataGridView1.Rows(i).Cells(x).Value = True Then
                            InputAdd("1.00", DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                        Else
                            InputAdd("0.00", DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                        End If
                    Else
                        InputAdd("0.00", DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                    End If

                Else
                    InputAdd(DataGridView1.Rows(i).Cells(x).Value, DataGridView1.Columns(x).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(x).Tag), False)
                End If
                ' Called with False here, where an existing record is changed; the insert paths
                ' below pass True.
                InputUpdate(DataID, False, 0)
            Else
                InputClear("tlink_client")
                InputAdd(DataGridView1.Rows(i).Cells(0).Value, "group_id", 0, False)
                InputAdd(DataGridView1.Rows(i).Cells(1).Value, "description", 1, False)
                InputAdd(DataGridView1.Rows(i).Cells(2).Value, "link_type", 1, False)
                ' The tlink_client record id comes from the Tag of cell 0, set by FillClient or by
                ' an earlier insert.
                InputUpdate(Val(DataGridView1.Rows(i).Cells(0).Tag), False, 0)
            End If
        End If

        If DataGridView1.Rows(i).Tag = "N" Or DataGridView1.Rows(i).Tag = "NR" Then
            InputClear(TableUpdate)
            DataID = GenerateClientID()
            ' The new id is written into cell 3 before the loop, so the id column is saved along
            ' with the fields.
            DataGridView1.Rows(i).Cells(3).Value = DataID

            For y As Integer = 3 To DataGridView1.Columns.Count - 1
                If ColType(y) = "[DateTime]" Then
                    InputAdd(DateConvertBackDT(DataGridView1.Rows(i).Cells(y).Value, 0, False), DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                ElseIf ColType(y) = "[Date]" Then
                    Dim isDOB As Boolean = False
                    If DataGridView1.Columns(y).Tag = "f_c4f58c79dc989" Then
                        isDOB = True
                    End If
                    InputAdd(DateConvertBackDT(DataGridView1.Rows(i).Cells(y).Value, 1, isDOB), DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                ElseIf ColType(y) = "[Time]" Then
                    InputAdd(DateConvertBackDT(DataGridView1.Rows(i).Cells(y).Value, 2, False), DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                ElseIf ColType(y) = "[CheckBox]" Then
                    If Not IsNothing(DataGridView1.Rows(i).Cells(y).Value) Then

                        If DataGridView1.Rows(i).Cells(y).Value = True Then
                            InputAdd("1.00", DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                        Else
                            InputAdd("0.00", DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                        End If
                    Else
                        InputAdd("0.00", DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                    End If
                Else
                    InputAdd(DataGridView1.Rows(i).Cells(y).Value, DataGridView1.Columns(y).Tag, FL_Client.IsEncryptedName(DataGridView1.Columns(y).Tag), False)
                End If
            Next

            InputAdd(DateTimeNow, "mod_date", 0, False)
            InputAdd(Trim(Str(gEmployeeID)), "emp_id", 0, False)
            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

            ' The new client is stored with the current client filter as its type.
            InputAdd(JStrL(ClientFilterID), "client_type", 0, False)

            InputUpdate(DataID, True, 0)

            InputClear("tlink_client")
            InputAdd(DataGridView1.Rows(i).Cells(0).Value, "group_id", 0, False)
            InputAdd(DataGridView1.Rows(i).Cells(1).Value, "description", 1, False)
            InputAdd(DataGridView1.Rows(i).Cells(2).Value, "link_type", 1, False)
            InputAdd(DateTimeNow, "mod_date", 0, False)
            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

            InputAdd(DataGridView1.Rows(i).Cells(3).Value, "client_id", 0, False)

            InputAdd(JStrL(0), "add_count", 0, False)

            ' Both branches keep the InputUpdate result in cell 0's Tag, so later link edits in
            ' the "S" path update this tlink_client row.
            If gWebMode = 1 Then
                DataGridView1.Rows(i).Cells(0).Tag = InputUpdate(GenerateLinkClientID(), True, 0)
            Else
                DataGridView1.Rows(i).Cells(0).Tag = InputUpdate(0, False, 0)
            End If
            frmRelatedClients.UpdateDependentsInGroup(Val(DataGridView1.Rows(i).Cells(0).Value))
            ' Clearing the tag ends the insert state; later edits are marked "S" by CellEndEdit.
            DataGridView1.Rows(i).Tag = ""
        End If
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved

    End Sub

    Private Sub DataGridView1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseMove
        ResetAutoLogout()
    End Sub

    ''' <summary>
    ''' AntiqueWhite rows take colour (255,255,0) and other rows (255,254,0) while entered. RowLeave
    ''' maps (255,255,0) back to AntiqueWhite and anything else to White, so the two nearly
    ''' identical yellows preserve a row's band colour.
    ''' </summary>
    Private Sub DataGridView1_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        On Error Resume Next
        If ChangeSelectColor = True Then
            If DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.AntiqueWhite Then
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 0)
            Else
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.FromArgb(255, 254, 0)
            End If
        End If
        ' The suppression lasts for one event only.
        ChangeSelectColor = True
        If Mode = 1 Then
            ' The entered row is passed on because the selection has not moved to it yet.
            SelectServiceRecords(e.RowIndex)
            UpdateCount()
        End If

        ' Completes a merge when one is pending; otherwise it does nothing.
        SelectNextPerson()

    End Sub

    Private Sub DataGridView1_RowLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowLeave
        On Error Resume Next
        If ChangeSelectColor = True Then
            If DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 0) Then
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.AntiqueWhite
            Else
                DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub DataGridView1_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Sorted
        On Error Resume Next

        ' Sorting breaks the group banding, so every row is reset to white.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.White
        Next
    End Sub

    Private Sub btnDeleteClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteClient.Click
        On Error Resume Next
        If DataGridView1.SelectedCells.Count = 0 Then
            MsgBox("Please select a Client")
            Exit Sub
        End If
        ' The client of the selected row is deleted through DeleteClient, which checks permission
        ' and asks for confirmation.
        SelectedClientID = Val(DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(3).Value)

        DeleteClient(SelectedClientID, False)
        UpdateCount()
    End Sub


    ''' <summary>
    ''' Reads the client's emp_id and date, and stops unless CheckAllowDateEmp allows action "D001"
    ''' for them. With a prompt, a confirmed delete also removes the selected grid row at once. With
    ''' NoMessage, removal of the row is left to Timer1_Tick. Both paths log the delete and run
    ''' VACUUM.
    ''' </summary>
    Public Sub DeleteClient(ClientID As Long, Optional NoMessage As Boolean = False)
        On Error Resume Next
        Dim AssignEmployeeID As String = ""
        Dim AssignDate As String = ""
        SelQuery("SELECT * FROM tclientdetails WHERE id='" & JStrL(ClientID) & "'", 0, 0, True)
        If slsGetRow(0) = True Then
            AssignEmployeeID = InputGet("emp_id", 0, False, 0)
            AssignDate = InputGet("date", 0, False, 0)
        End If
        InputCloseSelect(0)

        If CheckAllowDateEmp("D001", gEmployeeID, Val(AssignEmployeeID), AssignDate, True) = False Then
            Exit Sub
        End If

        If NoMessage = False Then
            If MsgBox("Are you sure you want to delete this client?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                WriteLog("DELETE", "CLIENT", ClientID, 0)
                DeletePerson(ClientID)
                DataGridView1.Rows.RemoveAt(DataGridView1.SelectedCells(0).RowIndex)
                DataGridView1.Refresh()
                ExeQuery("VACUUM", 1)
            End If
        Else
            WriteLog("DELETE", "CLIENT", ClientID, 0)
            DeletePerson(ClientID)
            Timer1.Enabled = True
            ExeQuery("VACUUM", 1)
        End If
    End Sub

    Private Sub btnAddRelatedClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRelatedClient.Click
        On Error Resume Next

        If DataGridView1.SelectedCells.Count = 0 Then
            MsgBox("Please select a Client")
            Exit Sub
        End If

        ' A copy of the selected row is inserted above it, so the original moves to nRow + 1.
        Dim nRow As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim cClr As Color = DataGridView1.Rows(nRow).DefaultCellStyle.BackColor
        ChangeSelectColor = False
        DataGridView1.Rows.Insert(nRow)
        DataGridView1.Rows(nRow).DefaultCellStyle.BackColor = cClr
        For i = 0 To DataGridView1.Columns.Count - 1
            ' Every column except the one headed "First Name" is copied, including the group id in
            ' column 0. The new client therefore joins the same link group.
            If DataGridView1.Columns(i).HeaderText <> "First Name" Then
                DataGridView1.Rows(nRow).Cells(i).Value = DataGridView1.Rows(nRow + 1).Cells(i).Value
            End If
        Next
        ChangeSelectColor = False
        ' "NR" makes Save insert the whole row as a new client, whatever column index it is given.
        DataGridView1.Rows(nRow).Tag = "NR"
        DataGridView1.Rows(nRow).DefaultCellStyle.BackColor = cClr

        DataGridView1.CurrentCell = DataGridView1(DataGridView1.SelectedCells(0).ColumnIndex, nRow)
        ' Both rows keep the band colour of the original row.
        DataGridView1.Rows(nRow + 1).DefaultCellStyle.BackColor = cClr
        Save(DataGridView1.SelectedCells(0).ColumnIndex, nRow)
        UpdateCount()
    End Sub


    ''' <summary>
    ''' Makes sure client columns exist, loading the client form first in add-client mode. It
    ''' inserts a new row at the top tagged "N" with a new group id and the creation date, and Save
    ''' inserts it at once. In add-client mode the link columns are hidden and only mandatory fields
    ''' are shown. Default values are then applied.
    ''' </summary>
    Private Sub btnAddClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddClient.Click
        On Error Resume Next

        ChangeSelectColor = False
        If DataGridView1.Columns.Count = 0 Then
            If ModeAddClient = 1 Then
                FL_Client = New CustomForm
                SelQuery("SELECT * FROM tform WHERE idcode='" & InputEncrypt("tclientdetails", 2, False) & "'", 0, 0, True)
                While slsGetRow(0)
                    FL_Client.LoadData(InputGet("data", 2, True, 0))
                End While
                ClientFilterID = 1
            End If
            SelectClientRecords(True)
        End If

        DataGridView1.Rows.Insert(0)
        DataGridView1.Rows(0).Tag = "N"
        DataGridView1.CurrentCell = DataGridView1(0, 0)

        DataGridView1.Rows(0).Cells(0).Value = GenerateGroupID()
        ' Cell 4 is Date Created.
        DataGridView1.Rows(0).Cells(4).Value = DateConvert(DateTimeNow)

        ' The column index is ignored for an "N" row; the whole row is inserted and its tag
        ' cleared.
        Save(0, 0)
        UpdateCount()
        DataGridView1.CurrentCell = DataGridView1(0, 0)

        If ModeAddClient = 1 Then
            DataGridView1.Columns(0).Visible = False
            DataGridView1.Columns(1).Visible = False
            DataGridView1.Columns(2).Visible = False
            ShowMandatoryOnly(True)
        End If
        LoadDefaultValues()
    End Sub

    ''' <summary>
    ''' For each field column from index 4 whose field has DefaultValue set, writes the default into
    ''' row 0, the newly inserted row. Each value is saved as a single-column update.
    ''' </summary>
    Public Sub LoadDefaultValues()
        For i = 4 To DataGridView1.Columns.Count - 1
            Dim nClientIndex As Long = FL_Client.GetIndex(DataGridView1.Columns(i).Tag)

            If nClientIndex <> -1 Then
                If FL_Client.LoadFieldKey(nClientIndex, 5137, "DefaultValue", -1) = True Then
                    DataGridView1.Rows(0).Cells(i).Value = mdlWebForm.LoadFieldKey(nClientIndex, 36684, "DefaultFieldValue", -1)
                    DataGridView1.Rows(0).Tag = "S"
                    Save(i, 0)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' With True, a field column from index 4 stays visible only if ColMandatory marks it. With
    ''' False, every field column from index 4 is hidden.
    ''' </summary>
    Public Sub ShowMandatoryOnly(ByVal nMandatoryOnly As Boolean)
        For i = 4 To DataGridView1.Columns.Count - 1
            If nMandatoryOnly Then

                If ColMandatory(i) = True Then
                    DataGridView1.Columns(i).Visible = True
                Else
                    DataGridView1.Columns(i).Visible = False
                End If

            Else
                DataGridView1.Columns(i).Visible = False
            End If
        Next
    End Sub

    Public Function IsMandatory(ByVal tag As String)
        Return True
    End Function

    ''' <summary>
    ''' Deletes the selected service record by its Record ID (column 1) after the "D002" access
    ''' check, then logs it. If no record is left in its group, the tgservice row for that group is
    ''' removed too.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        On Error Resume Next

        If DataGridView2.SelectedCells.Count = 0 Then
            MsgBox("Please select a Service Record")
            Exit Sub
        End If
        Dim nID As Long = Val(DataGridView2.Rows(DataGridView2.SelectedCells(0).RowIndex).Cells(1).Value)
        Dim nGroupID As Long = Val(DataGridView2.Rows(DataGridView2.SelectedCells(0).RowIndex).Cells(0).Value)

        If AccessLevelCheck("D002", True) = False Then
            Exit Sub
        End If

        ExeQuery("DELETE FROM " & ServiceIDCode & " WHERE id='" & JStrL(nID) & "'", 0)
        WriteLog("DELETE", "Service Record", SelectedClientID, nGroupID)
        ' GetTotal receives the table name and the WHERE clause as one string.
        If GetTotal(ServiceIDCode & " WHERE group_id='" & JStrL(nGroupID) & "'", 0, 0, True) <= 0 Then
            ExeQuery("DELETE FROM tgservice WHERE id='" & JStrL(nGroupID) & "'", 0)
        End If
        DataGridView2.Rows.RemoveAt(DataGridView2.SelectedCells(0).RowIndex)
        UpdateCount()

    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        On Error Resume Next

        ' With a single client, that client is made current and its service records are loaded
        ' first.
        If DataGridView1.Rows.Count = 1 Then
            DataGridView1.CurrentCell = DataGridView1(0, 0)
            SelectServiceRecords()
        End If

        ' A service must be chosen and its columns built before a record can be added.
        If cmbService.Text.Length = 0 Or DataGridView2.Columns.Count = 0 Then
            Exit Sub
        End If

        If SelectedClientID = -1 Then
            MsgBox("Select a Client")
            Exit Sub
        End If
        DataGridView2.Rows.Insert(0)
        ' "NS" makes SaveServices create a new group record and then insert the service record
        ' into it.
        DataGridView2.Rows(0).Tag = "NS"
        DataGridView2.CurrentCell = DataGridView2(0, 0)

        ' This group id is provisional; SaveServices replaces it with the CreateServiceRecord
        ' result.
        DataGridView2.Rows(0).Cells(0).Value = GenerateServiceID()
        DataGridView2.Rows(0).Cells(1).Value = "NEW"
        DataGridView2.Rows(0).Cells(2).Value = JStrL(SelectedClientID)
        For c As Integer = 0 To DataGridView2.Columns.Count - 1
            If DataGridView2.Columns(c).Tag = "date" Then DataGridView2.Rows(0).Cells(c).Value = DateConvert(DateTimeNow)
        Next

        SaveServices(0, 0)
        UpdateCount()

    End Sub

    ''' <summary>
    ''' Inserts a row above the selected service record, copying its group id and client id, and
    ''' tags it "N". SaveServices then inserts the record into that existing group without creating
    ''' a new group.
    ''' </summary>
    Private Sub btnAddToGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddToGroup.Click
        On Error Resume Next
        If DataGridView2.SelectedCells.Count = 0 Then
            MsgBox("Please select a Service Record")
            Exit Sub
        End If
        Dim i As Integer = DataGridView2.SelectedCells(0).RowIndex
        DataGridView2.Rows.Insert(i)
        DataGridView2.Rows(i).Tag = "N"
        DataGridView2.CurrentCell = DataGridView2(0, i)

        DataGridView2.Rows(i).Cells(0).Value = DataGridView2.Rows(i + 1).Cells(0).Value
        DataGridView2.Rows(i).Cells(1).Value = "NEW"
        DataGridView2.Rows(i).Cells(2).Value = DataGridView2.Rows(i + 1).Cells(2).Value
        For c As Integer = 0 To DataGridView2.Columns.Count - 1
            If DataGridView2.Columns(c).Tag = "date" Then DataGridView2.Rows(i).Cells(c).Value = DateConvert(DateTimeNow)
        Next

        SaveServices(0, i)
        UpdateCount()

    End Sub


    ''' <summary>
    ''' Turns a grid value into the stored text: type 0 "yyyy-MM-dd HH:mm:ss", type 1 "yyyy-MM-dd",
    ''' type 2 "HH:mm". Nothing or an empty string gives "". A parse failure jumps to errors, where
    ''' only the isDOB case recovers by treating the value as an age.
    ''' </summary>
    Public Function DateConvertBackDT(ByVal nDate As String, ByVal Type As Integer, ByVal isDOB As Boolean)
        Dim errcount As Integer
        On Error GoTo errors
retry:
        If IsNothing(nDate) Then Return ""
        If nDate.Length = 0 Then Return ""

        Dim provider As CultureInfo = CultureInfo.InvariantCulture
        ' DateTime.Parse uses the current culture; text it cannot read raises the error handled at
        ' errors.
        Dim dateValue As DateTime = DateTime.Parse(nDate)

        If Type = 0 Then
            Return Format(dateValue, "yyyy-MM-dd HH:mm:ss")
        ElseIf Type = 1 Then
            Return Format(dateValue, "yyyy-MM-dd")
        ElseIf Type = 2 Then
            Return Format(dateValue, "HH:mm")
        End If
errors:
        ' Outside the isDOB case, or on a second failure, the user sees a message and the stored
        ' value becomes "".
        If isDOB = False Or errcount > 0 Then
            MsgBox("Incorect Date & Time Format")
            Return ""
        End If

        If isDOB Then
            ' Val reads leading digits, so "30" or "30 yrs" give 30. An age from 0 to 119 becomes
            ' 1 January of the year that many years before the current year, and the parse is
            ' retried once.
            Dim ageSelect As Integer = Val(nDate)
            If ageSelect >= 0 And ageSelect < 120 Then
                nDate = JStrL(Date.Now.Year - ageSelect) & "-01-01"
                errcount += 1
                Resume retry
            End If
        End If
        errcount += 1
        Return DateConvertBackDT
    End Function

    ''' <summary>
    ''' Writes row i of DataGridView2. A row tagged "S" updates column x of its record and refreshes
    ''' the group totals. A row tagged "NS" first gets a new group from CreateServiceRecord. A row
    ''' tagged "NS" or "N" is then inserted with every column except Record ID, plus group,
    ''' employee, outlet, sharing and client fields. The new record id goes into column 1.
    ''' </summary>
    Public Sub SaveServices(ByVal x As Integer, ByVal i As Integer)
        On Error Resume Next
        If ServiceIDCode.Length = 0 Then Exit Sub


        ResetAutoLogout()
        Dim TableUpdate As String = ""
        Dim DataID As Long
        Dim LinkGroupID As Long
        Dim nColTo As Long
        If DataGridView2.Rows(i).Tag = "S" Then
            TableUpdate = ServiceIDCode
            InputClear(TableUpdate)

            DataID = Val(DataGridView2.Rows(i).Cells(1).Value)

            ' Column 3 stores the service type as an id. GetServiceID maps the shown text back to
            ' that id using the activity id held in the cell's Tag. Without a Tag nothing is
            ' written.
            If x = 3 Then
                If DataGridView2.Rows(i).Cells(x).Tag = Nothing Then
                    Exit Sub
                Else
                    nColTo = GetServiceID(Val(DataGridView2.Rows(i).Cells(x).Tag), DataGridView2.Rows(i).Cells(x).Value)
                    InputAdd(JStrL(nColTo), "dss_service", 0, False)
                End If
            ElseIf x = 1 Then

            ElseIf ColServiceType(x) = "[DateTime]" Then
                InputAdd(DateConvertBackDT(DataGridView2.Rows(i).Cells(x).Value, 0, False), DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
            ElseIf ColServiceType(x) = "[Date]" Then
                InputAdd(DateConvertBackDT(DataGridView2.Rows(i).Cells(x).Value, 1, False), DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
            ElseIf ColServiceType(x) = "[Time]" Then
                InputAdd(DateConvertBackDT(DataGridView2.Rows(i).Cells(x).Value, 2, False), DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
            ElseIf ColServiceType(x) = "[CheckBox]" Then
                If Not IsNothing(DataGridView2.Rows(i).Cells(x).Value) Then
                    ' Accepts either a Boolean True or the number 1.0 as checked.
                    If DataGridView2.Rows(i).Cells(x).Value = True Or DataGridView2.Rows(i).Cells(x).Value = 1.0 Then
                        InputAdd("1.00", DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                    Else
                        InputAdd("0.00", DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                    End If
                Else
                    InputAdd("0.00", DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                End If
            Else
                InputAdd(DataGridView2.Rows(i).Cells(x).Value, DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
            End If

            InputUpdate(DataID, False, 0)
            DataGridView2.Rows(i).Tag = ""
            ' Sets gRelatedGroupID to the link group of the row's client before UpdateGroupRecord
            ' reads it for shared_id.
            gRelatedGroupID = frmRelatedClients.GetLinkGroup(Val(DataGridView2.Rows(i).Cells(2).Value), LinkGroupID)
            UpdateGroupRecord(Val(DataGridView2.Rows(i).Cells(0).Value))

        End If

        If DataGridView2.Rows(i).Tag = "NS" Then
            Dim uCID As Long = gClientID
            ' CreateServiceRecord reads gClientID, so it is set to the selected client for the
            ' call and restored afterwards.
            gClientID = SelectedClientID
            DataGridView2.Rows(i).Cells(0).Value = JStrL(CreateServiceRecord(ServiceIDCode, False))
            gClientID = uCID
        End If

        Dim RelatedLinkGroupID As Long
        If DataGridView2.Rows(i).Tag = "NS" Or DataGridView2.Rows(i).Tag = "N" Then

            TableUpdate = ServiceIDCode
            InputClear(TableUpdate)
            ' x is reused as the loop counter; column 1 (Record ID) is skipped because the insert
            ' generates it.
            For x = 0 To DataGridView2.Columns.Count - 1
                If x = 1 Then

                ElseIf ColServiceType(x) = "[DateTime]" Then
                    InputAdd(DateConvertBackDT(DataGridView2.Rows(i).Cells(x).Value, 0, False), DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                ElseIf ColServiceType(x) = "[Date]" Then
                    InputAdd(DateConvertBackDT(DataGridView2.Rows(i).Cells(x).Value, 1, False), DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                ElseIf ColServiceType(x) = "[Time]" Then
                    InputAdd(DateConvertBackDT(DataGridView2.Rows(i).Cells(x).Value, 2, False), DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                ElseIf ColServiceType(x) = "[CheckBox]" Then
                    If Not IsNothing(DataGridView2.Rows(i).Cells(x).Value) Then
                        If DataGridView2.Rows(i).Cells(x).Value = True Then
                            InputAdd("1.00", DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                        Else
                            InputAdd("0.00", DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                        End If
                    Else
                        InputAdd("0.00", DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                    End If
                Else
                    InputAdd(DataGridView2.Rows(i).Cells(x).Value, DataGridView2.Columns(x).Tag, FL_Service.IsEncryptedName(DataGridView2.Columns(x).Tag), False)
                End If
            Next

            ' group_id is added after the loop, so column 0's group id is what the record stores.
            InputAdd(DataGridView2.Rows(i).Cells(0).Value, "group_id", 0, False)

            InputAdd(Trim(Str(gEmployeeID)), "emp_id", 0, False)
            InputAdd(JStrL(gOutletID), "outlet_id", 0, False)

            gRelatedGroupID = frmRelatedClients.GetLinkGroup(SelectedClientID, RelatedLinkGroupID)
            ' The record is shared with the client's link group only when the share box on
            ' frmCustomForm is checked and gClientID is not 1; otherwise shared_id is 0.
            If frmCustomForm.chkShareWithRealted.Checked And gClientID <> 1 Then
                InputAdd(JStrL(gRelatedGroupID), "shared_id", 0, False)
            Else
                InputAdd("0", "shared_id", 0, False)
            End If
            InputAdd(JStrL(SelectedClientID), "client_id", 0, False)
            If gWebMode = 1 Then
                ' In web mode the id is generated before the insert. Otherwise 0 is passed. Either
                ' way the InputUpdate result becomes the row's Record ID.
                DataGridView2.Rows(i).Cells(1).Value = InputUpdate(GenerateID(False), True, 0)
            Else
                DataGridView2.Rows(i).Cells(1).Value = InputUpdate(0, False, 0)
            End If

            DataGridView2.Rows(i).Tag = ""
            UpdateGroupRecord(Val(DataGridView2.Rows(i).Cells(0).Value))

        End If


    End Sub

    ''' <summary>
    ''' Refreshes the tgservice summary for group nGroupID, but only if that row exists. It stores
    ''' the group totals, a description built from the distinct resource values, per-resource totals
    ''' in res_info, one date copied onto every record in the group, and the shared_id setting,
    ''' which is also applied to the group's records.
    ''' </summary>
    Sub UpdateGroupRecord(ByVal nGroupID As Long)
        On Error Resume Next

        Dim ResourceFieldName As String
        Dim Amounts(4) As String
        Dim Amounts2(4) As String
        If GetTotal("tgservice WHERE id='" & JStrL(nGroupID) & "'", 0, 0, True) > 0 Then
            TotalGroupService(nGroupID, Amounts, "")
            'Update Tgservice Record
            Dim FoundOnce As Boolean = False
            Dim DescriptionNew As String = ""
            Dim ResourceList As New List(Of String)

            Dim nDateNew As String = DateTimeNow

            ' The date of the first record returned is used; if no record is found the current
            ' time is used.
            SelQuery("SELECT date FROM " & ServiceIDCode & " WHERE group_id='" & JStrL(nGroupID) & "'", 0, 0, True)
            If slsGetRow(0) Then
                nDateNew = InputGet("date", 0, False, 0)
            End If
            InputCloseSelect(0)

            ' Resource handling is skipped when the service form has no field of format type
            ' "Resource".
            ResourceFieldName = FL_Service.GetFieldFormatType("Resource")

            If Len(ResourceFieldName) > 0 Then

                SelQuery("SELECT DISTINCT(" & ResourceFieldName & ") as nfield FROM " & ServiceIDCode & " WHERE group_id='" & JStrL(nGroupID) & "'", 0, 0, True)
                While slsGetRow(0)
                    If FoundOnce = True Then
                        DescriptionNew += ", "
                    End If
                    ' Distinct resources are joined with ", ". For example, Room A and Room B give
                    ' "Room A, Room B".
                    DescriptionNew += InputGet("nfield", 1, False, 0)
                    ResourceList.Add(InputGet("nfield", 1, False, 0))
                    FoundOnce = True
                End While
            End If
            ExeQuery("UPDATE " & ServiceIDCode & " SET date='" & SqlText(nDateNew) & "' WHERE group_id='" & JStrL(nGroupID) & "'", 0)

            ' For example, resources A and B give
            ' "ResourceCount=2;;QtyIn_A=..;;QtyOut_A=..;;Debit_A=..;;Credit_A=..;;" followed by
            ' the same four entries for B.
            Dim ResInfo As String = "ResourceCount=" & JStrL(ResourceList.Count) & ";;"
            For duptrs = 0 To ResourceList.Count - 1
                TotalGroupService(nGroupID, Amounts2, ResourceList(duptrs))
                ResInfo += "QtyIn_" & ResourceList(duptrs) & "=" & Amounts2(0) & ";;"
                ResInfo += "QtyOut_" & ResourceList(duptrs) & "=" & Amounts2(1) & ";;"
                ResInfo += "Debit_" & ResourceList(duptrs) & "=" & Amounts2(2) & ";;"
                ResInfo += "Credit_" & ResourceList(duptrs) & "=" & Amounts2(3) & ";;"
            Next

            InputClear("tgservice")

            ' An empty description, or exactly "Fees Charged", leaves the stored description
            ' unchanged.
            If DescriptionNew.Length > 0 And DescriptionNew <> "Fees Charged" Then
                InputAdd(DescriptionNew, "description", 1, False)
            End If

            InputAdd(nDateNew, "date", 0, False)
            InputAdd(DateTimeNow, "mod_date", 0, False)
            ' Val of an empty total is 0, so a missing quantity or amount field stores 0.
            InputAdd(JStrD(Val(Amounts(0))), "inqty", 0, False)
            InputAdd(JStrD(Val(Amounts(1))), "outqty", 0, False)
            InputAdd(JStrD(Val(Amounts(2))), "debit", 0, False)
            InputAdd(JStrD(Val(Amounts(3))), "credit", 0, False)
            InputAdd(ResInfo, "res_info", 1, False)

            ' gClientID 1 forces shared id 1. Otherwise gDefaultShareService 1 shares with
            ' gRelatedGroupID, and any other value stores 0.
            If gClientID = 1 Then
                gRelatedGroupID = 1
                InputAdd(JStrL(gRelatedGroupID), "shared_id", 0, False)
            ElseIf gDefaultShareService = 1 Then
                InputAdd(JStrL(gRelatedGroupID), "shared_id", 0, False)
            Else
                InputAdd("0", "shared_id", 0, False)
            End If
            InputUpdate(nGroupID, False, 0)
            ' The same sharing choice is copied onto every service record of the group.
            If gDefaultShareService = 1 Then
                ExeQuery("UPDATE " & ServiceIDCode & " SET shared_id='" & JStrL(gRelatedGroupID) & "' WHERE group_id='" & JStrL(nGroupID) & "'", 0)
            Else
                ExeQuery("UPDATE " & ServiceIDCode & " SET shared_id='0' WHERE group_id='" & JStrL(nGroupID) & "'", 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills U(0) to U(3) with the sums of the fields whose format types are Quantity In, Quantity
    ''' Out, Debit and Credit, over group nGroupID. A non-empty Resource limits the sums to records
    ''' whose resource field equals it. A type with no field leaves its slot "".
    ''' </summary>
    Public Sub TotalGroupService(ByVal nGroupID As Long, ByRef U() As String, ByVal Resource As String)
        On Error Resume Next
        Dim FieldTitle As String = ""
        Dim FieldName As String
        Dim ResourceFieldName As String = FL_Service.GetFieldFormatType("Resource")
        Dim ExtraWhere As String = ""

        If Len(ResourceFieldName) > 0 And Len(Resource) > 0 Then
            ' Resource values are stored encrypted, so the value is encrypted before it is
            ' compared.
            ExtraWhere = " AND " & ResourceFieldName & "='" & SqlText(InputEncrypt(Resource, 1, False)) & "' "
        End If

        For i2 = 0 To 3
            U(i2) = ""
            If i2 = 0 Then
                FieldTitle = "Quantity In"
            ElseIf i2 = 1 Then
                FieldTitle = "Quantity Out"
            ElseIf i2 = 2 Then
                FieldTitle = "Debit"
            ElseIf i2 = 3 Then
                FieldTitle = "Credit"
            End If

            FieldName = FL_Service.GetFieldFormatType(FieldTitle)

            If Len(FieldName) > 0 Then

                SelQuery("SELECT SUM(" & FieldName & ") as nfield FROM " & ServiceIDCode & " WHERE group_id='" & JStrL(nGroupID) & "'" & ExtraWhere, 0, 0, True)
                If slsGetRow(0) Then
                    U(i2) = InputGet("nfield", 0, False, 0)
                End If
                InputCloseSelect(0)
            End If
        Next
    End Sub

    Private Sub DataGridView2_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
    End Sub

    Private Sub DataGridView2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellEndEdit
        On Error Resume Next
        ResetAutoLogout()
        ' Same rule as the client grid: rows tagged "N" are skipped, and any other edited row is
        ' tagged "S" and saves only that cell.
        If DataGridView2.Rows(e.RowIndex).Tag <> "N" Then
            DataGridView2.Rows(e.RowIndex).Tag = "S"

            SaveServices(e.ColumnIndex, e.RowIndex)
        End If
    End Sub

    Private Sub DataGridView2_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView2.CellFormatting

    End Sub

    Private Sub DataGridView2_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView2.CellValidating
        On Error Resume Next

        Dim nValue As String = e.FormattedValue
        ' Every service drop-down, including column 3, accepts typed text. AddCmbItem returns the
        ' value that is written to the cell.
        If ColServiceType(e.ColumnIndex) = "[DropDownMenu]" Then
            Dim cmb As DataGridViewComboBoxColumn = DataGridView2.Columns(e.ColumnIndex)
            nValue = AddCmbItem(cmb, e.FormattedValue)
            DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = nValue
        End If
    End Sub

    ''' <summary>
    ''' Capitalises the first character and every character that follows a space, leaving the rest
    ''' unchanged. For example, "mary ann" becomes "Mary Ann". It runs from KeyPress, so it acts on
    ''' the text before the new key is applied. The caret position is restored afterwards.
    ''' </summary>
    Public Sub FormatString(ByVal Sender As Object)
        On Error Resume Next
        Dim iPos As Integer = Sender.SelectionStart
        Dim temp As String

        temp = ""
        For i = 0 To Sender.Text.Length - 1
            If i = 0 Then
                temp = UCase(Sender.Text.Chars(i))
            ElseIf Sender.Text.Chars(i - 1) = " " Then
                temp = temp + UCase(Sender.Text.Chars(i))
            Else
                temp = temp + Sender.Text.Chars(i)
            End If
        Next
        Sender.Text = temp
        Sender.SelectionStart = iPos
    End Sub

    Private Sub DataGridView2_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellValueChanged

    End Sub
    Private Sub DataGridView2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView2.DataError
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Same editing set-up as DataGridView1, applied to all service drop-downs. ModeClient is set
    ''' False so TextBox_KeyPress reads the service format array.
    ''' </summary>
    Private Sub DataGridView2_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView2.EditingControlShowing
        On Error Resume Next
        If ColServiceType(DataGridView2.CurrentCellAddress.X) = "[DropDownMenu]" Then
            Dim comboBox As DataGridViewComboBoxColumn = DataGridView2.Columns(DataGridView2.CurrentCellAddress.X)
            Dim cobo As ComboBox = TryCast(e.Control, ComboBox)
            If cobo IsNot Nothing Then
                cobo.DropDownStyle = ComboBoxStyle.DropDown
            End If

            cmbAmt = TryCast(e.Control, ComboBox)
            If Not IsNothing(cmbAmt) Then
                RemoveHandler cmbAmt.KeyPress, AddressOf TextBox_KeyPress
                AddHandler cmbAmt.KeyPress, AddressOf TextBox_KeyPress

                ModeClient = False
            End If
        ElseIf ColServiceType(DataGridView2.CurrentCellAddress.X) = "[TextBox]" Then
            txtAmt = TryCast(e.Control, TextBox)
            If Not IsNothing(txtAmt) Then
                RemoveHandler txtAmt.KeyPress, AddressOf TextBox_KeyPress
                AddHandler txtAmt.KeyPress, AddressOf TextBox_KeyPress

                ModeClient = False
            End If
        End If
    End Sub

    Private Sub DataGridView2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView2.MouseMove
        ResetAutoLogout()
    End Sub

    Private Sub DataGridView2_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.RowEnter
        On Error Resume Next

        ' In Mode 2, entering a service row reloads the client grid for that row's client.
        If Mode = 2 Then
            SelectClientRecords(False)
            UpdateCount()
        End If
    End Sub

    Private Sub DataGridView2_RowLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.RowLeave
    End Sub

    Private Sub cmbService_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbService.SelectedIndexChanged
        On Error Resume Next
        ' With no client chosen yet, changing the service does not load records.
        If SelectedClientID = -1 Then Exit Sub
        SelectServiceRecords()
    End Sub

    Private Sub frmEditMode_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchHelp("h_tableview.html", "")

    End Sub


    Private Sub DataGridView2_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView2.SystemColorsChanged

    End Sub

    Private Sub DataGridView2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DataGridView2.Validating
    End Sub


    ''' <summary>
    ''' Filters typing by the format of the current column in whichever grid ModeClient points to.
    ''' Numeric and Decimal columns accept digits, space, # $ % ( ) - + . and Backspace, and any
    ''' other key is swallowed through Handled. Name columns get word capitalisation.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        On Error Resume Next


        If ModeClient Then
            If ColFormat(DataGridView1.CurrentCell.ColumnIndex) = "(Numeric)" Or ColFormat(DataGridView1.CurrentCell.ColumnIndex) = "(Decimal)" Then
                If e.KeyChar <> ChrW(Keys.Back) Then
                    ' And binds tighter than Or, so the "0" to "9" range test is a single term
                    ' among the allowed characters.
                    If e.KeyChar.ToString() >= "0" And e.KeyChar.ToString() <= "9" Or e.KeyChar.ToString() = "#" Or e.KeyChar.ToString() = " " Or _
                        e.KeyChar.ToString() = "$" Or e.KeyChar.ToString() = "%" Or _
                        e.KeyChar.ToString() = "(" Or e.KeyChar.ToString() = ")" Or e.KeyChar.ToString() = "-" Or e.KeyChar.ToString() = "+" Or e.KeyChar.ToString() = "." Then
                        'Do Nothing
                    Else
                        e.Handled = True
                    End If

                End If
            End If

            If ColFormat(DataGridView1.CurrentCell.ColumnIndex) = "(Name)" Then
                FormatString(sender)
            End If
        Else
            If ColServiceFormat(DataGridView2.CurrentCell.ColumnIndex) = "(Numeric)" Or ColServiceFormat(DataGridView2.CurrentCell.ColumnIndex) = "(Decimal)" Then
                If e.KeyChar <> ChrW(Keys.Back) Then
                    If e.KeyChar.ToString() >= "0" And e.KeyChar.ToString() <= "9" Or e.KeyChar.ToString() = "#" Or e.KeyChar.ToString() = " " Or _
                        e.KeyChar.ToString() = "$" Or e.KeyChar.ToString() = "%" Or _
                        e.KeyChar.ToString() = "(" Or e.KeyChar.ToString() = ")" Or e.KeyChar.ToString() = "-" Or e.KeyChar.ToString() = "+" Or e.KeyChar.ToString() = "." Then
                        'Do Nothing
                    Else
                        e.Handled = True
                    End If

                End If
            End If

            If ColServiceFormat(DataGridView2.CurrentCell.ColumnIndex) = "(Name)" Then
                FormatString(sender)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Records the selected client as the merge target. The next row the user enters in
    ''' DataGridView1 names the client to merge into it.
    ''' </summary>
    Private Sub btnMergeClients_Click(sender As Object, e As EventArgs) Handles btnMergeClients.Click
        If DataGridView1.SelectedCells.Count = 0 Then
            MsgBox("Please select a Client")
            Exit Sub
        End If
        SelectedMergeClientID = Val(DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(3).Value)
        MsgBox("Please select the client you want to merge.")
        NextPersonSelect = True
    End Sub

    ''' <summary>
    ''' Runs the pending merge from RowEnter. Picking the same client leaves the merge pending.
    ''' Otherwise ChangeClientIDService is called with the newly picked id and the target id, and
    ''' the newly picked client is then deleted without a prompt.
    ''' </summary>
    Sub SelectNextPerson()
        On Error Resume Next
        If NextPersonSelect = True Then
            If DataGridView1.SelectedCells.Count = 0 Then
                MsgBox("Please select a Client")
                Exit Sub
            End If
            SelectedClientID = Val(DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(3).Value)
            If SelectedClientID = SelectedMergeClientID Then Exit Sub
            ChangeClientIDService(SelectedClientID, SelectedMergeClientID)
            MsgBox("Client has been merged")
            DeleteClient(SelectedClientID, True)
            UpdateCount()

            NextPersonSelect = False
        End If
    End Sub

    ''' <summary>
    ''' One-shot timer started by DeleteClient's NoMessage path. It removes the selected grid row
    ''' and repaints.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        Timer1.Enabled = False

        DataGridView1.Rows.RemoveAt(DataGridView1.SelectedCells(0).RowIndex)

        DataGridView1.Refresh()
        DataGridView1.Update()
        Application.DoEvents()

    End Sub

    Private Sub btnClone_Click(sender As Object, e As EventArgs) Handles btnClone.Click
        ' Closes this form once the modal clone dialog returns.
        frmCloneRecords.ShowDialog()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a quoted SQL literal. For example, O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal nValue As Object) As String
        Return Replace(CStr(nValue), "'", "''")
    End Function
End Class
