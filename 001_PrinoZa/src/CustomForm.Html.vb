Imports System.Drawing.Printing
Imports System.Text.RegularExpressions


Partial Public Class CustomForm
    Inherits UserControl

    ''' <summary>
    ''' Looks up the client's tgservice record for the day in nDate and returns True only when both
    ''' that record and a row in its form table are found. The form table's name is read from the
    ''' record's form_idcode, its id becomes CaseID, and SessionID comes from the form-table row
    ''' whose group_id equals CaseID. The first pass requires the given activity; the fallback
    ''' accepts any record with dss_outlet_activity above '0'. CaseID can already be set when the
    ''' function returns False.
    ''' </summary>
    Function FindCaseSession(ByVal gClientID As Long, ByVal nDate As String, ByVal ActivtyID As Long, ByRef CaseID As Long, ByRef SessionID As Long)
        Dim frmname As String

        ' The window below runs from nDate to nDate followed by " 23:59:59", so it covers a single
        ' day only when nDate has no time part.
        nDate = ClampDate(nDate)

        ' A zero or negative activity ID skips straight to the general lookup below.
        If ActivtyID > 0 Then
            SelQuery("SELECT * FROM tgservice WHERE date>='" & nDate & "' AND date<'" & nDate & " 23:59:59' AND dss_outlet_activity='" & JStrL(ActivtyID) & "' AND client_id='" & JStrL(gClientID) & "' AND form_idcode!='" & InputEncrypt("cid_c55b06c5c83e6", 2, False) & "'  AND form_idcode!='" & InputEncrypt("cid_fef0c13e05568", 2, False) & "'", 0, 0, True)
            If slsGetRow(0) Then
                CaseID = InputGet("id", 0, False, 0)
                frmname = InputGet("form_idcode", 2, False, 0)
                ' Each select is closed before the next query reuses the same 0 argument.
                InputCloseSelect(0)
                SelQuery("SELECT * FROM " & frmname & " WHERE group_id='" & JStrL(CaseID) & "'", 0, 0, True)
                If slsGetRow(0) Then
                    SessionID = InputGet("session_id", 0, False, 0)
                    InputCloseSelect(0)
                    FindCaseSession = True
                    Exit Function
                End If
            End If
        End If
        ' Fallback pass, also reached when the activity-specific pass found a service row but no
        ' matching form row.
        SelQuery("SELECT * FROM tgservice WHERE date>='" & nDate & "' AND date<'" & nDate & " 23:59:59' AND dss_outlet_activity>'0' AND client_id='" & JStrL(gClientID) & "' AND form_idcode!='" & InputEncrypt("cid_c55b06c5c83e6", 2, False) & "'  AND form_idcode!='" & InputEncrypt("cid_fef0c13e05568", 2, False) & "'", 0, 0, True)
        If slsGetRow(0) Then
            CaseID = InputGet("id", 0, False, 0)
            frmname = InputGet("form_idcode", 2, False, 0)
            InputCloseSelect(0)
            SelQuery("SELECT * FROM " & frmname & " WHERE group_id='" & JStrL(CaseID) & "'", 0, 0, True)
            If slsGetRow(0) Then
                SessionID = InputGet("session_id", 0, False, 0)
                InputCloseSelect(0)
                FindCaseSession = True
                Exit Function
            End If
        End If
        ' Reached only when neither pass found both rows.
        FindCaseSession = False
    End Function

    ''' <summary>
    ''' Checks for the digits 1 to 5 in that order, not by their position in the text. For example,
    ''' "5 of 1" returns "1", because 1 is tested first. Text without any of these digits comes back
    ''' unchanged.
    ''' </summary>
    Function getScore(ByVal tempStr As String)
        If tempStr.IndexOf("1") >= 0 Then
            tempStr = "1"
        ElseIf tempStr.IndexOf("2") >= 0 Then
            tempStr = "2"
        ElseIf tempStr.IndexOf("3") >= 0 Then
            tempStr = "3"
        ElseIf tempStr.IndexOf("4") >= 0 Then
            tempStr = "4"
        ElseIf tempStr.IndexOf("5") >= 0 Then
            tempStr = "5"
        End If
        Return tempStr
    End Function

    ''' <summary>
    ''' Appends one ListView column per grid column, keeping right alignment, then adds an extra
    ''' "No" column. Columns are added, never cleared, so nList.Columns(i) refers to the column just
    ''' added only when the list starts with no columns.
    ''' </summary>
    Sub CopyGridToList(ByRef nList As System.Windows.Forms.ListView)
        Dim i As Integer, t As Integer

        For i = 0 To Me.DataGridView1.Columns.Count - 1
            nList.Columns.Add(Me.DataGridView1.Columns(i).HeaderText)
            If Me.DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
                nList.Columns(i).TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            End If
        Next
        nList.Columns.Add("No")

        For t = 0 To Me.DataGridView1.Rows.Count - 1
            For i = 0 To Me.DataGridView1.Columns.Count - 1
                If i = 0 Then
                    ' Cell 0 creates the item, and each later cell becomes a subitem of the last
                    ' item added. Double values go through JStrD, and Nothing becomes an empty
                    ' string.
                    nList.Items.Add(Me.DataGridView1.Rows(t).Cells(i).Value)
                ElseIf IsNothing(Me.DataGridView1.Rows(t).Cells(i).Value) Then
                    nList.Items(nList.Items.Count - 1).SubItems.Add("")
                ElseIf Me.DataGridView1.Rows(t).Cells(i).Value.GetType.Equals(GetType(Double)) Then
                    nList.Items(nList.Items.Count - 1).SubItems.Add(JStrD(Me.DataGridView1.Rows(t).Cells(i).Value))
                Else
                    nList.Items(nList.Items.Count - 1).SubItems.Add(Me.DataGridView1.Rows(t).Cells(i).Value)
                End If
            Next

            ' The "No" column holds the 1-based row number, so grid row 0 shows as 1.
            nList.Items(nList.Items.Count - 1).SubItems.Add(JStrL(t + 1))
        Next
    End Sub

    Sub GetHTMLFieldsValue(ByRef HTML As String, ByVal VisibleOnly As Boolean)
        Dim i As Integer, j As Integer

        For i = 0 To FieldCount - 1
            ' With VisibleOnly False, every field is written, visible or not.
            If (VisibleOnly And cstField(i).Visible) Or (Not VisibleOnly) Then
                AddText(HTML, j, 12, Me.cstField(i).Label1.Text & ": " & cstField(i).GetValue(0, "", Nothing), 0, False)
            End If
        Next
    End Sub

    Sub GetQueryFields(ByRef Fields As ColumnInfo(), ByRef FC As Int32)
        On Error Resume Next

    End Sub


    Sub GetTableFields(ByRef Fields As ColumnInfo(), ByRef FC As Int32)
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Performs a linear search over settings indexes 0 to Count-1 for the first field whose Order
    ''' setting equals Order and whose RightSide setting matches. The sentinel -1000000 means no
    ''' match, and callers compare against that value.
    ''' </summary>
    Function FindIndexFromOrder(ByVal Order As Int32, ByVal RightSide As Boolean, ByVal Count As Int32)
        Dim i As Int32

        On Error Resume Next

        For i = 0 To Count - 1
            If (Val(LoadFieldKey(i, 13869, "Order", -1)) = Order) And (LoadFieldKey(i, 25221, "RightSide", -1) = RightSide) Then
                FindIndexFromOrder = i
                Exit Function
            End If
        Next i
        FindIndexFromOrder = -1000000
    End Function

    ''' <summary>
    ''' Scans every field counted by glbField_Count on one side. For orders 2, 5 and 3, it returns
    ''' Min 2, Max 5 and CountSide 3. When that side has no fields, Min stays 1000000, Max stays
    ''' -1000000 and CountSide stays 0.
    ''' </summary>
    Sub FindMinMaxOrder(ByRef Min As Int32, ByRef Max As Int32, ByVal RightSide As Boolean, ByRef CountSide As Int32)
        Dim i As Int32, f As Int32, T As Int32

        On Error Resume Next

        CountSide = 0
        Min = 1000000
        Max = -1000000

        f = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))

        For i = 0 To f - 1
            If LoadFieldKey(i, 25221, "RightSide", -1) = RightSide Then
                T = Val(LoadFieldKey(i, 13869, "Order", -1))
                Max = Math.Max(T, Max)
                Min = Math.Min(T, Min)
                CountSide = CountSide + 1
            End If
        Next i
    End Sub

    Sub FindMinMaxGroupOrder(ByVal Index As Int32, ByRef Min As Int32, ByRef Max As Int32, ByVal RightSide As Boolean, ByVal Count As Int32)
        Dim i As Int32, f As Int32

        On Error Resume Next

        Min = 1000000
        Max = -1000000

        ' The starting values above are overwritten at once: Max is the Order of field Index, and
        ' Min equals Max unless an End Group is found.
        Max = Val(LoadFieldKey(Index, 13869, "Order", -1))
        Min = Max
        ' Walks down from the field's own order. For a field at Order 7 with an End Group at Order
        ' 4, Min becomes 4. If the field itself is an End Group, Min stays 7.
        For f = Max To 0 Step -1
            i = FindIndexFromOrder(f, RightSide, Count)

            If LoadFieldKey(i, 4725, "FieldType", -1) = "End Group" Then
                Min = Val(LoadFieldKey(i, 13869, "Order", -1))
                Exit For
            End If
        Next f
    End Sub

    ''' <summary>
    ''' Searches upward from Order to MaxOrder and returns the first field on the given side. Order
    ''' is left one past that field, so repeated calls step through the fields: with fields at
    ''' orders 4 and 6 and Order 3, the calls return 4 and then 6, leaving Order at 7. When nothing
    ''' is found, Index and Order stay unchanged and the result is False.
    ''' </summary>
    Function FindNextSideA(ByVal IsRight As Boolean, ByRef Index As Int32, ByRef Order As Int32, ByVal MaxOrder As Int32, ByVal Count As Int32)
        Dim t As Int32, i As Int32, f As Boolean, idx As Int32

        On Error Resume Next

        f = False
        t = -1000000
        For i = Order To MaxOrder
            idx = FindIndexFromOrder(i, IsRight, Count)
            If idx <> -1000000 Then
                If t <> idx Then
                    t = idx
                    Index = idx
                    Order = i + 1
                    f = True
                    Exit For
                End If
            End If
        Next i

        FindNextSideA = f
    End Function

    ''' <summary>
    ''' Searches downward from Order to 0. A field qualifies when it is visible (IsVisible True) or
    ''' not marked deleted (IsVisible False), its back colour is not DimGray, its side matches and
    ''' its Type is not contained in NotType. On a match the outputs are filled, Index is set
    ''' one-based (callers use T-1), and Order becomes i-1 so the next call continues below.
    ''' </summary>
    Function FindNextSide(ByVal IsRight As Boolean, ByRef Index As Int32, ByRef Order As Int32, ByRef Name As String, ByRef Value As String, ByRef Type As String, ByVal IsVisible As Boolean, ByRef Format As String, Optional ByVal NotType As String = "") As Object
        Dim t As Int32, i As Int32, n As Int32, f As Boolean, idx As Int32

        On Error Resume Next

        f = False
        n = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))
        t = -1000000
        For i = Order To 0 Step -1
            idx = FindIndexFromOrder(i, IsRight, n)
            If idx <> -1000000 Then
                If ((t <> idx) And ((cstField(idx).Visible And IsVisible) Or ((Not IsVisible) And (Val(LoadFieldKey(idx, 29405, "FieldDelete", -1)) = 0)))) And (cstField(idx).BackColor <> Drawing.Color.DimGray) Then
                    If cstField(idx).RightSide = IsRight Then
                        t = idx

                        Type = cstField(idx).Type
                        Format = cstField(idx).FieldFormat

                        ' A field rejected by NotType still sets Type and Format, and the loop
                        ' moves on to lower orders.
                        If Len(NotType) = 0 Or InStr(NotType, Type) = 0 Then
                            Name = cstField(idx).Label1.Text
                            Value = cstField(idx).GetValue(0, "", Nothing)
                            If i < 0 Then
                                FindNextSide = False
                                Exit Function
                            End If
                            Index = idx + 1
                            Order = i - 1
                            f = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next i

        FindNextSide = f
    End Function

    ''' <summary>
    ''' Opens a full-width table and its row. GetHTMLPageEnd closes both, and
    ''' GetHTMLFieldsSequenced2 pairs the two through tableEnd.
    ''' </summary>
    Function GetHTMLPageStart()
        On Error Resume Next
        Dim HTML As String
        HTML = ""
        HTML = HTML & "<table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""2"" valign=""top"">"
        HTML = HTML & "<tr>"
        GetHTMLPageStart = HTML
    End Function

    Function GetHTMLPageEnd()
        On Error Resume Next

        Dim HTML As String
        HTML = ""
        HTML = HTML & "</tr>"
        HTML = HTML & "</table>"
        GetHTMLPageEnd = HTML
    End Function

    ''' <summary>
    ''' Renders the fields as HTML from the highest Order downward, first on the left side and then
    ''' on the right. Fields that are not marked deleted are included, whether or not they are
    ''' visible. The output uses two 50% cells per page table. Open Start Group tables are counted
    ''' in cGroup, and they are closed and reopened whenever a cell ends, so group borders continue
    ''' across cells.
    ''' </summary>
    Function GetHTMLFieldsSequenced2(ByVal RightSide As Boolean, ByVal IncludeValue As Boolean)
        On Error Resume Next

        Dim T As Int32, t2 As Boolean, f4 As String = "", f5 As String = "", t6 As String = "", t3 As Boolean
        Dim HTML As String, f7 As String = "", cGroup As Int32, b3 As Boolean, f8 As Boolean
        Dim f, u, c, t14 As Int32, t15 As Int32, CheckedValue As String = "", t16 As Int32
        Dim cellPadding As String = "<td width=""50%"" valign=""top"">"

        HTML = ""

        ' u, the highest order on the side, is where the downward walk starts. c is reused
        ' afterwards as a loop counter.
        FindMinMaxOrder(f, u, RightSide, c)
        t14 = u
        t15 = 0
        t16 = 0
        b3 = True
        f8 = False
        Dim tableEnd As Boolean = False

        Do
            t3 = False
            If FindNextSide(RightSide, T, t14, f4, f5, t6, False, f7, "") = True Then
                ' b3 means no page table is open. The first field after one closes opens a new
                ' table and reopens the wrappers for groups still active.
                If b3 Then
                    HTML = HTML & GetHTMLPageStart()
                    HTML = HTML & cellPadding
                    For c = 1 To cGroup
                        HTML = HTML & "<table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""5"" valign=""top"">"
                        HTML = HTML & "<tr valign=""top""><td style=""border: 1px solid #000;""  class=""StartGroupFont""  valign=""top"">"
                    Next
                    tableEnd = True
                    b3 = False
                    f8 = True
                End If
                t3 = True
                ' In form type 1 outside edit mode, fields whose ClientFilter lacks
                ' "[ClientFilterID]" are not rendered, but their height is still added to the cell
                ' at the step below.
                If (FormType = 1 And gEditMode = 0) And InStr(cstField(T - 1).ClientFilter, "[" & JStrL(Me.ClientFilterID) & "]") = 0 Then
                    'ignore fields
                ElseIf t6 = "Start Group" Then
                    ' "1.00" renders a checked disabled box, "0.00" an unchecked disabled box, and
                    ' any other value an enabled unchecked box.
                    If f5 = "1.00" Then
                        CheckedValue = "disabled=""disabled"" checked=""true"""
                    ElseIf f5 = "0.00" Then
                        CheckedValue = "disabled=""disabled"""
                    Else
                        CheckedValue = ""
                    End If
                    ' t2 is set after any rendered field, so a line break separates a group from
                    ' earlier content but not from the very top.
                    If t2 Then HTML = HTML & "<br />"

                    HTML = HTML & "<table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""5"" valign=""top"">"
                    HTML = HTML & "<tr valign=""top""><td style=""border: 1px solid #000;"" bgcolor=""#7fd9ff"" class=""StartGroupFont""  valign=""top"">"

                    HTML = HTML & "<label>"
                    HTML = HTML & "<input class=""bigcheck"" type=""checkbox"" name=""CheckboxGroup1"" value=""checkbox"" id=""CheckboxGroup1_0"" " & CheckedValue & "/>"

                    HTML = HTML & f4
                    HTML = HTML & "</label>"

                    'end of the checkbox

                    HTML = HTML & "</td></tr>"
                    HTML = HTML & "<tr><td style=""border: 1px solid #000;""  valign=""top"">"
                    t2 = True
                    ' Each Start Group nests one table deeper. An End Group closes every open
                    ' level at once, not just the innermost.
                    cGroup = cGroup + 1
                ElseIf t6 = "Check Box" Then
                    HTML = HTML & AddCheckBox(f4, f5)
                ElseIf t6 = "Drop Down Menu" Then
                    ' Only DropDownList-style combos become a select. Editable combos render as a
                    ' text box holding the current value.
                    If cstField(T - 1).cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList Then
                        HTML = HTML & AddDropDown(f4, cstField(T - 1).cmbEdit, f5)
                    Else
                        HTML = HTML & AddTextBox(f4, f5)
                    End If
                    t2 = True
                ElseIf t6 = "Text Box" And cstField(T - 1).Multiline Then
                    HTML = HTML & AddMultiLineTextBox(f4, f5)
                    t2 = True
                ElseIf t6 = "Text Box" Or t6 = "Date" Then
                    HTML = HTML & AddTextBox(f4, f5)
                    t2 = True
                ElseIf t6 = "Label" Then
                    f4 = Replace(f4, vbNewLine, "<br />")
                    HTML = HTML & AddLabel(f4)
                    t2 = True
                ElseIf t6 = "End Group" Then
                    For c = 1 To cGroup
                        HTML = HTML & "</td></tr>"
                        HTML = HTML & "</table>"
                    Next
                    cGroup = 0
                    t2 = True
                End If
                ' Heights add up until they pass 350, so a cell can overrun by its last field's
                ' height. For example, heights of 200 and 180 give 380, which closes the cell
                ' after the second field.
                t15 = t15 + cstField(T - 1).Height
                If t15 > 350 Then
                    For c = 1 To cGroup
                        HTML = HTML & "</td></tr>"
                        HTML = HTML & "</table>"
                    Next
                    HTML = HTML & "</td>"
                    t15 = 0
                    t16 = t16 + 1
                    ' The second closed cell ends the page table, and b3 makes the next field
                    ' start a new one. After the first closed cell, the second 50% cell opens
                    ' instead.
                    If t16 = 2 Then
                        If tableEnd = True Then
                            HTML = HTML & GetHTMLPageEnd()
                        End If
                        t16 = 0
                        b3 = True
                    Else
                        HTML = HTML & cellPadding
                        For c = 1 To cGroup
                            HTML = HTML & "<table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""5"" valign=""top"">"
                            HTML = HTML & "<tr valign=""top""><td style=""border: 1px solid #000;""  class=""StartGroupFont""  valign=""top"">"
                        Next
                        f8 = True
                    End If
                End If
            End If
            ' When the left side runs out, the walk switches once to the right side, starting from
            ' its highest order. RightSide is now True, so the loop ends when the right side
            ' yields nothing.
            If RightSide = False And t3 = False Then
                t3 = True
                RightSide = True
                FindMinMaxOrder(f, u, RightSide, c)
                t14 = u
            End If
        Loop While t3
        ' With b3 set, the last cell and its groups were already closed, so the counters are
        ' cleared to avoid writing closing tags twice.
        If b3 Then
            cGroup = 0
            f8 = False
            tableEnd = False
        End If
        For c = 1 To cGroup
            HTML = HTML & "</td></tr>"
            HTML = HTML & "</table>"
        Next

        'Close the cell
        If f8 Then
            HTML = HTML & "</td>"
        End If


        If tableEnd = True Then
            HTML = HTML & GetHTMLPageEnd()
        End If


        GetHTMLFieldsSequenced2 = HTML
    End Function

    ''' <summary>
    ''' AddRow, CloseRow, CloseTable, AddCol and CloseCol share the TableIncrement, RowIncrement and
    ''' ColIncrement counters. A table opens only on the first AddRow after CloseTable. Every call
    ''' opens a new row, but CloseRow writes a single &lt;/tr&gt;, so each row should be closed
    ''' before the next one is added.
    ''' </summary>
    Function AddRow()
        On Error Resume Next

        Dim HTML As String

        HTML = ""
        If TableIncrement = 0 Then
            HTML = HTML & "<table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0"" valign=""top"">"
            TableIncrement += 1
        End If

        RowIncrement += 1
        HTML = HTML & "<tr>"

        AddRow = HTML
    End Function

    Function CloseRow()
        On Error Resume Next

        If RowIncrement > 0 Then
            RowIncrement = 0
            CloseRow = "</tr>"
        Else
            CloseRow = ""
        End If
    End Function

    ''' <summary>
    ''' Closes any pending row before the table and resets the counter, so the next AddRow opens a
    ''' fresh table.
    ''' </summary>
    Function CloseTable()
        On Error Resume Next

        Dim HTML As String
        HTML = ""
        HTML = HTML & CloseRow()
        If TableIncrement > 0 Then
            TableIncrement = 0
            HTML = HTML & "</table>"
        End If

        CloseTable = HTML
    End Function

    ''' <summary>
    ''' Closes any open cell first, so cells never nest. For example, AddCol(50) twice gives "&lt;td
    ''' width="50%" ...&gt;" and then "&lt;/td&gt;&lt;td width="50%" ...&gt;".
    ''' </summary>
    Function AddCol(ByVal Percent As Int32)
        On Error Resume Next

        Dim HTML As String

        HTML = ""
        If ColIncrement > 0 Then
            HTML = HTML & CloseCol()
        End If

        HTML = HTML & "<td width=""" & JStrL(Percent) & "%"" valign=""top"">"
        AddCol = HTML

        ColIncrement += 1
    End Function

    Function CloseCol()
        On Error Resume Next

        ' Writes at most one </td> and resets the counter, so a second call returns an empty
        ' string.
        If ColIncrement > 0 Then
            ColIncrement = 0
            CloseCol = "</td>"
        Else
            CloseCol = ""
        End If
    End Function
End Class
