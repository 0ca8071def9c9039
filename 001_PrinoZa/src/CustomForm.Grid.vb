' Builds a DataGridView out of the field definitions read through LoadFieldKey and fills it from
' the form's table. Labels starting "(C)" or "(c)" become columns, and labels starting "(R)"
' become blocks of rows, one row per DL_ entry. Loading matches each record to a row by the text
' in the first column, then loads the 'GLB' record into the cstField controls. The other members
' react to field events: visibility rules in VisibleIf, syncing the parent CustomContainer's
' format and type combos, filling in a postcode, and grid recalculation through CalcTotals,
' CalcGridTotals and the shared flags gCalculateGrid and gGridRowIndex. Most handlers use On Error
' Resume Next, so a failing step is skipped silently.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' With Show False the grid is hidden and its rows are cleared. With Show True every column and
    ''' row is rebuilt from scratch, so earlier edits in the grid are discarded.
    ''' </summary>
    Public Sub ShowDataGrid(ByVal Show As Boolean, ByVal Load As Boolean, ByVal nGroupID As Long)

        Dim Header As String
        Dim Testing As String
        Dim strRowName As String
        Dim nRowCount As Integer
        Dim nCounter As Integer
        Dim i As Integer
        Dim nIndex As Long
        ' Only indices 0 and 1 are used: the highest Order among fields on the left side and among
        ' fields on the right side.
        Dim lvlMax(2) As Long
        Dim j As Integer
        Dim k As Integer
        Dim nRowTag As Long
        Dim strName As String
        Dim Subs As Integer


        If Show Then
            Me.DataGridView1.Visible = True
            Me.DataGridView1.Dock = DockStyle.Fill

            Me.DataGridView1.AllowUserToAddRows = False
            Me.DataGridView1.Columns.Clear()
            Me.DataGridView1.Rows.Clear()

            lvlMax(0) = 0
            lvlMax(1) = 0
            ' Val turns a missing or non-numeric Order into 0, so such fields count as order 0
            ' when finding the maximum.
            For nIndex = 0 To CLng(LoadFieldKey(-1, 21230, "glbField_Count", -1)) - 1
                If LoadFieldKey(nIndex, 25221, "RightSide", -1) = False Then
                    lvlMax(0) = Math.Max(lvlMax(0), Val(LoadFieldKey(nIndex, 13869, "Order", -1)))
                Else
                    lvlMax(1) = Math.Max(lvlMax(1), Val(LoadFieldKey(nIndex, 13869, "Order", -1)))
                End If

            Next


            Header = ""
            nRowCount = 0
            ' The left side (k = 0) is walked first, then the right side, each from its highest
            ' Order down to 0. Columns and row blocks are therefore added in descending Order, and
            ' a negative index from FindFieldByOrder is skipped.
            For k = 0 To 1
                For nRowTag = lvlMax(k) To 0 Step -1
                    i = FindFieldByOrder(k, nRowTag)

                    If i >= 0 And LoadFieldKey(i, 29405, "FieldDelete", -1) = "0" Then
                        Header = LoadFieldKey(i, 23645, "LabelName", -1)
                        ' The first three characters of the label choose its role. For example
                        ' "(C) Amount" gives a column headed "Amount", because Mid from position 4
                        ' is trimmed.
                        strName = Mid(Header, 1, 3)


                        If strName = "(C)" Or strName = "(c)" Then
                            Me.DataGridView1.Columns.Add("Field", VB.Trim(Mid(Header, 4)))

                            ' Decimal fields get Double values, the "n2" format and right
                            ' alignment. Under an English culture, 1234.5 shows as "1,234.50".
                            If cstField(i).IsDecimal = True Then
                                Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).DefaultCellStyle.Format = "n2"
                                Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ValueType = GetType(Double)
                                Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            End If

                            ' Only the upper-case "(C)" makes the column read-only, so "(c)"
                            ' columns stay editable.
                            If strName = "(C)" Then
                                Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).ReadOnly = True
                            End If

                            ' The Tag holds the field name. Column 0's Tag is used as the key
                            ' column in the load queries, and every Tag is the token replaced in
                            ' row formulas by CalcGridFieldTotal.
                            Me.DataGridView1.Columns(Me.DataGridView1.Columns.Count - 1).Tag = LoadFieldKey(i, 65172, "FieldName", -1)

                        ElseIf strName = "(R)" Then
                            Dim S As Boolean
                            Dim GTFilter As String = ""

                            S = False
                            ' Every "(R)" block after the first is preceded by a blank read-only
                            ' separator row. nRowCount always equals the number of rows added
                            ' since Rows.Clear, so Rows(nRowCount - 1) is the row just added.
                            If nRowCount > 0 Then
                                Me.DataGridView1.Rows.Add("")
                                nRowCount = nRowCount + 1
                                Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True
                            End If

                            ' The block's heading row is shown in bold Arial 12 and cannot be
                            ' edited.
                            Me.DataGridView1.Rows.Add(VB.Trim(Mid(Header, 4)))

                            nRowCount = nRowCount + 1
                            Me.DataGridView1.Rows(nRowCount - 1).DefaultCellStyle.Font = New Font("Arial", 12, FontStyle.Bold)
                            Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True

                            'keep going until at the end of the DL tags

                            For j = 0 To CInt(LoadFieldKey(i, 38117, "DL_Count", -1)) - 1
                                ' Each DL_ entry becomes one row labelled with its text. "(TS)"
                                ' first adds a blank spacer row, "(TE)" only strips its prefix,
                                ' and "(F=" keeps the whole text up to the first ")" as GTFilter.
                                ' For example, "(F=abc) Total" gives GTFilter "(F=abc)".
                                strRowName = LoadFieldKey(i, 8918, "DL_", j)

                                ' S is reset for every entry. Subs is read only when S is True,
                                ' and it is set in the same branch, so a stale Subs value is never
                                ' used.
                                S = False

                                If Mid(strRowName, 1, 4) = "(TS)" Then
                                    Me.DataGridView1.Rows.Add("")
                                    nRowCount = nRowCount + 1
                                    Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True
                                    S = True
                                    strRowName = VB.Trim(Mid(strRowName, 5))
                                    Subs = 1
                                ElseIf Mid(strRowName, 1, 4) = "(TE)" Then
                                    S = True
                                    strRowName = VB.Trim(Mid(strRowName, 5))
                                    Subs = 2
                                ElseIf Mid(strRowName, 1, 3) = "(F=" Then
                                    S = True
                                    GTFilter = VB.Trim(Mid(strRowName, 1, InStr(strRowName, ")")))
                                    Subs = 3
                                End If

                                Me.DataGridView1.Rows.Add(strRowName)
                                nRowCount = nRowCount + 1

                                ' Empty DL_ entries become read-only spacer rows.
                                If Me.DataGridView1.Rows(nRowCount - 1).Cells(0).Value = "" Then
                                    Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True
                                End If

                                ' Marker rows are bold Arial 11 and read-only, and the marker
                                ' itself is kept in the first cell's Tag. For "(F=abc) Total" the
                                ' visible label becomes "Total" at the Subs = 3 step.
                                If S = True Then
                                    Me.DataGridView1.Rows(nRowCount - 1).DefaultCellStyle.Font = New Font("Arial", 11, FontStyle.Bold)

                                    If Subs = 1 Then
                                        Me.DataGridView1.Rows(nRowCount - 1).Cells(0).Tag = "(TS)"
                                        Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True

                                    ElseIf Subs = 2 Then
                                        Me.DataGridView1.Rows(nRowCount - 1).Cells(0).Tag = "(TE)"
                                        Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True

                                    ElseIf Subs = 3 Then
                                        Me.DataGridView1.Rows(nRowCount - 1).Cells(0).Tag = GTFilter
                                        Me.DataGridView1.Rows(nRowCount - 1).Cells(0).Value = VB.Trim(Mid(strRowName, GTFilter.Length + 1))
                                        Me.DataGridView1.Rows(nRowCount - 1).ReadOnly = True

                                    End If
                                End If
                            Next j
                        End If
                    End If
                Next nRowTag
            Next k


            ' The first query returns the group's records whose key column is not 'GLB'. Each
            ' record is matched against the row labels, and only the first row whose label equals
            ' the key gets columns 1 onward filled, each from the record field named by that
            ' column's Tag. Records with no matching label are ignored.
            If Load = True Then
                SelQuery("SELECT * FROM " & IDCode & " WHERE group_id='" & JStrL(GroupID) & "' AND " & Me.DataGridView1.Columns(0).Tag & "<>'GLB'", 0, 0, True)

                Testing = ""
                ' slsGetRow(0) advances cursor 0 and ends the loop when no record is returned.
                Do While slsGetRow(0)
                    Testing = InputGet(Me.DataGridView1.Columns(0).Tag, 0, False, 0)

                    'search for line item

                    For nCounter = 0 To Me.DataGridView1.Rows.Count - 1
                        If Me.DataGridView1.Rows(nCounter).Cells(0).Value = Testing Then
                            For k = 1 To Me.DataGridView1.Columns.Count - 1
                                Me.DataGridView1.Rows(nCounter).Cells(k).Value = InputGet(Me.DataGridView1.Columns(k).Tag, 0, False, 0)
                            Next

                            Exit For
                        End If
                    Next
                Loop

                ' The 'GLB' record holds form-level values rather than a grid line. Only its first
                ' row is read, and each cstField is set from the column named by its FieldName.
                SelQuery("SELECT * FROM " & IDCode & " WHERE group_id='" & JStrL(GroupID) & "' AND " & Me.DataGridView1.Columns(0).Tag & "='GLB'", 0, 0, True)

                If slsGetRow(0) Then
                    For i = 0 To FieldCount - 1
                        cstField(i).SetValue(InputGet(LoadFieldKey(i, 65172, "FieldName", -1), 0, False, 0))
                    Next
                End If
                ' Cursor 0 is closed once, after both queries on it have been read.
                InputCloseSelect(0)
            End If
            ' The first column is auto-sized only after the rows exist, so it fits the longest row
            ' label.
            Me.DataGridView1.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Else
            Me.DataGridView1.Visible = False
            Me.DataGridView1.Rows.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Any error, such as TempForm not being set, is ignored.
    ''' </summary>
    Public Sub ClearTempForm()
        On Error Resume Next
        TempForm.fList.Clear()

    End Sub
    ''' <summary>
    ''' In cache mode the data comes from the gListForm entry at nFormCachIndex, otherwise from
    ''' TempForm. The function is untyped, so if an error occurs it returns Nothing.
    ''' </summary>
    Public Function GetFormData()
        On Error Resume Next
        If nReadFromCacheList Then
            GetFormData = gListForm(nFormCachIndex).fList.GetData

        Else
            GetFormData = TempForm.fList.GetData

        End If

    End Function
    Private Sub CustomFieldDate_AddButton(ByVal sender As System.Object) Handles CustomFieldDate.AddButton
        On Error Resume Next
        AddButton(Me.CustomFieldID)
    End Sub

    Private Sub CustomFieldDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomFieldDate.Load

    End Sub

    ''' <summary>
    ''' Returns an empty string when no field is current.
    ''' </summary>
    Public Function GetCurrentFormat()
        'Get format from a NEW control
        On Error Resume Next

        If Not IsNothing(nCurrentField) Then
            GetCurrentFormat = nCurrentField.FieldFormat
        Else
            GetCurrentFormat = ""
        End If

    End Function
    Public Function GetCurrentFieldIDCode()
        On Error Resume Next

        If Not IsNothing(nCurrentField) Then
            GetCurrentFieldIDCode = nCurrentField.FieldName
        Else
            GetCurrentFieldIDCode = ""
        End If

    End Function

    ''' <summary>
    ''' Re-runs ClickDropDown on the current field so the parent's format and type combos match its
    ''' control type again.
    ''' </summary>
    Public Sub UpdateFormat()
        On Error Resume Next
        If Not IsNothing(nCurrentField) Then

            Me.ClickDropDown(nCurrentField)

        End If
    End Sub

    ''' <summary>
    ''' Enter only triggers a find while the form is in search mode.
    ''' </summary>
    Public Sub PressEnter(ByVal sender As Object)
        'Find next
        On Error Resume Next

        If nFormSearch Then
            frmFind.ClickButtonFind()
        End If
    End Sub

    ''' <summary>
    ''' When the parent container scrolls, the sender's Top is stored in CurrentPosPanel before
    ''' Reposition(False) is called.
    ''' </summary>
    Public Sub RepositionScroll(ByVal sender As Object)
        On Error Resume Next
        If CType(Me.Parent, CustomContainer).IsScroll = True Then
            CurrentPosPanel = CType(sender, CustomField).Top

            CType(Me.Parent, CustomContainer).Reposition(False)
        End If

    End Sub

    ''' <summary>
    ''' Refills field i's drop-down with the names of OASISServiceList entries whose Programme
    ''' contains the given text, a case-sensitive substring match. An empty Programme leaves the
    ''' list empty. nValue is re-applied afterwards because clearing the items drops the old
    ''' selection.
    ''' </summary>
    Public Sub UpdateDropDownMenuOASIS(ByVal i As Integer, ByVal Programme As String, ByVal nValue As String)
        Dim O As OASISService


        cstField(i).cmbEdit.Items.Clear()

        If Programme.Length > 0 Then
            For Each O In OASISServiceList
                If O.Programme.IndexOf(Programme) >= 0 Then

                    cstField(i).cmbEdit.Items.Add(O.Name)

                End If
            Next

        End If
        cstField(i).SetValue(nValue)

    End Sub

    ''' <summary>
    ''' An empty suburb changes nothing. Otherwise the state is taken from the first AddressState
    ''' field, or "" if none exists. GetPostcode's result is written into the first AddressPostcode
    ''' field, overriding the "0000" default.
    ''' </summary>
    Public Sub SelectSuburb(ByVal sender As Object)
        On Error Resume Next

        Dim nNum As Integer
        Dim i As Integer
        Dim nPC As String
        Dim nState As String
        Dim nSuburb As String

        nNum = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))
        nState = ""
        nPC = "0000"
        nSuburb = CType(sender, CustomField).cmbEdit.Text
        If nSuburb.Length > 0 Then

            For i = 0 To nNum - 1
                If cstField(i).nFType = "AddressState" Then
                    nState = cstField(i).GetValue
                    Exit For
                End If
            Next

            For i = 0 To nNum - 1
                If cstField(i).nFType = "AddressPostcode" Then
                    nPC = GetPostcode(nState, nSuburb)
                    cstField(i).SetValue(nPC)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' SuspendLayout and ResumeLayout group all the visibility changes into a single layout pass.
    ''' </summary>
    Public Sub UpdateForm(ByVal sender As Object)
        On Error Resume Next
        Dim nNum As Integer
        Dim i As Integer
        Dim MaxHeight As Integer
        Dim ShowMode As Integer

        Me.SuspendLayout()
        nNum = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))

        MaxHeight = 0
        ShowMode = 0

        For i = 0 To nNum - 1

            ' A VisibleIf of "Name|Value" shows the field only when the sender is field Name and
            ' its text equals Value. Fields whose rule names some other sender keep their current
            ' visibility.
            If Not IsNothing(cstField(i).VisibleIf) AndAlso cstField(i).VisibleIf.Length > 0 AndAlso cstField(i).VisibleIf <> "0" Then
                Dim BS As Integer
                Dim NFT As String
                Dim nDV As String

                ' BS is the zero-based position of "|". For "ab|Yes", BS is 2, Mid(…, 1, 2) gives
                ' "ab" and Mid(…, 4) gives "Yes".
                BS = (cstField(i).VisibleIf.IndexOf("|"))

                NFT = Mid(cstField(i).VisibleIf, 1, BS)
                nDV = Mid(cstField(i).VisibleIf, BS + 2)

                ShowMode = 1

                If CType(sender, CustomField).FieldName = NFT Then

                    If CType(sender, CustomField).cmbEdit.Text = nDV Then
                        cstField(i).Visible = True
                    Else
                        cstField(i).Visible = False
                    End If

                End If
            Else

                ' Fields without a rule are checked against fixed pairs of field names. For the
                ' second pair, the target's drop-down is rebuilt from the sender field's value
                ' while the target keeps its current value.
                If CType(sender, CustomField).FieldName = "f_c4f58a746db49" And cstField(i).FieldName = "f_c4f782901bf10" And Not Me.nFormSearch Then
                    ''DEBIT - CREDIT

                    Dim NewDD As String
                    NewDD = CType(sender, CustomField).GetValue

                ElseIf CType(sender, CustomField).FieldName = "f_119a2ea954832a" And cstField(i).FieldName = "f_1193ecb22809d2" Then

                    Dim j As Integer

                    For j = 0 To nNum - 1
                        If cstField(j).FieldName = "f_119a2ea954832a" Then
                            UpdateDropDownMenuOASIS(i, cstField(j).GetValue, cstField(i).GetValue)
                            Exit For
                        End If
                    Next

                End If

            End If

            ' MaxHeight ends as the bottom edge of the lowest visible field.
            If cstField(i).Visible Then
                MaxHeight = Math.Max(MaxHeight, cstField(i).Top + cstField(i).Height)
            End If
        Next
        ' The form height changes only when at least one VisibleIf rule was seen, so forms without
        ' rules keep their height.
        If ShowMode = 1 Then
            Me.MaxHeight = MaxHeight
        End If
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Maps the chosen control type to defaults on the parent container. Date forces the Date
    ''' format unless the format is already Date or Time. Text Box and Drop Down Menu turn Date or
    ''' Time formats into Alphanumeric. Label and End Group reset both combos to None, and Check Box
    ''' and Start Group use the Decimal format. Every choice then sets FieldType and calls
    ''' UpdatePanel.
    ''' </summary>
    Public Sub ClickDropDown(ByVal sender As Object)
        On Error Resume Next
        'Current editting format

        If CType(sender, CustomField).cmbEdit.Text = "Date" Then
            If CType(Me.Parent, CustomContainer).cmbFormat.Text <> "Date" And CType(Me.Parent, CustomContainer).cmbFormat.Text <> "Time" Then
                CType(Me.Parent, CustomContainer).cmbFormat.Text = "Date"
            End If

            If CType(Me.Parent, CustomContainer).cmbType.Text <> "Date Of Birth" Then
                CType(Me.Parent, CustomContainer).cmbType.Text = "None"
            End If


        ElseIf CType(sender, CustomField).cmbEdit.Text = "Text Box" Or CType(sender, CustomField).cmbEdit.Text = "Drop Down Menu" Then
            If CType(Me.Parent, CustomContainer).cmbFormat.Text = "Date" Or CType(Me.Parent, CustomContainer).cmbFormat.Text = "Time" Then
                CType(Me.Parent, CustomContainer).cmbFormat.Text = "Alphanumeric"
            End If

            If CType(Me.Parent, CustomContainer).cmbType.Text = "Date Of Birth" Then
                CType(Me.Parent, CustomContainer).cmbType.Text = "None"
            End If

        ElseIf CType(sender, CustomField).cmbEdit.Text = "Label" Or CType(sender, CustomField).cmbEdit.Text = "End Group" Then
            CType(Me.Parent, CustomContainer).cmbType.Text = "None"
            CType(Me.Parent, CustomContainer).cmbFormat.Text = "None"

        ElseIf CType(sender, CustomField).cmbEdit.Text = "Check Box" Or CType(sender, CustomField).cmbEdit.Text = "Start Group" Then
            CType(Me.Parent, CustomContainer).cmbFormat.Text = "Decimal"
            CType(Me.Parent, CustomContainer).cmbType.Text = "None"

        End If

        CType(Me.Parent, CustomContainer).FieldType = CType(sender, CustomField).cmbEdit.Text

        CType(Me.Parent, CustomContainer).UpdatePanel()

    End Sub

    ''' <summary>
    ''' Sets the control-type text on every field whose ID matches the current field. Nothing
    ''' changes when there is no current field.
    ''' </summary>
    Public Sub SetCurrentFieldType(ByVal Type As String)
        On Error Resume Next
        Dim nNum As Integer
        Dim i As Integer

        nNum = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))

        For i = 0 To nNum - 1
            If Not IsNothing(nCurrentField) AndAlso cstField(i).ID = nCurrentField.ID Then 'try to match codes
                cstField(i).cmbEdit.Text = Type
            End If
        Next

    End Sub
    ''' <summary>
    ''' The sender's ID is used directly as the field index whose AccessLevels key is updated with
    ''' the sender's value.
    ''' </summary>
    Public Sub SaveGroup(ByVal sender As Object)
        'Click Save Group

        Dim i As Integer
        On Error Resume Next


        'Access Level
        i = CType(sender, CustomField).ID

        UpdateFieldKey(i, "AccessLevels", CType(sender, CustomField).GetValue, False)


    End Sub
    ''' <summary>
    ''' The timer fires once, because it disables itself first. Outside summary mode it clears the
    ''' text selection in every field's combo and then moves focus to CustomFieldID.
    ''' </summary>
    Private Sub TimerUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUpdate.Tick
        On Error Resume Next
        Dim i As Integer
        TimerUpdate.Enabled = False

        If nSummary = False Then
            For i = 0 To cstField.Count - 1

                cstField(i).cmbEdit.SelectionStart = 0
                cstField(i).cmbEdit.SelectionLength = 0

            Next

            CustomFieldID.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Calls SaveFormToFile with 1, "TempForm" and this control.
    ''' </summary>
    Private Sub lstFormCode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Call SaveFormToFile(1, "TempForm", Me)

    End Sub

    Private Sub lstFormCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub DataGridView1_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Entering a read-only cell sends Tab, so the keyboard moves past headings, spacer rows and
    ''' "(C)" columns. Each Tab raises CellEnter again until an editable cell is reached. The
    ''' current cell is read from CurrentCell rather than from e.
    ''' </summary>
    Private Sub DataGridView1_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        Dim nRowIndex As Integer
        Dim nColIndex As Integer

        nColIndex = Me.DataGridView1.CurrentCell.ColumnIndex
        nRowIndex = Me.DataGridView1.CurrentCell.RowIndex

        If Me.DataGridView1.Rows(nRowIndex).Cells(nColIndex).ReadOnly Then
            SendKeys.Send("{Tab}")
        End If
    End Sub

    ''' <summary>
    ''' Returns early on read-only columns and does nothing else for other columns.
    ''' </summary>
    Private Sub DataGridView1_CellLeave(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
        'After we leave a cell


        On Error Resume Next

        If Me.DataGridView1.Columns(e.ColumnIndex).ReadOnly Then
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Recalculates only in save mode 1 and only for editable columns. gCalculateGrid and
    ''' gGridRowIndex are set only while CalcTotals runs, and the flag is cleared before
    ''' CalcGridTotals(e.RowIndex) is called. If ShowDataGrid loads values while nSaveMode is 1,
    ''' each cell it fills also triggers this.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If nSaveMode = 1 Then
            If Not Me.DataGridView1.Columns(e.ColumnIndex).ReadOnly Then
                gCalculateGrid = True

                gGridRowIndex = e.RowIndex
                CalcTotals()
                gCalculateGrid = False
                CalcGridTotals(e.RowIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each column's Tag in the formula is replaced by Str(Val(cell)) from row index. For example,
    ''' with tags "qty" and "price" holding 2 and 3.5, "qty*price" becomes " 2* 3.5", because Str
    ''' adds a leading space for non-negative numbers.
    ''' </summary>
    Public Function CalcGridFieldTotal(ByVal index As Integer, ByVal strTotal As String) As Double
        'Calculates a row total

        On Error Resume Next
        Dim C As mcCalc
        Dim mBeep As Boolean
        Dim nText As String
        Dim i As Integer

        C = New mcCalc()

        For i = 0 To Me.DataGridView1.Columns.Count - 1
            strTotal = Replace(strTotal, Me.DataGridView1.Columns(i).Tag, Str(Val(Me.DataGridView1.Rows(index).Cells(i).Value)))

        Next

        nText = JStrD(C.evaluate(strTotal, mBeep))


        ' NaN and infinite results are turned into an empty string.
        If nText = "NaN" Or nText = "Infinity" Or nText = "-Infinity" Then
            nText = ""
        End If

        ' Returns the evaluated text only when evaluate sets mBeep, otherwise "0.00".
        If mBeep Then
            CalcGridFieldTotal = nText
        Else
            CalcGridFieldTotal = "0.00"
        End If

    End Function

End Class
