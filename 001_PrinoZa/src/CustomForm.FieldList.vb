' Lays out the left and right columns of custom fields and edits the stored list of field
' definitions behind them. UpdateGroup runs EnumControls on the left column and then the right
' one, which fixes each field's visibility, tab order and group membership and sums the visible
' heights, and it then resizes the control through UpdateSize and restyles every field. The
' remaining methods read and write per-field keys through LoadFieldKey and UpdateFieldKey, using
' the field count stored under "glbField_Count". Most list edits force nSaveMode to 1 while they
' run and restore the previous value afterwards.
Partial Public Class CustomForm
    Inherits UserControl

    '
    '	FORM LAYOUY AND GROUPING
    '


    Private Function EnumControls(ByVal ctl As Control, ByRef Height As Long) As Integer
        ' Decides which fields in one column are shown, adds the heights of the shown fields to
        ' Height, numbers their TabIndex from 0, and returns how many are visible. Group state
        ' persists across calls in gCurrentFieldGroup and in nIsStartGroup and nIsEndGroup, which
        ' is why UpdateGroup resets them around each call.
        On Error Resume Next

        Dim CurrentPos As Integer = 0
        Dim GroupIsOpen As Boolean = False
        Dim NewVisible As Boolean = True
        Dim newCFList As New ArrayList
        Dim FinalOrder As New ArrayList
        FinalOrder.Clear()
        If ctl.HasChildren Then

            ' Insert(0) reverses the order of the Controls collection, so children A, B, C are
            ' walked as C, B, A.
            For Each ctlChild As Control In ctl.Controls
                If ctlChild.Text <> "Load" And ctlChild.Text <> "Save" And ctlChild.Text <> "Dummy" And ctlChild.Text <> "" Then
                    newCFList.Insert(0, ctlChild)
                End If
            Next

            ' Holds the NewVisible value pushed by each Start Group seen since the last End Group;
            ' the last entry is the state of the innermost open group.
            Dim VisConfig As New List(Of Boolean)
            For Each NewField As Control In newCFList
                If NewField.Text <> "Load" And NewField.Text <> "Save" And NewField.Text <> "Dummy" And NewField.Text <> "" Then

                    If CType(NewField, CustomField).Blank Then
                        CType(NewField, CustomField).Visible = False
                    ElseIf CType(NewField, CustomField).ID = -1 Then
                        CType(NewField, CustomField).Visible = False
                    ElseIf FormType = 1 And gEditMode = 0 And InStr(CType(NewField, CustomField).ClientFilter, "[" & JStrL(Me.ClientFilterID) & "]") = 0 Then
                        CType(NewField, CustomField).Visible = False
                    ElseIf CType(NewField, CustomField).Type = "Start Group" Then
                        If CType(NewField, CustomField).Delete = 0 Then
                            nIsStartGroup = True
                        End If
                        GroupIsOpen = True
                        ' The group's AccessLevels become the access levels of every ordinary
                        ' field that follows, until an End Group clears them.
                        gCurrentFieldGroup = LoadFieldKey(CType(NewField, CustomField).ID, 22391, "AccessLevels", -1)
                        Dim Hide As Boolean = False
                        ' A group opened inside another group takes its own visibility from the
                        ' enclosing group. If the enclosing group's entry is False, this group is
                        ' forced hidden and unchecked by the Else branch below.
                        If VisConfig.Count > 0 Then
                            CType(NewField, CustomField).Visible = VisConfig(VisConfig.Count - 1)
                            NewVisible = VisConfig(VisConfig.Count - 1)
                            If NewVisible = False Then
                                Hide = True
                            End If
                        Else
                            CType(NewField, CustomField).Visible = True
                        End If
                        ' A group admits its fields only when its chkEdit box is checked, it is
                        ' not deactivated (or the form is in edit mode), and it qualifies for the
                        ' current mode. In search mode that means Search, in summary mode Summary,
                        ' and it always qualifies as a custom report filter or when neither mode
                        ' is on.
                        If Hide = False And (CType(NewField, CustomField).Delete = 0 Or gEditMode = 1) _
                            And (IsCustomReportFilter Or (nFormSearch And CType(NewField, CustomField).Search) Or (nSummary And CType(NewField, CustomField).Summary) Or (Not nSummary And Not nFormSearch)) Then
                            If CType(NewField, CustomField).chkEdit.CheckState = CheckState.Checked Then
                                NewVisible = True
                            Else
                                NewVisible = False
                            End If
                        Else
                            CType(NewField, CustomField).Visible = False   'Do not display another Group if parent Group is inactive'
                            CType(NewField, CustomField).chkEdit.Checked = False
                            NewVisible = False
                        End If
                        ' Pushed even when False, so that a following nested Start Group sees the
                        ' hidden state.
                        VisConfig.Add(NewVisible)
                    ElseIf CType(NewField, CustomField).Type = "End Group" Then
                        gCurrentFieldGroup = ""
                        GroupIsOpen = False
                        ' The End Group row takes the visibility of the innermost group. The whole
                        ' list is then cleared, so a single End Group closes every nested level at
                        ' once.
                        If VisConfig.Count > 0 Then
                            CType(NewField, CustomField).Visible = VisConfig(VisConfig.Count - 1)
                            VisConfig.Clear()
                        End If
                        If CType(NewField, CustomField).Delete > 0 And gEditMode = 0 Then
                            CType(NewField, CustomField).Visible = False
                        End If
                        If CType(NewField, CustomField).Delete = 0 Then
                            nIsEndGroup = True
                        End If

                        ' Fields after the group are visible again by default.
                        NewVisible = True
                    Else
                        ' An ordinary field inherits whether a group is open and that group's
                        ' access levels. Confidential is reset on every pass and is recomputed
                        ' only for fields not named "Default".
                        CType(NewField, CustomField).ShowGroup(GroupIsOpen)
                        CType(NewField, CustomField).AccessLevels = gCurrentFieldGroup
                        CType(NewField, CustomField).Confidential = False

                        If NewField.Text <> "Default" Then

                            If Not FormSearch Then
                                ' A field remains readable when its levels are "0", empty or
                                ' "[-1]", when they are "[-2]" for a user with gAccessLevel 1, or
                                ' when they contain the employee's bracketed ID. For example,
                                ' "[5][9]" with gEmployeeID 9 stays readable; with gEmployeeID 4
                                ' it becomes Confidential.
                                If (CType(NewField, CustomField).AccessLevels = "0") _
                                            Or (Len(CType(NewField, CustomField).AccessLevels) = 0) _
                                            Or (CType(NewField, CustomField).AccessLevels = "[-1]") _
                                            Or (CType(NewField, CustomField).AccessLevels = "[-2]" And (gAccessLevel = 1)) _
                                            Or InStr(CType(NewField, CustomField).AccessLevels, "[" & JStrL(gEmployeeID) & "]") > 0 Then
                                Else
                                    CType(NewField, CustomField).Confidential = True
                                End If
                            End If
                            ' The branches are checked in order. Deactivated fields (Delete 1)
                            ' hide unless nShowDeactivated is set, and Delete 2 always hides.
                            ' Search and summary modes then filter by the field's own flags, but
                            ' only inside a visible group; otherwise the field simply follows the
                            ' group's state.
                            If CType(NewField, CustomField).Delete = 1 And Not nShowDeactivated Then
                                CType(NewField, CustomField).Visible = False
                            ElseIf CType(NewField, CustomField).Delete = 2 Then
                                CType(NewField, CustomField).Visible = False

                            ElseIf nFormSearch And Not IsCustomReportFilter And NewVisible Then
                                CType(NewField, CustomField).Visible = CType(NewField, CustomField).Search
                            ElseIf nFormSearch And IsCustomReportFilter And NewVisible Then
                                CType(NewField, CustomField).Visible = True
                            ElseIf nSummary And NewVisible Then
                                CType(NewField, CustomField).Visible = CType(NewField, CustomField).Summary
                            Else
                                CType(NewField, CustomField).Visible = NewVisible
                            End If
                        End If
                    End If
                    CType(NewField, CustomField).IsLast = False
                    ' Only shown fields take a height, a tab stop and a place in FinalOrder, so
                    ' TabIndex runs without gaps, for example 0, 1, 2 across three shown fields.
                    If CType(NewField, CustomField).Visible = True Then
                        Height += CType(NewField, CustomField).Height
                        CType(NewField, CustomField).TabIndex = CurrentPos
                        CurrentPos += 1
                        FinalOrder.Add(CType(NewField, CustomField))
                    End If
                End If
            Next
            ' Marks the last shown field, but only in plain data-entry mode (QueryMode 0 and not
            ' searching).
            If FinalOrder.Count > 0 And QueryMode = 0 And Not nFormSearch Then
                If CType(FinalOrder(FinalOrder.Count - 1), CustomField).Visible Then
                    CType(FinalOrder(FinalOrder.Count - 1), CustomField).IsLast = True
                End If
            End If
        End If

        ' This count of visible fields is the value UpdateGroup compares with 2 for the left
        ' column.
        Return (CurrentPos)

    End Function
    Public Sub UpdateSize()
        On Error Resume Next
        ' The control is never made shorter than its parent. For example, a content height of 800
        ' inside a 600-high parent gives 800, while 400 gives 600.
        If Not IsNothing(Me.Parent) Then
            If nMaxHeight > Me.Parent.Height Then
                Me.Height = nMaxHeight
            Else
                Me.Height = Me.Parent.Height
            End If
        End If
    End Sub
    Public Sub UpdateGroup()
        On Error Resume Next

        ' Returns at once while gNoUodateGroup is set, which leaves every layout and colour
        ' unchanged.
        If gNoUodateGroup Then Exit Sub
        Dim mHeightL As Long = 0
        Dim mHeightR As Long = 0
        nIsStartGroup = False
        nIsEndGroup = False

        ' Each column is the parent of its dummy button. The start and end group flags are copied
        ' out after each pass so that the left and right results are kept apart.
        Dim newCount As Integer = EnumControls(Me.btnDummyL.Parent, mHeightL)
        nIsLStartGroup = nIsStartGroup
        nIsLEndGroup = nIsEndGroup
        ' Cleared so that a group left open in the left column does not pass its access levels to
        ' fields in the right column.
        gCurrentFieldGroup = ""

        EnumControls(Me.btnDummyR.Parent, mHeightR)
        nIsRStartGroup = nIsStartGroup
        nIsREndGroup = nIsEndGroup
        gCurrentFieldGroup = ""
        ' The taller column sets the height, and 20 is added below as a margin. For example,
        ' columns of 500 and 620 give nMaxHeight 640.
        nMaxHeight = Math.Max(mHeightL, mHeightR)


        ' The date button is shown only when exactly two fields are visible in the left column, in
        ' a plain data-entry form (no query, no search, nFormType other than 3).
        If newCount = 2 And QueryMode = 0 And nFormSearch = False And nFormType <> 3 Then
            CustomFieldDate.ShowButton(1, True, 0)    '"Show Date"'
        Else
            CustomFieldDate.ShowButton(1, False, 0)    '"Hide Date"'
        End If
        nMaxHeight += 20
        UpdateSize()
        ' Resizing comes first so that the container recalculates its size from the updated
        ' height.
        CType(Me.Parent, CustomContainer).ReclacSize(False)



        Dim cRightMax As Integer = 0
        Dim cleftMax As Integer = 0
        Dim iRightMax As Integer = 0
        Dim ileftMax As Integer = 0
        Dim nValue As Integer
        ' Goes over every field in cstField, whichever column it sits in.
        For i As Integer = 0 To FieldCount - 1
            nValue = cstField(i).Parent.Controls.GetChildIndex(cstField(i))
            If Not cstField(i).RightSide Then
                cleftMax = Math.Max(nValue, cleftMax)
                ileftMax += 1
            Else
                cRightMax = Math.Max(nValue, cRightMax)
                iRightMax += 1
            End If
            ' After a drag, each field's child index in its column is stored as its new Order.
            If FieldPositionChanged Then
                UpdateFieldKey(cstField(i).ID, "Order", CStr(nValue), False)
            End If
            ' Yellow is left as it is. Otherwise red marks IsRed fields, group headers are tinted
            ' by form type (Lavender when FormType is 2, PeachPuff otherwise) except in search
            ' mode, and every other field is transparent.
            If cstField(i).BackColor <> Color.Yellow Then
                If cstField(i).IsRed Then
                    cstField(i).BackColor = Color.Red
                ElseIf cstField(i).Type = "Start Group" And Not nFormSearch Then
                    If FormType = 2 Then
                        cstField(i).BackColor = Color.Lavender
                    Else
                        cstField(i).BackColor = Color.PeachPuff
                    End If
                Else
                    cstField(i).BackColor = Color.Transparent
                End If
            End If
            cstField(i).UpdateLines()

            ' Outside edit mode, fields flagged to update the form trigger UpdateForm on every
            ' layout pass.
            If cstField(i).OnChangeUpdateForm = 1 And gEditMode = 0 Then
                UpdateForm(cstField(i))
            End If
        Next i
        FieldPositionChanged = False

    End Sub
    Public Sub ReloadSettings(ByVal index As Integer)
        On Error Resume Next
        ' The stored FieldType is reloaded before LoadSetting, so the settings load against the
        ' current type.
        cstField(index).Type = LoadFieldKey(cstField(index).ID, 4725, "FieldType", -1)
        LoadSetting(cstField(index))
    End Sub
    Public Sub CopyField(ByVal Index As Integer, ByVal CopyToIndex As Integer)
        On Error Resume Next
        ' Both list methods act on the cached form's list when nReadFromCacheList is set, and on
        ' TempForm's list otherwise.
        If nReadFromCacheList Then
            gListForm(nFormCachIndex).fList.CopyField(Index, CopyToIndex)
        Else
            TempForm.fList.CopyField(Index, CopyToIndex)
        End If

    End Sub

    Public Function DeleteListItem(ByVal Index As Integer, Optional ByVal Key As String = "") As Boolean
        On Error Resume Next

        If nReadFromCacheList Then
            gListForm(nFormCachIndex).fList.DeleteFieldKey(Index, Key)
        Else
            TempForm.fList.DeleteFieldKey(Index, Key)
        End If

    End Function
    Public Function IsActive(ByVal ID As Integer)
        On Error Resume Next
        ' Deactivated fields do not count, so an ID found only on a field with Delete not 0 gives
        ' False.
        For i As Integer = 0 To FieldCount - 1
            If cstField(i).ID = ID And cstField(i).Delete = 0 Then
                Return (True)
            End If
        Next
        Return (False)
    End Function

    Public Sub ReAssignID(ByVal ID As Integer, ByVal NewID As Integer)

        On Error Resume Next

        For i As Integer = 0 To FieldCount - 1
            ' Only the first active field with the old ID is renumbered.
            If cstField(i).ID = ID And cstField(i).Delete = 0 Then
                cstField(i).ID = NewID
                Exit For
            End If
        Next

    End Sub

    Public Function GetFTypeFieldName(ByVal FType As String)
        On Error Resume Next
        ' FieldCount is overwritten here with the stored count before the scan. The result is the
        ' name of the first field with that FType, or "" when none matches.
        FieldCount = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For i As Integer = 0 To FieldCount - 1
            If LoadFieldKey(i, 4580, "FType", -1) = FType Then
                Return (LoadFieldKey(i, 65172, "FieldName", -1))
            End If
        Next
        Return ("")
    End Function


    Public Sub DeleteFieldFromListIndex(ByVal i As Long)
        On Error Resume Next
        ' The save mode is forced to 1 only for the duration of the delete and then restored.
        Dim mTempSaveMode As Long = nSaveMode
        nSaveMode = 1
        Dim mIndex As Long = i
        Dim mCount As Integer = LoadFieldKey(-1, 21230, "glbField_Count", -1)

        Me.DeleteListItem(mIndex, "")
        nSaveMode = mTempSaveMode

    End Sub
    Public Function ReOrderFieldsAfterDelete(Optional ByVal StartIndex As Integer = 0)
        On Error Resume Next

        Dim TempSaveMode As Long = nSaveMode
        nSaveMode = 1
        Dim mCount As Long = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        Dim tK As Long = -1
        Dim i As Long = 0
        Dim tempFL As New FormList
        Do
            ' Compacts the stored indexes. Each key prefix is renamed into tempFL and merged back
            ' afterwards. For example, surviving indexes 0, 2 and 3 with StartIndex 0 become 0, 1
            ' and 2, and the count is set to 3.
            tK = TempForm.fList.FindNextIndex(tK + 1, mCount)
            If tK <> -1 Then
                If tK <> i + StartIndex Then
                    TempForm.fList.RenameListItem("F" & JStrL(tK) & "_", "F" & JStrL(i + StartIndex) & "_", tempFL)
                End If
                i += 1
            End If
        Loop Until tK = -1
        TempForm.fList.Merge(tempFL, False)
        UpdateFieldKey(-1, "glbField_Count", Trim(Str(i + StartIndex)), False)
        Dim ecount As Long
        ecount = i + StartIndex
        '
        ' FLD ORDER
        '
        Dim oRgMax As Integer = Nothing, oRgMin As Integer = Nothing, oIdx As Integer = -1
        Dim oIdxMax As Integer = Nothing
        ' Pass 0 handles the left column and pass 1 the right. Within each column the indexes are
        ' collected from the highest Order down to the lowest and then renumbered from oIdxMax
        ' downward, which keeps their relative order while closing the gaps.
        For O As Integer = 0 To 1
            Dim isRT As Boolean = False
            If O = 1 Then
                isRT = True
            End If
            FindMinMaxOrder(oRgMin, oRgMax, isRT, oIdxMax)

            Dim tmpindexList As New List(Of Integer)
            For nOrder As Integer = oRgMax To oRgMin Step -1
                oIdx = FindIndexFromOrder(nOrder, isRT, ecount)
                If oIdx >= 0 Then

                    tmpindexList.Add(oIdx)

                End If
            Next
            For ii2 As Integer = 0 To tmpindexList.Count - 1
                UpdateFieldKey(tmpindexList(ii2), "Order", JStrL(oIdxMax), False)
                oIdxMax -= 1
            Next
        Next
        nSaveMode = TempSaveMode

        ' The return value counts the surviving fields only and does not include StartIndex.
        Return (i)

    End Function

    Public Function ReOrderFields(Optional ByVal StartIndex As Integer = 0)
        On Error Resume Next

        Dim TempSaveMode As Long = nSaveMode
        nSaveMode = 1
        Dim mCount As Long = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        Dim tK As Long = -1
        Dim i As Long = 0
        Dim tempFL As New FormList
        Do
            ' This method compacts the indexes in the same way as ReOrderFieldsAfterDelete.
            tK = TempForm.fList.FindNextIndex(tK + 1, mCount)
            If tK <> -1 Then
                If tK <> i + StartIndex Then
                    TempForm.fList.RenameListItem("F" & JStrL(tK) & "_", "F" & JStrL(i + StartIndex) & "_", tempFL)
                End If
                i += 1
            End If
        Loop Until tK = -1
        TempForm.fList.Merge(tempFL, False)
        UpdateFieldKey(-1, "glbField_Count", Trim(Str(i + StartIndex)), False)

        Dim mloNegative As Long = -1
        Dim mloPositive As Long = -1
        Dim mlTotal As Long
        mlTotal = i + StartIndex
        ' Each side is numbered -1, -2, … in index order. For example, sides L, R, L receive
        ' Orders -1, -1 and -2.
        For n As Long = StartIndex To mlTotal - 1
            If LoadFieldKey(n, 25221, "RightSide", -1) = False Then
                UpdateFieldKey(n, "Order", JStrL(mloPositive), False)
                mloPositive -= 1
            Else
                UpdateFieldKey(n, "Order", JStrL(mloNegative), False)
                mloNegative -= 1
            End If
        Next
        nSaveMode = TempSaveMode

        Return (i)

    End Function

    Public Function OnList(ByVal str As String, ByRef List() As String, ByVal Count As Long)
        On Error Resume Next
        ' A linear search that returns the position of the first exact match, or -1.
        For i As Long = 0 To Count - 1
            If str = List(i) Then
                Return (i)
            End If
        Next
        Return (-1)
    End Function

    Public Sub DeleteNotOnList(ByRef List() As String, ByVal Count As Long)
        On Error Resume Next
        Dim mCount As Integer = CInt(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        ' Every stored field whose name is absent from the first Count entries of List is deleted.
        For i As Integer = 0 To mCount - 1
            If OnList(LoadFieldKey(i, 65172, "FieldName", -1), List, Count) = -1 Then
                DeleteFieldFromListIndex(i)
            End If
        Next
    End Sub

    Public Sub DeleteNonDefault()
        On Error Resume Next
        Dim mCount As Integer = CInt(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        For i As Integer = 0 To mCount - 1
            ' Every stored field whose Default key is False is deleted.
            If LoadFieldKey(i, 47264, "Default", -1) = False Then
                DeleteFieldFromListIndex(i)
            End If
        Next
    End Sub

    Public Function FindFieldFormat(ByVal FType As String) As Boolean
        On Error Resume Next
        ' Returns False when no field is current. Otherwise it reports whether another active
        ' field already has this FType; the loop index is compared with the current field's ID to
        ' exclude that field.
        If IsNothing(nCurrentField) Then
            Return (False)
        End If
        Dim mCount As Integer = CInt(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        For i As Integer = 0 To mCount - 1
            If LoadFieldKey(i, 4580, "FType", -1) = FType And Not (i = nCurrentField.ID) And Val(LoadFieldKey(i, 29405, "FieldDelete", -1)) = 0 Then
                Return (True)
            End If
        Next
        Return (False)
    End Function

    Public Function FindField(ByVal FieldName As String)
        On Error Resume Next
        Dim mCount As Integer = CInt(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        For i As Integer = 0 To mCount - 1
            ' Returns the index of the first stored field with this name, or -1.
            If LoadFieldKey(i, 65172, "FieldName", -1) = FieldName Then
                Return (i)
            End If
        Next
        Return (-1)
    End Function

    Public Function ShiftOrder(ByVal Index As Long, ByVal Count As Long)
        On Error Resume Next
        Dim mMinOrder As Integer = 0
        Dim mOrder As Long
        For i As Long = 0 To Count - 1
            ' Every Order at or below Index moves down by one, and the lowest new Order (never
            ' above 0) is returned. For example, Orders 2, 0 and -1 with Index 0 become 2, -1 and
            ' -2, and the method returns -2.
            mOrder = LoadFieldKey(i, 13869, "Order", -1)
            If mOrder <= Index Then
                UpdateFieldKey(i, "Order", JStrL(mOrder - 1), False)
                mMinOrder = Math.Min(mMinOrder, mOrder - 1)
            End If
        Next
        Return (mMinOrder)
    End Function

    Public Sub DeleteEncFrom()
        On Error Resume Next
        Dim mCount As Long = CLng(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        For i As Long = 0 To mCount - 1
            ' The "EncFrom" key is removed from every stored field.
            DeleteFieldKey(i, "EncFrom")
        Next
    End Sub

    Public Sub Merge(ByVal cfdatabase As CustomForm)
        On Error Resume Next
        Dim TempSaveMode As Long = nSaveMode
        nSaveMode = 1
        Dim mCount As Integer = CInt(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        Dim mNewCount As Integer
        Dim mIndex As Long
        Dim mFieldName As String
        Dim mAdded As Long
        Dim mMerged As Boolean
        Dim mMinOrder As Long
        ' Each field that also exists by name in cfdatabase takes that field's settings and extra
        ' list items, and is then deleted from cfdatabase. Whatever remains in cfdatabase after
        ' the loop is a new field for this form.
        For i As Integer = 0 To mCount - 1
            mFieldName = LoadFieldKey(i, 65172, "FieldName", -1)
            mIndex = cfdatabase.FindField(mFieldName)
            If mIndex <> -1 Then
                Dim mSourceDLCount As Long = cfdatabase.LoadFieldKey(mIndex, 38117, "DL_Count", -1)
                Dim mDLCount As Long = LoadFieldKey(i, 38117, "DL_Count", -1)
                Dim mNextDL As Long = mDLCount
                Dim mFound As Boolean
                Dim mItem As String
                Dim mEncrypted As Integer, mSourceEncrypted As Integer
                For j As Long = 0 To mSourceDLCount - 1
                    mItem = cfdatabase.LoadFieldKey(mIndex, 8918, "DL_", j)
                    mFound = False
                    ' Only this form's original items (indexes below mDLCount) are compared.
                    ' DL_Count is rewritten after each appended item.
                    For k As Long = 0 To mDLCount - 1
                        If mItem = LoadFieldKey(i, 8918, "DL_", k) Then
                            mFound = True
                            Exit For
                        End If
                    Next
                    If Not mFound Then
                        UpdateFieldKey(i, "DL_" & JStrL(mNextDL), mItem, False)
                        mNextDL += 1
                        UpdateFieldKey(i, "DL_Count", JStrL(mNextDL), False)
                    End If
                Next
                ' The column's data is converted from the source's encryption state to this form's
                ' encryption state.
                mEncrypted = IsEncryptedIndex(i, False)
                mSourceEncrypted = cfdatabase.IsEncryptedIndex(mIndex, False)
                mdlDatabase.ConvertColumn(IDCode, mFieldName, mSourceEncrypted, mEncrypted)
                UpdateFieldKey(i, "Summary", cfdatabase.LoadFieldKey(mIndex, 16804, "Summary", -1), False)
                UpdateFieldKey(i, "Protect", cfdatabase.LoadFieldKey(mIndex, 49179, "Protect", -1), False)
                UpdateFieldKey(i, "Search", cfdatabase.LoadFieldKey(mIndex, 44582, "Search", -1), False)
                UpdateFieldKey(i, "Mandatory", cfdatabase.LoadFieldKey(mIndex, 7804, "Mandatory", -1), False)
                UpdateFieldKey(i, "MultilineSize", cfdatabase.LoadFieldKey(mIndex, 7963, "MultilineSize", -1), False)
                UpdateFieldKey(i, "Multiline", cfdatabase.LoadFieldKey(mIndex, 60808, "Multiline", -1), False)
                UpdateFieldKey(i, "ImageIndex", cfdatabase.LoadFieldKey(mIndex, 33625, "ImageIndex", -1), False)
                UpdateFieldKey(i, "FixedList", cfdatabase.LoadFieldKey(mIndex, 3490, "FixedList", -1), False)
                cfdatabase.DeleteFieldFromListIndex(mIndex)
            End If
        Next
        ' The source's remaining fields are renumbered to start at mCount, so their keys follow
        ' this form's indexes 0 to mCount-1 instead of overlapping them, and their Orders restart
        ' at -1.
        mAdded = cfdatabase.ReOrderFields(mCount)
        mMerged = False
        mNewCount = CInt(Val(cfdatabase.LoadFieldKey(-1, 21230, "glbField_Count", -1)))
        mMinOrder = 0
        ' Each pass keeps the smaller value, so it ends as min(lowest Order of the added fields, 0).
        For j As Long = mNewCount - mAdded To mNewCount - 1
            mMinOrder = CLng(Math.Min(Val(cfdatabase.LoadFieldKey(j, 13869, "Order", -1)), mMinOrder))
        Next
        ' The lists are merged only if the source has an entry in the range mCount to mNewCount.
        ' The count grows only when that merge succeeds and something was added.
        mIndex = cfdatabase.TempForm.fList.FindNextListIndex(mCount, mNewCount)
        If mIndex <> -1 Then
            mMerged = TempForm.fList.Merge(cfdatabase.TempForm.fList, True)
            If mMerged And mAdded > 0 Then
                UpdateFieldKey(-1, "glbField_Count", JStrL(mCount + mAdded), False)
            End If
        End If
        ' Every Order is raised by the size of the lowest negative Order. For example, a minimum
        ' of -3 adds 3, so the lowest field ends at 0.
        If mMinOrder < 0 Then
            mMinOrder = Math.Abs(mMinOrder)
            mCount = CInt(Val(LoadFieldKey(-1, 21230, "glbField_Count", -1)))
            For j As Integer = 0 To mCount - 1
                UpdateFieldKey(j, "Order", JStrL(CLng(Val(LoadFieldKey(j, 13869, "Order", -1)) + mMinOrder)), False)
            Next
        End If
        nSaveMode = TempSaveMode
    End Sub

    Public Sub DeleteFieldFromList(ByVal FieldName As String)
        On Error Resume Next
        Dim mID As Long = -1
        ' The loop does not stop at the first match, so the last field with this name is the one
        ' deleted.
        For i As Integer = 0 To FieldCount - 1
            If LoadFieldKey(i, 65172, "FieldName", -1) = FieldName Then
                mID = i
            End If
        Next
        Dim mCount As Integer = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        If mID <> -1 Then
            DeleteListItem(mID, "")
            ActualCount -= 1
        End If
    End Sub

    Public Sub SaveDropDownList()
        On Error Resume Next
        ' Runs only while the drop-down editor is open. It hides the editor and stores every row
        ' except the last: four rows give DL_Count 3 and keys DL_0 to DL_2.
        If CType(Me.Parent, CustomContainer).lvDropDown.Visible Then
            CType(Me.Parent, CustomContainer).lvDropDown.Visible = False
            UpdateFieldKey(mLastDropDownListID, "DL_Count", JStrL(CType(Me.Parent, CustomContainer).lvDropDown.Items.Count - 1), False)
            For i As Integer = 0 To CType(Me.Parent, CustomContainer).lvDropDown.Items.Count - 2
                UpdateFieldKey(mLastDropDownListID, "DL_" & JStrL(i), CType(Me.Parent, CustomContainer).lvDropDown.Items(i).Text, False)
            Next
        End If
    End Sub

End Class
