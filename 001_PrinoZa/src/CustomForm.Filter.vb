Imports System.Math

Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Fills ColumnNames with the summary columns in display order: the left side first, then the
    ''' right, each walked from the highest Order down to 0. The first offset slots are left for the
    ''' caller to fill. Errors are ignored statement by statement, so a failing lookup leaves that
    ''' slot's member unchanged rather than stopping the walk.
    ''' </summary>
    Sub GetSummaryColumns(ByRef ColumnNames() As ColumnInfo, ByRef ColumnCount As Long, Optional ByVal offset As Integer = 0)
        On Error Resume Next
        ColumnCount = 0
        Dim RightSide As Boolean = False

        Dim indexFld As Integer
        Dim MinOrder As Integer
        Dim MaxOrder As Integer
        ' Holds the last index taken. Starting at -1000000 means the first match is always taken,
        ' and the value is kept across both sides.
        Dim LastOrder As Integer = -1000000

        Dim currentOrder As Integer
        Dim Count As Integer = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))

        ' Upper bound Count + 6 + offset, so with a field count of 10 and an offset of 2 there are
        ' 19 slots, more than the ten fields plus the two reserved ones.
        ReDim ColumnNames(Count + 5 + 1 + offset)
        Dim ClientFilteredOut As Boolean

        ' Pass 0 collects left-side fields and pass 1 collects right-side fields. The RightSide
        ' test below keeps each field to its own pass.
        For cntr As Integer = 0 To 1
            If cntr = 1 Then
                RightSide = True
            End If

            FindMinMaxOrder(MinOrder, MaxOrder, RightSide, currentOrder)

            ' Descending order puts the field with the highest Order value first in ColumnNames.
            For orderPos As Integer = MaxOrder To 0 Step -1
                ' -1000000 marks an Order value with no field. Indices beyond the loaded cstField
                ' entries are skipped as well.
                indexFld = FindIndexFromOrder(orderPos, RightSide, Count)
                If indexFld <> -1000000 And indexFld < cstField.Count Then
                    ' ClientFilteredOut is set True when the field's glbClientFilter text contains
                    ' this client filter as "[id]", or when FormType is not 1. Only fields with
                    ' True go on to the checks below.
                    If InStr(LoadFieldKey(cstField(indexFld).ID, 39988, "glbClientFilter", -1), "[" + JStrL(ClientFilterID) + "]") > 0 Or FormType <> 1 Then
                        ClientFilteredOut = True
                    Else
                        ClientFilteredOut = False
                    End If
                    ' Comparing with LastOrder skips the same index when two consecutive Order
                    ' values resolve to it. The field must also be on this side, be marked Summary
                    ' and not be deleted.
                    If ClientFilteredOut And indexFld <> LastOrder And LoadFieldKey(cstField(indexFld).ID, 25221, "RightSide", -1) = RightSide And LoadFieldKey(cstField(indexFld).ID, 16804, "Summary", -1) = True And LoadFieldKey(cstField(indexFld).ID, 29405, "FieldDelete", -1) = "0" Then
                        LastOrder = indexFld
                        ' Writing at ColumnCount + offset keeps slots 0 to offset - 1 untouched.
                        ColumnNames(ColumnCount + offset).Name = LoadFieldKey(cstField(indexFld).ID, 23645, "LabelName", -1)
                        ColumnNames(ColumnCount + offset).IDCode = LoadFieldKey(cstField(indexFld).ID, 65172, "FieldName", -1)
                        ColumnNames(ColumnCount + offset).DSS_RefFieldName = LoadFieldKey(cstField(indexFld).ID, 11238, "DSS_RefFieldName", -1)
                        ColumnNames(ColumnCount + offset).DSS_RefFieldType = LoadFieldKey(cstField(indexFld).ID, 50951, "DSS_RefFieldType", -1)
                        ColumnNames(ColumnCount + offset).OnChangeUpdateForm = LoadFieldKey(cstField(indexFld).ID, 8064, "OnChangeUpdateForm", -1)
                        ColumnNames(ColumnCount + offset).VisibleIf = LoadFieldKey(cstField(indexFld).ID, 18711, "VisibleIf", -1)
                        ColumnNames(ColumnCount + offset).Encrypted = IsEncrypted(cstField(indexFld).ID)
                        ColumnNames(ColumnCount + offset).Format = LoadFieldKey(cstField(indexFld).ID, 60411, "Format", -1)
                        ColumnNames(ColumnCount + offset).FType = LoadFieldKey(cstField(indexFld).ID, 4580, "FType", -1)
                        Dim fldType As String = LoadFieldKey(cstField(indexFld).ID, 4725, "FieldType", -1)
                        ' Start Group and Check Box fields are both shown as check boxes.
                        Select Case fldType
                            Case "Start Group", "Check Box"
                                ColumnNames(ColumnCount + offset).IsCheckBox = 1
                            Case Else
                                ColumnNames(ColumnCount + offset).IsCheckBox = 0
                        End Select
                        ' The Time format takes precedence over the Date field type. A Date field
                        ' with the Time format gets 2, not 1.
                        If ColumnNames(ColumnCount + offset).Format = "Time" Then
                            ColumnNames(ColumnCount + offset).IsDate = 2
                        ElseIf fldType = "Date" Then
                            ColumnNames(ColumnCount + offset).IsDate = 1
                        Else
                            ColumnNames(ColumnCount + offset).IsDate = 0
                        End If
                        ColumnCount = ColumnCount + 1

                    End If
                End If
            Next orderPos
        Next cntr
        ' The returned count includes the reserved slots. With an offset of 2 and three matches,
        ' entries 2 to 4 are written and ColumnCount becomes 5.
        ColumnCount += offset

    End Sub
    ''' <summary>
    ''' Looks a field up by its stored FieldName among the first Count indices and returns
    ''' IsEncrypted for the first match.
    ''' </summary>
    Function IsEncryptedFN(ByVal FieldName As String, ByVal Count As Integer) As Integer
        On Error Resume Next

        ' A Count of 0 is replaced with the stored glbField_Count before the scan.
        If Count = 0 Then
            'Not recommended
            'This is a pretty bad hack.
            'It allows calling this with a fieldname rather than the index
            'This should happen only when attempting to initialize a field
            'the field may not be initialized, and so can not be set to encrypted.
            'must check if encrypted during source code
            Count = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))
        End If

        For i = 0 To Count - 1
            If LoadFieldKey(i, 65172, "FieldName", -1) = FieldName Then
                Return IsEncrypted(i)
            End If
        Next
        ' A name that is not found is reported as encrypted (1).
        Return 1
    End Function
    ''' <summary>
    ''' Resolves the name through FindField.
    ''' </summary>
    Function IsEncryptedName(ByVal Name As String) As Integer
        Dim i As Integer
        i = FindField(Name)
        If i >= 0 Then
            Return IsEncrypted(i)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns 0 for Service, Check Box, Start Group and Date field types, and for the Decimal,
    ''' Voucher/Cheque and Total formats. Every other field gets 1.
    ''' </summary>
    Function IsEncrypted(index As Integer) As Integer
        Dim fieldType As String
        Dim format As String = LoadFieldKey(index, 60411, "Format", -1)
        ' With no cstField entries loaded, the type is read from the stored field keys. Otherwise
        ' it comes from the loaded cstField entry at the same index.
        If cstField.Count = 0 Then
            fieldType = LoadFieldKey(index, 4725, "FieldType", -1)
            If fieldType = "Service" Or fieldType = "Check Box" Or fieldType = "Start Group" Or format = "Decimal" Or format = "Voucher/Cheque" Or format = "Total" Or fieldType = "Date" Then
                Return 0
            Else
                Return 1
            End If
        End If
        fieldType = cstField(index).Type
        If fieldType = "Service" Or fieldType = "Check Box" Or fieldType = "Start Group" Or format = "Decimal" Or format = "Voucher/Cheque" Or format = "Total" Or fieldType = "Date" Then
            Return 0
        Else
            Return 1
        End If

    End Function
    ''' <summary>
    ''' Applies the same rule as IsEncrypted but always reads the type from the stored keys, so it
    ''' works whether or not cstField is loaded.
    ''' </summary>
    Function IsEncryptedIndex(index As Integer, Optional ByVal CD As Boolean = False) As Integer
        Dim fieldType As String
        Dim format As String = LoadFieldKey(index, 60411, "Format", -1)

        fieldType = LoadFieldKey(index, 4725, "FieldType", -1)

        If fieldType = "Service" Or fieldType = "Check Box" Or fieldType = "Start Group" Or format = "Decimal" Or format = "Voucher/Cheque" Or format = "Total" Or fieldType = "Date" Then
            Return 0
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Builds a LIKE condition for an address search and rewrites Value and IsNumber through ByRef.
    ''' Field is inserted into the text unchanged.
    ''' </summary>
    Function AddressLike(ByVal Field As String, ByRef Value As String, ByRef IsNumber As String)
        On Error Resume Next
        Dim ch As String = Mid$(Value, 1, 1)
        Dim pos As Long
        Dim addr As String
        Dim x As Integer
        Dim break As Long
        Dim p As Long
        break = -1
        pos = 0
        ' Finds the earliest position of any digit in Value, and break records which digit sits
        ' there.
        For x = 0 To 9
            p = InStr(Value, (JStrL(x)))
            If p > 0 And (pos = 0 Or p < pos) Then
                pos = p
                break = x
            End If
        Next
        ' For "Unit 12B" the digit 1 is first, at position 6. The condition becomes " (f LIKE '%'
        ' OR f LIKE '1%')", and Val of "12B" gives 12, so Value becomes "12".
        If break >= 0 Then 'is a number
            IsNumber = "1"
            addr = " (" + Field + " LIKE '%'" + " OR " + Field + " LIKE '" + JStrL(break) + "%')"
            Value = JStrL(CLng(Val(Mid$(Value, pos))))
        Else 'is a letter
            ' With no digits, the condition matches on the upper-cased first character, with
            ' quotes doubled. An empty Value gives " f LIKE '%'".
            addr = " " & Field & " LIKE '" & Replace(UCase(Mid$(Value, 1, 1)), "'", "''") & "%'"
            IsNumber = ""
            Value = Trim$(Value)
        End If
        Return addr
    End Function


    ''' <summary>
    ''' Builds the result-column list (fixed leading columns, then summary fields) and an " AND ..."
    ''' condition string from the visible fields' search values. It also fills SearchFields for
    ''' encrypted matches and appends to DescriptionFilter.
    ''' </summary>
    Function GetCustomFilterQuery(ByRef ColumnNames() As ColumnInfo, ByRef ColumnCount As Long, ByRef SearchFields() As ColumnInfo, ByRef SearchFieldCount As Long, ByRef DescriptionFilter As String)
        On Error Resume Next
        Dim prefix As String
        Dim i As Integer
        Dim clause As String = ""
        Dim FieldName As String
        Dim LabelName As String
        Dim filter As String
        Dim firstSearchField As Boolean = False
        Dim FieldEncrypted As Integer

        Dim FieldFormat As String

        Dim where_joinClause As String
        Dim FromTable As String


        ' FieldCount + 3 slots: room for all fields plus the two or three fixed leading columns,
        ' as long as fewer fields pass the filter than fixed columns are added.
        ReDim ColumnNames(FieldCount + 1 + 1)
        ReDim SearchFields(FieldCount + 1 + 1)

        where_joinClause = ""
        FromTable = ""
        ' Client forms (FormType 1) read tclientdetails and lead with id and date. Other forms
        ' read their own IDCode table and lead with client_id, group_id and date. IsDate 3 marks
        ' the creation-date columns.
        If FormType = 1 Then
            ColumnNames(0).IDCode = "id"
            ColumnNames(0).Name = "Client ID"
            ColumnNames(1).IDCode = "date"
            ColumnNames(1).IsDate = 3
            ColumnNames(1).Name = "Date Created"
            ColumnCount = 2
            FromTable = "tclientdetails"
        Else
            ColumnNames(0).IDCode = "client_id"
            ColumnNames(0).Name = "Client ID"
            ColumnNames(1).IDCode = "group_id"
            ColumnNames(1).Name = "Case ID"
            ColumnNames(2).IDCode = "date"
            ColumnNames(2).Name = "Date Created"
            ColumnNames(2).IsDate = 3
            ColumnCount = 3

            FromTable = IDCode

        End If
        ' Takes the same Summary, FieldDelete and client-filter tests as GetSummaryColumns, but in
        ' field index order rather than by Order and side.
        For i = 0 To FieldCount - 1
            If LoadFieldKey(cstField(i).ID, 16804, "Summary", -1) = True And LoadFieldKey(cstField(i).ID, 29405, "FieldDelete", -1) = "0" And (InStr(LoadFieldKey(cstField(i).ID, 39988, "glbClientFilter", -1), "[" + JStrL(ClientFilterID) + "]") > 0 Or FormType <> 1) Then
                ColumnNames(ColumnCount).IDCode = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
                clause += "," & FromTable & ColumnNames(ColumnCount).IDCode
                ColumnNames(ColumnCount).Name = LoadFieldKey(cstField(i).ID, 23645, "LabelName", -1)
                ColumnNames(ColumnCount).VisibleIf = LoadFieldKey(cstField(i).ID, 18711, "VisibleIf", -1)
                ColumnNames(ColumnCount).OnChangeUpdateForm = LoadFieldKey(cstField(i).ID, 8064, "OnChangeUpdateForm", -1)
                ColumnNames(ColumnCount).DSS_RefFieldName = LoadFieldKey(cstField(i).ID, 11238, "DSS_RefFieldName", -1)
                ColumnNames(ColumnCount).DSS_RefFieldType = LoadFieldKey(cstField(i).ID, 50951, "DSS_RefFieldType", -1)
                ColumnNames(ColumnCount).Confidential = cstField(i).Confidential
                ColumnNames(ColumnCount).Encrypted = IsEncrypted(i)
                ColumnNames(ColumnCount).Format = LoadFieldKey(cstField(i).ID, 60411, "Format", -1)

                Dim fldType As String = LoadFieldKey(cstField(i).ID, 4725, "FieldType", -1)
                Select Case fldType
                    Case "Start Group", "Check Box"
                        ColumnNames(ColumnCount).IsCheckBox = 1
                    Case Else
                        ColumnNames(ColumnCount).IsCheckBox = 0
                End Select

                If ColumnNames(ColumnCount).Format = "Time" Then
                    ColumnNames(ColumnCount).IsDate = 2
                ElseIf fldType = "Date" Then
                    ColumnNames(ColumnCount).IsDate = 1
                Else
                    ColumnNames(ColumnCount).IsDate = 0
                End If

                ColumnCount = ColumnCount + 1

            End If
        Next

        ' prefix starts with " AND " so the result can be appended to an existing WHERE clause.
        prefix = " AND "

        SearchFieldCount = 0
        If CustomSearchMode = False Then

            For i = 0 To FieldCount - 1

                If cstField(i).Visible Then
                    FieldEncrypted = IsEncrypted(i)

                    FieldName = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
                    LabelName = LoadFieldKey(cstField(i).ID, 23645, "LabelName", -1)
                    FieldFormat = LoadFieldKey(cstField(i).ID, 60411, "Format", -1)
                    ' Encrypted fields are compared by exact equality with the value encrypted
                    ' through InputEncrypt. The plain value is recorded in SearchFields.
                    If FieldEncrypted = 1 Then
                        filter = cstField(i).GetValue(0, "", DescriptionFilter)
                        If Len(filter) > 0 Then
                            ' firstSearchField means a condition has already been added, so each
                            ' later one needs its own " AND " joiner.
                            If firstSearchField Then
                                prefix += " AND "
                            End If
                            prefix += FromTable + "." + FieldName + "='" + Replace(mdlDatabase.InputEncrypt(filter, 1, False), "'", "''") + "' "
                            SearchFields(SearchFieldCount).Value = filter
                            SearchFields(SearchFieldCount).IDCode = FieldName
                            SearchFieldCount += 1
                            firstSearchField = True
                        End If
                    ElseIf FieldFormat = "Voucher/Cheque" Then
                        filter = cstField(i).GetValue(0, "", Nothing)
                        If Len(filter) > 0 Then
                            If firstSearchField Then
                                prefix += " AND "
                            End If
                            DescriptionFilter += LabelName + " LIKE " + filter + vbCrLf 'this will be used on the client query
                            prefix += FromTable + "." + FieldName + " LIKE '%" + Replace(filter, "'", "''") + "%' "

                            firstSearchField = True
                        End If
                    Else

                        ' For other fields, GetValue returns the condition text itself, given the
                        ' FieldName. Only the table name and a dot are put in front of it.
                        filter = cstField(i).GetValue(0, FieldName, DescriptionFilter)
                        If Len(filter) > 0 Then
                            If firstSearchField Then
                                prefix += " AND "
                            End If
                            prefix += FromTable & "." & filter
                            firstSearchField = True
                        End If
                    End If
                End If
            Next i
        End If
        ' With no condition added and custom search off, the result is empty. With custom search
        ' on, the text " AND " is still returned.
        If firstSearchField = False And CustomSearchMode = 0 Then
            Return ""
        End If
        prefix += where_joinClause
        Return prefix

    End Function


End Class
