Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds a SQL SELECT for the search list and its result grid. ColumnNames receives the fixed
    ''' columns followed by the qualifying form fields, with ColumnCount as their count.
    ''' SearchFields receives the full values whose SQL test only checks a leading letter, with
    ''' SearchFieldCount as their count. The function returns "" when there is nothing to search on.
    ''' Under On Error Resume Next, a failing statement is skipped, so partly built results are
    ''' possible.
    ''' </summary>
    Public Function GetSearchQuery(ByRef ColumnNames() As CustomForm.ColumnInfo, ByRef ColumnCount As Long, ByRef SearchFields() As CustomForm.ColumnInfo, ByRef SearchFieldCount As Long, Optional ShowAll As Boolean = False)
        On Error Resume Next
        Dim TempQuery As String
        Dim i As Integer
        Dim QListSelect As String = ""
        Dim FieldIDCode As String
        Dim Entry As String
        Dim HasEntry As Boolean = False
        ' Both arrays are reallocated with upper bound FieldCount + 4, so whatever the caller
        ' passed in is discarded.
        ReDim ColumnNames(FieldCount + 4)
        ReDim SearchFields(FieldCount + 4)
        Dim nJoinTable As String = ""
        Dim nJoinSelect As String = ""
        Dim nJoinWhere As String = ""
        Dim nIDQueryTable As String = ""
        Dim nIDQuerySearch As String = ""
        ' Recent mode forces the client layout and joins the recent-client table. It leaves out
        ' client '1', keeps only the current outlet and orders by most recent modification.
        ' nIDQueryTable then prefixes the form's own columns so they stay unambiguous in the join.
        If CustomSearchMode = 1 Then  'Recent
            FormType = 1
            nIDCode = "tclientdetails"
            nJoinTable = ",trecent_client"
            nJoinWhere = "tclientdetails.id=trecent_client.client_id AND trecent_client.client_id<>'1' AND trecent_client.outlet_id='" + JStrL(gOutletID) + "'"
            nJoinSelect = "GROUP BY tclientdetails.id ORDER BY trecent_client.mod_date DESC"
            nIDQueryTable = "tclientdetails."
        End If
        ' Client forms start with two fixed columns and group forms with six. The fixed date
        ' column uses IsDate 3, which keeps it apart from field columns, where Date gives 1 and
        ' Time gives 2.
        If FormType = 1 Then  'Client
            ColumnNames(0).IDCode = "id"
            ColumnNames(0).Name = "Client ID"
            ColumnNames(1).IDCode = "date"
            ColumnNames(1).IsDate = 3
            ColumnNames(1).Name = "Date Created"
            ColumnCount = 2
            ' Only the plain search sets a default order here, so Recent mode keeps its own GROUP
            ' BY/ORDER BY from above.
            If CustomSearchMode = 0 Then
                nJoinSelect = " ORDER BY tclientdetails.date DESC"
            End If
        Else    'Group
            ColumnNames(0).IDCode = "client_id"
            ColumnNames(0).Name = "Client ID"
            ColumnNames(1).IDCode = "group_id"
            ColumnNames(1).Name = "Case ID"
            ColumnNames(2).IDCode = "outlet_id"
            ColumnNames(2).Name = "Office ID"
            ColumnNames(3).IDCode = "date"
            ColumnNames(3).IsDate = 3
            ColumnNames(3).Name = "Date Created"
            ColumnNames(4).IDCode = "f_c4f58ac347409"
            ColumnNames(4).Name = "First Name"
            ColumnNames(4).Encrypted = 1
            ColumnNames(4).Format = "Name"
            ColumnNames(5).IDCode = "f_c4f58b67f8629"
            ColumnNames(5).Name = "Last Name"
            ColumnNames(5).Encrypted = 1
            ColumnNames(5).Format = "Name"
            ColumnCount = 6
            If CustomSearchMode = 0 Then
                nJoinSelect = " ORDER BY " & IDCode & ".date DESC"
            End If
        End If
        ' The -1000000 start matches the "not found" value checked below. It also blocks adding
        ' the same field twice in a row when consecutive order positions resolve to one index.
        Dim LastFieldID As Integer = -1000000
        Dim nFieldCount As Integer = Val(LoadFieldKey(-1, enumCustomFormKey.glbField_Count, "glbField_Count", -1))
        ' Left-side fields get their columns first, then right-side ones. Within each side the
        ' loop walks order positions from WhereFieldID down to 0.
        For j As Integer = 0 To 1
            '2 Loops, first the left side, then the right side
            Dim aRightSide As Boolean = False
            If j = 1 Then
                aRightSide = True
            End If
            Dim SinceFieldID As Integer
            Dim WhereFieldID As Integer
            Dim FieldOrder As Integer
            Dim FieldID As Integer
            FindMinMaxOrder(SinceFieldID, WhereFieldID, aRightSide, FieldOrder)
            For i = WhereFieldID To 0 Step -1
                ' FindIndexFromOrder maps an order position to a field index, or -1000000 when
                ' nothing sits at that position.
                FieldID = FindIndexFromOrder(i, aRightSide, nFieldCount)
                If FieldID <> -1000000 Then
                    Dim cField As String = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.FieldType, "FieldType", -1)
                    ' A field becomes a column only when all of these hold: it is on this side, it
                    ' is marked Summary (or ShowAll is set), it is not an End Group or Label, and
                    ' it is not deleted. On client forms its client filter must also contain the
                    ' bracketed filter ID, e.g. ClientFilterID 3 requires "[3]".
                    If LastFieldID <> FieldID And LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.RightSide, "RightSide", -1) = aRightSide And (LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.Summary, "Summary", -1) = True Or ShowAll) And cField <> "End Group" And cField <> "Label" And LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.FieldDelete, "FieldDelete", -1) = "0" And (InStr(LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.glbClientFilter, "glbClientFilter", -1), "[" + JStrL(ClientFilterID) + "]") > 0 Or FormType <> 1) Then
                        LastFieldID = FieldID
                        ColumnNames(ColumnCount).IDCode = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.FieldName, "FieldName", -1)
                        ' Each accepted column is also appended to QListSelect as ",prefix.name",
                        ' so the SELECT fetches every grid column.
                        QListSelect &= "," & nIDQueryTable & ColumnNames(ColumnCount).IDCode
                        ColumnNames(ColumnCount).Name = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.LabelName, "LabelName", -1)
                        ColumnNames(ColumnCount).DSS_RefFieldName = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.DSS_RefFieldName, "DSS_RefFieldName", -1)
                        ColumnNames(ColumnCount).DSS_RefFieldType = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.DSS_RefFieldType, "DSS_RefFieldType", -1)
                        ColumnNames(ColumnCount).OnChangeUpdateForm = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.OnChangeUpdateForm, "OnChangeUpdateForm", -1)
                        ColumnNames(ColumnCount).VisibleIf = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.VisibleIf, "VisibleIf", -1)
                        ColumnNames(ColumnCount).Confidential = cstField(FieldID).Confidential
                        ColumnNames(ColumnCount).Encrypted = IsEncrypted(FieldID)
                        ColumnNames(ColumnCount).Format = LoadFieldKey(cstField(FieldID).ID, enumCustomFieldKey.Format, "Format", -1)
                        ' Start Group and Check Box fields both display as check boxes. The Time
                        ' format takes precedence over the Date type when setting IsDate.
                        If cField = "Start Group" Or cField = "Check Box" Then
                            ColumnNames(ColumnCount).IsCheckBox = 1
                        Else
                            ColumnNames(ColumnCount).IsCheckBox = 0
                        End If
                        If ColumnNames(ColumnCount).Format = "Time" Then
                            ColumnNames(ColumnCount).IsDate = 2
                        ElseIf cField = "Date" Then
                            ColumnNames(ColumnCount).IsDate = 1
                        Else
                            ColumnNames(ColumnCount).IsDate = 0
                        End If
                        If cField = "Drop Down Menu" Then
                            ColumnNames(ColumnCount).IsDropDown = 1
                        Else
                            ColumnNames(ColumnCount).IsDropDown = 0
                        End If
                        ColumnCount += 1
                    End If
                End If
            Next i
        Next j

        ' Linked Codes mode opens the current client's record so InputGet reads that client's
        ' values. It then builds an AND of AddressLike tests for each non-deleted field whose name
        ' or type is in the listed set. The selection is closed before returning.
        If CustomSearchMode = 2 Then 'Linked Codes
            SearchFieldCount = 0
            GetSearchQuery = "SELECT " & nIDQueryTable & "id," & nIDQueryTable & "sad," & nIDQueryTable & "client_type," & nIDQueryTable & "date" & QListSelect & " FROM " & nIDCode & nJoinTable & " WHERE "
            Call InputSelectID("tclientdetails", gClientID, 0, 0)
            Dim HasBuildName As Boolean = False
            Dim nBuildingName As String = ""
            For i = 0 To FieldCount - 1
                Dim FieldType As String = LoadFieldKey(cstField(i).ID, enumCustomFieldKey.FType, "FType", -1)
                FieldIDCode = LoadFieldKey(cstField(i).ID, enumCustomFieldKey.FieldName, "FieldName", -1)
                If FieldIDCode = "f_c4f58edecea89" Or FieldIDCode = "f_c4f590e37f1e9" Or FieldIDCode = "f_c4f591195a3a9" Or FieldIDCode = "f_c4f591d3057a9" Or FieldType = "f_c4f594079d9c9" Then
                    If Val(LoadFieldKey(cstField(i).ID, enumCustomFieldKey.FieldDelete, "FieldDelete", -1)) = 0 Then
                        SearchFields(SearchFieldCount).IDCode = FieldIDCode
                        SearchFields(SearchFieldCount).Value = InputGet(FieldIDCode, 1, False, 0)
                        ' HasBuildName places " AND " between tests but not before the first one,
                        ' which follows "WHERE " directly.
                        If HasBuildName = True Then GetSearchQuery &= " AND "
                        GetSearchQuery += AddressLike(FieldIDCode, SearchFields(SearchFieldCount).Value, SearchFields(SearchFieldCount).Value2)
                        HasBuildName = True
                        SearchFieldCount += 1
                    End If
                End If
                ' The building-name field is not tested directly. Its value is turned into an
                ' address key that is compared with the sad column below.
                If FieldIDCode = "f_c4f58fb876629" Then
                    nBuildingName = InputGet(FieldIDCode, 1, False, 0)
                End If
            Next i
            ' The key is encrypted with the same routine used for stored inputs. The clause is
            ' always appended, but the whole query is dropped to "" when no address field matched.
            GetSearchQuery += " AND sad='" + InputEncrypt(GetAddressKey(nBuildingName), 1, False) + "'"
            Call InputCloseSelect(0)
            If SearchFieldCount = 0 Then
                GetSearchQuery = ""
            End If
            Exit Function
        End If

        ' Group forms join tclientdetails on client_id and also select the service, activity and
        ' name columns used by the activity filter. nIDQuerySearch makes the later ID and date
        ' tests name the form table explicitly.
        If FormType = 1 Then
            TempQuery = "SELECT " & nIDQueryTable & "id," & nIDQueryTable & "date" & QListSelect & ",client_type FROM " & nIDCode & nJoinTable & " WHERE " & nJoinWhere
        Else
            TempQuery = "SELECT dss_service,dss_outlet_activity,f_c4f58ac347409,f_c4f58b67f8629," & nIDCode & ".outlet_id," & nIDQueryTable & " " & nIDCode & ".id," & nIDQueryTable & "shared_id," & nIDQueryTable & "group_id," & nIDQueryTable & "client_id," & nIDQueryTable & " " & nIDCode & ".date" & QListSelect & " FROM tclientdetails," & nIDCode & nJoinTable & " WHERE tclientdetails.id=client_id AND " & nJoinWhere
            nIDQuerySearch = nIDCode & "."
        End If

        SearchFieldCount = 0
        Dim BuildingName2 As String = Me.CustomFieldID.GetValue(0, "", Nothing)
        ' gEditTable is set before any early exit, so it reflects this form even for "*" searches.
        gEditTable = nIDCode
        ' An ID entry of "*" lists everything. Every "WHERE" in the text is removed and the query
        ' returns without nJoinSelect, so no ORDER BY is added.
        If BuildingName2 = "*" Then
            TempQuery = Replace(TempQuery, "WHERE", "")
            GetSearchQuery = TempQuery
            Exit Function
        End If
        ' Only the plain search reads the visible field boxes, the ID box and the date box.
        If CustomSearchMode = 0 Then
            For i = 0 To FieldCount - 1
                If cstField(i).Visible Then
                    Dim Encrypt As Integer = IsEncrypted(i)
                    Dim FieldName As String = LoadFieldKey(cstField(i).ID, enumCustomFieldKey.FieldName, "FieldName", -1)
                    Dim Format As String = LoadFieldKey(cstField(i).ID, enumCustomFieldKey.Format, "Format", -1)
                    ' For encrypted fields the SQL tests just the uppercased first letter, through
                    ' LikeQuery's letter pairs. The whole entry and field name go to SearchFields,
                    ' e.g. "smith" becomes a test for C% or S% plus the stored value "smith".
                    If Encrypt = 1 Then
                        Entry = cstField(i).GetValue(0, "", Nothing)
                        If Len(Entry) > 0 Then
                            If HasEntry Then
                                TempQuery &= " AND "
                            End If
                            TempQuery += LikeQuery(nIDQueryTable & FieldName, UCase(Mid(Entry, 1, 1)))
                            SearchFields(SearchFieldCount).Value = Entry
                            SearchFields(SearchFieldCount).IDCode = FieldName
                            SearchFieldCount += 1
                            HasEntry = True
                        End If
                    ElseIf Format = "Voucher/Cheque" Then
                        Entry = cstField(i).GetValue(0, "", Nothing)
                        If Len(Entry) > 0 Then
                            If HasEntry Then
                                TempQuery &= " AND "
                            End If
                            TempQuery &= nIDQueryTable & FieldName & " LIKE '%" & Replace(Entry, "'", "''") & "%' "
                            HasEntry = True
                        End If
                    Else
                        ' With the field name passed in, GetValue's result is appended directly as
                        ' a condition. It must therefore yield text beginning with that column
                        ' name, which the table prefix then qualifies.
                        Entry = cstField(i).GetValue(0, FieldName, Nothing)
                        If Len(Entry) > 0 Then
                            If HasEntry Then
                                TempQuery &= " AND "
                            End If
                            TempQuery &= nIDQueryTable & Entry
                            HasEntry = True
                        End If
                    End If
                End If
            Next
            'ID
            Dim BuildingName As String = Me.CustomFieldID.GetValue(0, "", Nothing)
            If Len(BuildingName) > 0 Then
                If HasEntry Then TempQuery &= " AND "
                If FormType = 1 Then
                    TempQuery &= nIDQueryTable & nIDQuerySearch & "id LIKE '" & UCase(Mid(BuildingName, 1, 1)) & "%'"
                    SearchFields(SearchFieldCount).Value = BuildingName
                    SearchFields(SearchFieldCount).IDCode = nIDQueryTable & nIDQuerySearch & "id"
                Else
                    TempQuery &= nIDQueryTable & nIDQuerySearch & "group_id LIKE '" & UCase(Mid(BuildingName, 1, 1)) & "%'"
                    SearchFields(SearchFieldCount).Value = BuildingName
                    SearchFields(SearchFieldCount).IDCode = nIDQueryTable & nIDQuerySearch & "group_id"
                End If
                SearchFieldCount += 1
                HasEntry = True
            End If
            'Date
            Dim BuildingDate As String = Me.CustomFieldDate.GetValue(0, "date", Nothing)
            If Len(BuildingDate) > 0 Then
                If HasEntry Then TempQuery &= " AND "
                BuildingDate = BuildingDate.Replace("date", nIDQueryTable & nIDQuerySearch & "date")
                If Me.CustomFieldDate.Label1.Text = "Date Modified" Then
                    BuildingDate = BuildingDate.Replace("date", "mod_date")
                End If
                TempQuery &= BuildingDate
                HasEntry = True
            End If
        End If
        ' The activity filter compares activity and service IDs looked up from the names shown on
        ' the find window. It relies on the dss_ columns that only the group query selects.
        If frmFind.cmbActivity.Visible And frmFind.cmbActivity.Text.Length > 0 Then
            Dim AID As Long = GetActivityID(frmFind.cmbActivity.Text)
            If HasEntry Then TempQuery &= " AND "
            TempQuery += "dss_outlet_activity='" + JStrL(AID) + "'"
            Dim ServiceType As String = Me.CF_ServiceType.GetValue(0, "", Nothing)
            If ServiceType.Length > 0 Then
                TempQuery += " AND dss_service='" + JStrL(GetServiceID(AID, ServiceType)) + "'"
            End If
            HasEntry = True
        End If
        ' GROUP BY must come before nJoinSelect, because that clause may add an ORDER BY, which
        ' SQL requires after grouping.
        If frmFind.chkGroup.Visible And frmFind.chkGroup.Checked Then
            TempQuery &= " GROUP BY client_id"
        End If

        ' A plain group search with no criteria returns "" rather than listing every record.
        If Not HasEntry And FormType <> 1 And CustomSearchMode = 0 Then
            Return ""
        End If

        ' When "WHERE " is the last thing in the text, no condition was added. For a query of
        ' length 50 that would put "WHERE" at index 44, so "" is returned.
        If TempQuery.IndexOf("WHERE") = TempQuery.Length - 6 Then
            Return ""
        End If

        ' The ordering or grouping clause always goes last.
        TempQuery &= nJoinSelect
        Return TempQuery
    End Function
    ''' <summary>
    ''' Letters are matched in pairs, e.g. "I" or "E" gives (Field LIKE 'I%' OR Field LIKE 'E%').
    ''' Because "C" meets the first branch, the K/C branch is entered only for "K". Any other letter
    ''' gives a single prefix test.
    ''' </summary>
    Public Function LikeQuery(ByVal Field As String, ByVal Letter As String)
        On Error Resume Next
        If Letter = "C" Or Letter = "S" Then
            Return "(" & Field & " LIKE 'C%' OR " & Field & " LIKE 'S%')"
        ElseIf Letter = "I" Or Letter = "E" Then
            Return "(" & Field & " LIKE 'I%' OR " & Field & " LIKE 'E%')"
        ElseIf Letter = "M" Or Letter = "N" Then
            Return "(" & Field & " LIKE 'M%' OR " & Field & " LIKE 'N%')"
        ElseIf Letter = "K" Or Letter = "C" Then
            Return "(" & Field & " LIKE 'K%' OR " & Field & " LIKE 'C%')"
        ElseIf Letter = "J" Or Letter = "G" Then
            Return "(" & Field & " LIKE 'J%' OR " & Field & " LIKE 'G%')"
        Else
            Return " " & Field & " LIKE '" & Letter & "%'"
        End If
    End Function
    ''' <summary>
    ''' Reloads every non-deleted field from the record Me.ID in the form's table. When Me.ID is
    ''' zero nothing is selected, so no field is updated.
    ''' </summary>
    Public Sub UpdateFromList()
        On Error Resume Next
        Dim Encrypt As Integer
        Dim ItemFound As Boolean
        nSaveMode = 0
        nIDCode = LoadFieldKey(-1, enumCustomFormKey.glbIDCode, "glbIDCode", -1)
        ' This local count is read from the stored form key and hides the class-level FieldCount
        ' inside this method.
        Dim FieldCount As Integer = Val(LoadFieldKey(-1, enumCustomFormKey.glbField_Count, "glbField_Count", -1))
        If Me.ID Then
            ItemFound = InputSelectID(nIDCode, Me.ID, 0, 0)
        End If
        For CIndex As Integer = 0 To FieldCount - 1
            Encrypt = IsEncrypted(CIndex)
            If ItemFound Then
                If cstField(CIndex).Delete = 0 Then
                    Dim nValue As String = InputGet(LoadFieldKey(cstField(CIndex).ID, enumCustomFieldKey.FieldName, "FieldName", -1), Encrypt, False, 0)
                    cstField(CIndex).SetValue(nValue)
                End If
            End If
        Next
        ' The selection is closed only when one was opened.
        If ItemFound Then
            Call InputCloseSelect(0)
        End If
    End Sub
    ''' <summary>
    ''' Delegates to the custom form embedded in the find window, so field entries are read from
    ''' there by name.
    ''' </summary>
    Public Function CopyFromSearch(ByVal Name As String)
        Return frmFind.CustomContainer1.CustomForm1.GetFieldEntry(Name)
    End Function
    ''' <summary>
    ''' Returns the stored value of a field only if its type or name is in the listed set. The empty
    ''' branches deliberately fall through to the read at the end, and any other field returns "".
    ''' </summary>
    Public Function CopyLinkClient(ByVal index As Long, ByVal Count As Integer)
        On Error Resume Next
        Dim Format As String = LoadFieldKey(cstField(index).ID, enumCustomFieldKey.Format, "Format", -1)
        Dim FieldType As String = LoadFieldKey(cstField(index).ID, enumCustomFieldKey.FType, "FType", -1)
        Dim FieldName As String = LoadFieldKey(cstField(index).ID, enumCustomFieldKey.FieldName, "FieldName", -1)
        Dim LabelName As String = LoadFieldKey(cstField(index).ID, enumCustomFieldKey.LabelName, "LabelName", -1)
        If FieldType = "LastName" Or FieldType = "AddressGroup" Or FieldType = "AddressBuildingName" Or FieldType = "AddressStreet" Then
        ElseIf FieldType = "AddressUnitNumber" Or FieldType = "AddressStreetNumber" Or FieldType = "AddressSuburb" Then
        ElseIf FieldType = "AddressPostcode" Or FieldType = "AddressState" Then
        ElseIf FieldType = "HomePhone" Or FieldType = "WorkPhone" Or FieldType = "Mobile" Then
        ElseIf FieldType = "Fax" Or FieldType = "Email" Then
        ElseIf FieldName = "f_c54567555b640" Or FieldName = "f_c5456d54c35b0" Or FieldName = "f_cd185af47c980" Then
        ElseIf FieldName = "f_fe94518c0a1d9" Then
        ElseIf FieldName = "f_cb03495ac9ecd" Then
        Else
            Return ""
        End If
        ' InputGet reads from the record currently selected through InputSelectID, so a record has
        ' to be open before this call.
        Return InputGet(FieldName, IsEncryptedFN(FieldName, Count), False, 0)
    End Function
    ''' <summary>
    ''' Applies to the field whose ID matches nCurrentField, and does nothing when there is no
    ''' current field. The size has a floor of 40, e.g. 25 becomes 40.
    ''' </summary>
    Public Sub UpateCurrentMultiline(ByVal Multiline As Boolean, ByVal Size As Long)
        On Error Resume Next
        For i As Integer = 0 To FieldCount - 1
            If Not IsNothing(nCurrentField) Then
                If cstField(i).ID = nCurrentField.ID Then
                    cstField(i).MultiLineSize = Math.Max(Size, 40)
                    cstField(i).Multiline = Multiline
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Re-adds each field of one side to the parent of that side's dummy button, in the order
    ''' FindNextSideA yields them.
    ''' </summary>
    Public Sub UpdateOrder(ByVal RightSide As Boolean)
        On Error Resume Next
        Dim FieldIndex As Integer
        Dim FieldChanged As Boolean
        Dim SinceFieldID As Integer
        Dim WhereFieldID As Integer
        Dim MaxOrder As Integer
        Dim FieldID As Integer
        Dim nFieldCount As Integer = Val(LoadFieldKey(-1, enumCustomFormKey.glbField_Count, "glbField_Count", -1))
        FindMinMaxOrder(SinceFieldID, WhereFieldID, RightSide, MaxOrder)
        FieldID = 0
        ' FieldID starts at 0 and is passed on each call. The loop stops only when FindNextSideA
        ' returns False, so that routine has to advance past handled fields.
        Do
            FieldChanged = False
            If FindNextSideA(RightSide, FieldIndex, FieldID, WhereFieldID, nFieldCount) = True Then
                FieldChanged = True
                If RightSide = False Then
                    btnDummyL.Parent.Controls.Add(cstField(FieldIndex))
                Else
                    btnDummyR.Parent.Controls.Add(cstField(FieldIndex))
                End If
            End If
        Loop While FieldChanged
    End Sub
    ''' <summary>
    ''' Sorts only lists of more than 20 items. The typed text is saved first and restored after the
    ''' items are cleared and refilled in sorted order.
    ''' </summary>
    Public Sub SortCombo(ByRef ComboBox1 As ComboBox)
        If ComboBox1.Items.Count = 0 Then Exit Sub
        Dim EntryText As String = ComboBox1.Text
        Dim tmpArray(ComboBox1.Items.Count - 1) As String
        If ComboBox1.Items.Count <= 20 Then Exit Sub
        For j As Integer = 0 To ComboBox1.Items.Count - 1
            tmpArray(j) = ComboBox1.Items(j)
        Next
        Array.Sort(tmpArray)
        ComboBox1.Items.Clear()
        For j As Integer = 0 To tmpArray.Length - 1
            ComboBox1.Items.Add(tmpArray(j))
        Next
        ComboBox1.Text = EntryText
    End Sub
End Class
