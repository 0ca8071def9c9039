Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Imports ZedGraph
Imports PrinoZa.mdlGeneral
Imports PrinoZa.mdlDatabase

Partial Module mdlGlobal
    Public gPreLoadedForms As Boolean

    Private gLogString As String
    Public gSendLog As Boolean
    Public gDropDownColors As New List(Of String)
    Public gUsingCalenderList As Boolean

    ''' <summary>
    ''' Adds up the quantities and money amounts booked against one resource. It first reads
    ''' tadjustments, then runs one query for each type-2 form that names flow columns. The four
    ''' ByRef totals are set to zero first so that each query can add to them.
    ''' </summary>
    Public Sub GetBalanceResource(ResourceName As String, ByRef inQty As Double, ByRef outQty As Double, _
                                    ByRef Debit As Double, ByRef Credit As Double, Optional ByVal IDCode As String = "", _
                                   Optional ByVal DateSQL As String = "", Optional ByRef LimitToAvailability As Boolean = False, Optional SQLCondition As String = "")

        On Error Resume Next
        Dim i As Long
        Dim nAtoE As New List(Of AtoE)
        inQty = 0
        outQty = 0
        Debit = 0
        Credit = 0
        SelQuery("SELECT * FROM tresources WHERE resourcename='" + InputEncrypt(ResourceName, 1, False) + "'", 0, 0, True)
        ' LimitToAvailability is only assigned when tresources has a row for the resource;
        ' otherwise it keeps whatever value the caller passed in.
        If slsGetRow(0) Then
            If InputGet("flimit", 0, False, 0) = "1" Then
                LimitToAvailability = True
            Else
                LimitToAvailability = False
            End If
        End If
        InputCloseSelect(0)
        Dim nDateSQL As String
        nDateSQL = DateSQL
        ' When IDCode is empty, which is the only case where nDateSQL is used, the search text is
        ' just ".", so every period in DateSQL is removed.
        nDateSQL = Replace(nDateSQL, IDCode & ".", "")

        If Len(IDCode) = 0 Then
            ' The date text is added right after the closing quote, so it must be empty or begin
            ' with a joiner such as " AND ". In SQLite, TOTAL gives 0.0 rather than NULL when no
            ' rows match.
            SelQuery("SELECT Total(qtyin) as A1,Total(qtyout) as A2,Total(debit) as A3,Total(credit) as A4 FROM tadjustments WHERE resource ='" + InputEncrypt(ResourceName, 1, False) + "'" + nDateSQL, 0, 0, True)
            If slsGetRow(0) Then
                inQty = inQty + Val(InputGet("A1", 0, False, 0))
                outQty = outQty + Val(InputGet("A2", 0, False, 0))
                Debit = Debit + Val(InputGet("A3", 0, False, 0))
                Credit = Credit + Val(InputGet("A4", 0, False, 0))
            End If
            InputCloseSelect(0)
        End If


        If Len(IDCode) = 0 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'", 0, 0, True)
        Else
            ' A non-empty IDCode limits the scan to that one form.
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' AND idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True)
        End If
        i = 0
        Dim SQLL As String
        SQLL = ""
        ' Each form row becomes one AtoE entry. A holds a select list of only the configured
        ' columns, and A1 to A4 record which aliases it contains. For example, inqty "qty" and
        ' debit "amt" give " TOTAL(qty) as A1, TOTAL(amt) as A3" with A1 and A3 True.
        While slsGetRow(0)
            SQLL = ""
            Dim val As String
            Dim TheFlow As New AtoE
            val = InputGet("inqty", 0, False, 0)
            If Len(val) > 0 Then
                SQLL = SQLL & " TOTAL(" & val & ") as A1"
                TheFlow.A1 = True
            Else
                TheFlow.A1 = False
            End If
            val = InputGet("outqty", 0, False, 0)
            If Len(val) > 0 Then
                If Len(SQLL) > 0 Then SQLL = SQLL & ","
                SQLL = SQLL & " TOTAL(" & val & ") as A2"
                TheFlow.A2 = True
            Else
                TheFlow.A2 = False
            End If
            val = InputGet("debit", 0, False, 0)
            If Len(val) > 0 Then
                If Len(SQLL) > 0 Then SQLL = SQLL & ","
                SQLL = SQLL & " TOTAL(" & val & ") as A3"
                TheFlow.A3 = True
            Else
                TheFlow.A3 = False
            End If
            val = InputGet("credit", 0, False, 0)
            If Len(val) > 0 Then
                If Len(SQLL) > 0 Then SQLL = SQLL & ","
                SQLL = SQLL & " TOTAL(" & val & ") as A4"
                TheFlow.A4 = True
            Else
                TheFlow.A4 = False
            End If
            ' B is the column that holds the resource name, and C is the table named by the form's
            ' idcode.
            TheFlow.A = SQLL
            TheFlow.B = InputGet("resource", 0, False, 0)
            TheFlow.C = InputGet("idcode", 2, False, 0)
            nAtoE.Add(TheFlow)
            i = i + 1
        End While
        ' The select on slot 0 is closed before the second pass, because each per-form query
        ' reuses slot 0. i counts the collected rows, so j stays within nAtoE.
        InputCloseSelect(0)
        Dim j As Long
        For j = 0 To i - 1
            ' Forms with no resource column, or with none of the four flow columns, are skipped.
            If Len(nAtoE(j).B) > 0 And Len(nAtoE(j).A) > 0 Then
                If Len(IDCode) > 0 Then
                    ' With an IDCode, the form table is joined to tclientdetails through
                    ' client_id. DateSQL is used unchanged here, so it can keep its table prefix,
                    ' and SQLCondition comes last.
                    SelQuery("SELECT " + nAtoE(j).A + " FROM " + nAtoE(j).C + ",tclientdetails  WHERE " + nAtoE(j).C + ".client_id=tclientdetails.id AND " + nAtoE(j).B + "='" + InputEncrypt(ResourceName, 1, False) + "'" + DateSQL + SQLCondition, 0, 0, True)
                Else
                    SelQuery("SELECT " + nAtoE(j).A + " FROM " + nAtoE(j).C + "  WHERE " + nAtoE(j).B + "='" + InputEncrypt(ResourceName, 1, False) + "'" + DateSQL + SQLCondition, 0, 0, True)
                End If

                If slsGetRow(0) Then
                    ' Only aliases that were put into the select list are read, so a missing
                    ' column never adds anything.
                    If nAtoE(j).A1 = True Then inQty = inQty + Val(InputGet("A1", 0, False, 0))
                    If nAtoE(j).A2 = True Then outQty = outQty + Val(InputGet("A2", 0, False, 0))
                    If nAtoE(j).A3 = True Then Debit = Debit + Val(InputGet("A3", 0, False, 0))
                    If nAtoE(j).A4 = True Then Credit = Credit + Val(InputGet("A4", 0, False, 0))
                End If
                InputCloseSelect(0)
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Returns the text from Position up to the next vbNewLine and moves Position past that line
    ''' break. For example, with "a=1" CRLF "b=2" CRLF, the first call returns "a=1" and sets
    ''' Position 6. The second returns "b=2", and the third returns "".
    ''' </summary>
    Public Function ReadDataLine(Data As String, ByRef Position As Long)
        On Error Resume Next
        Dim TrimData As String
        TrimData = Mid$(Data, Position)
        Dim j As Long
        j = InStr(TrimData, vbNewLine)
        ' The new start is Position plus j+1: the line is j-1 characters long, followed by the
        ' two-character break. This happens even when no break is found.
        Position = Position + (1 + j)
        ' A last line with no break after it is returned as "", just like an empty line, so
        ' callers such as FormList.LoadData stop at it.
        If j > 0 Then
            ReadDataLine = Mid$(TrimData, 1, j - 1)
        Else
            ReadDataLine = ""
        End If
    End Function

    Public Function SaveFormToFile(ByVal Type As Integer, Name As String, cf As CustomForm)
        '  ----------------------------------------------------
        '   Purpose: Save the Form To A file
        '
        '    Inputs: Type, Form type
        '            Name, new form name
        '            cf, form control
        '   Returns: True
        '  ----------------------------------------------------
        On Error Resume Next
        Dim IDCode As String
        Dim Version As Double
        Dim oVersion As Double
        IDCode = ""
        Version = Val(cf.LoadFieldKey(-1, 23623, "glbVersion", -1))
        oVersion = 1
        ' Type 3 is the only type given an IDCode here: "tresources", the table that
        ' InitDefaultTable builds.
        If Type = 3 Then
            IDCode = "tresources"
        End If

        ' Type-3 forms get fixed header values, including the form name "Resources", before the
        ' common glbType and glbOVersion keys are written.
        If Type = 3 Then
            cf.UpdateFieldKey(-1, "glbFTClient", "0", False)
            cf.UpdateFieldKey(-1, "glbFTGeneric", "0", False)
            cf.UpdateFieldKey(-1, "glbFTGroup", "-1", False)
            cf.UpdateFieldKey(-1, "glbFormName", "Resources", False)
        End If
        cf.UpdateFieldKey(-1, "glbType", Trim(Str(Type)), True)
        cf.UpdateFieldKey(-1, "glbOVersion", Trim(Str(oVersion)), False)
        If Len(IDCode) > 0 And IDCode <> "0" Then
            cf.UpdateFieldKey(-1, "glbIDCode", IDCode, True)
        End If

        Dim F As StreamWriter
        ' File.CreateText replaces any existing file with this name in gCodeDir.
        F = IO.File.CreateText(gCodeDir & Name & ".txt")
        F.Write(cf.GetFormData())
        F.Close()
        SaveFormToFile = True
    End Function
    ''' <summary>
    ''' Removes every "{\pict" or "{\object" group, including its nested groups, from RTF text. It
    ''' does this by counting braces up to the close brace that matches the group's own opening
    ''' brace.
    ''' </summary>
    Public Function removeRtfObjects(ByVal rtf As String) As String
        On Error Resume Next
        Dim reg = ("\{\\pict|\{\\object")
        Dim m As Match = Regex.Match(rtf, reg)
        While m.Success
            Dim openCount As Integer = 1
            ' The scan starts two characters past the match because the group's opening brace is
            ' already counted in openCount. For example, "a{\pict{x}}b" reaches zero at the final
            ' "}" and becomes "ab".
            For i As Integer = m.Index + 2 To rtf.Length
                If (rtf(i) = "{"c) Then
                    openCount += 1
                ElseIf (rtf(i) = "}"c) Then
                    openCount -= 1
                End If
                If (openCount = 0) Then
                    rtf = rtf.Remove(m.Index, i - m.Index + 1)
                    Exit For
                End If
            Next
            ' The search restarts from the beginning each time, because the removal has shifted
            ' every later position.
            m = Regex.Match(rtf, reg)
        End While
        removeRtfObjects = rtf
    End Function

    ''' <summary>
    ''' Each entry is followed by "; " so that the whole log can be sent as one string.
    ''' </summary>
    Public Sub LogToMemory(ByVal nLine As String)
        gLogString = gLogString + nLine + "; "
    End Sub
    ''' <summary>
    ''' Sends the log only when gSendLog is set and something has been logged. Nothing here clears
    ''' gLogString, so each call sends everything logged so far.
    ''' </summary>
    Public Sub SendLog()
        If gSendLog = True And Len(gLogString) > 0 Then
            Dim GC_Contents As String
            GC_Contents = GetServerResponse(gMainSite + "gcd_sendlog.php?rc=" + ("&idrs=" + NoSpace(ToHex(gRSID))) + ("&log=" + NoSpace(ToHex(gLogString))))
        End If
    End Sub
    ''' <summary>
    ''' Loads a form definition into a temporary CustomForm and makes the tresources table match it.
    ''' Each field 0 to glbField_Count-1 becomes a column unless its FieldDelete flag says
    ''' otherwise.
    ''' </summary>
    Public Sub InitDefaultTable(Data As String)
        On Error Resume Next
        Dim c As CustomForm
        c = New CustomForm
        Dim DataLen As Long
        DataLen = Len(Data)
        c.nReadFromCacheList = False ' make sure that this run of the form is not treated as CACHE file data
        c.LoadData(Data)
        If Val(c.LoadFieldKey(-1, 21230, "glbField_Count", -1)) = 0 Then
            Dim TestCrc As New Crc16Ccitt(InitialCrcValue.Zeros)
        End If
        Dim nIDCode As String
        Dim DataCount As Long
        Dim SQL As String
        nIDCode = c.LoadFieldKey(-1, 1299, "glbIDCode", -1)

        ' The table name read just above is replaced, so the table is always tresources.
        nIDCode = "tresources"
        ' On a new table, the fixed columns come first, followed by one column for each field
        ' whose FieldDelete is 0.
        If Not CheckTableExsists(nIDCode, 0) Then
            'Get form data
            SQL = "Create Table If Not Exists " & nIDCode & " (id INTEGER PRIMARY KEY,date NUMERIC,mod_date NUMERIC,emp_id INTEGER,group_id INTEGER,client_id INTEGER,outlet_id INTEGER,bool_op,bool_op_b,case_id,session_id,dss_service"
            DataCount = Val(c.LoadFieldKey(-1, 21230, "glbField_Count", -1))
            Dim i As Long
            For i = 0 To DataCount - 1
                If Val(c.LoadFieldKey(i, 29405, "FieldDelete", -1)) = 0 Then
                    SQL += "," + c.LoadFieldKey(i, 65172, "FieldName", -1)
                End If
            Next i
            SQL = SQL & ")"
            ' Any select left open on slot 0 is closed before the CREATE runs.
            InputCloseSelect(0)
            ExeQuery(SQL, 0)
        Else
            DataCount = Val(c.LoadFieldKey(-1, 21230, "glbField_Count", -1))
            Dim FieldCheck As Integer
            Dim i As Long
            Dim nFieldName As String
            ' On an existing table, FieldDelete 0 adds a missing column and FieldDelete 2 drops a
            ' column that is present. Any other value leaves the column unchanged.
            For i = 0 To DataCount - 1
                FieldCheck = Val(c.LoadFieldKey(i, 29405, "FieldDelete", -1))
                If FieldCheck = 0 Then
                    nFieldName = c.LoadFieldKey(i, 65172, "FieldName", -1)
                    If ColumnNameExists(nIDCode, nFieldName) = False Then
                        ExeQuery("ALTER TABLE " & nIDCode & " ADD " & nFieldName, 0)
                    End If
                ElseIf FieldCheck = 2 Then
                    nFieldName = c.LoadFieldKey(i, 65172, "FieldName", -1)
                    If ColumnNameExists(nIDCode, nFieldName) = True Then
                        ExeQuery("ALTER TABLE " & nIDCode & " DROP " & nFieldName, 0)
                    End If
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Completes the typed text with the first list item that starts with it and selects the added
    ''' part, so the next keystroke overwrites the completion.
    ''' </summary>
    Public Sub AutoCompleteCombo_KeyUp(cbo As ComboBox, e As KeyEventArgs)
        On Error Resume Next
        Select Case e.KeyCode
            ' Deleting and navigation keys skip completion; otherwise the text would be filled
            ' back in straight after Backspace or Delete.
            Case Keys.Back, Keys.Delete, Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down
            Case Else
                Dim sTemp As String = cbo.Text
                Dim i As Integer = cbo.FindString(sTemp)
                If i >= 0 Then
                    Dim o As Object = cbo.Items(i)
                    Dim sValue As String = cbo.GetItemText(o)
                    ' The typed part is kept as typed. For example, typing "ap" with an item
                    ' "Apple" gives "apple" with "ple" selected.
                    Dim sCompletion As String = sValue.Substring(sTemp.Length)
                    cbo.Text = sTemp + sCompletion
                    ' When nothing was added, the caret is left where it is, except for Enter.
                    If cbo.Text.Length = sTemp.Length And e.KeyCode <> Keys.Enter Then Return
                    cbo.SelectionStart = sTemp.Length
                    cbo.SelectionLength = sCompletion.Length
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Runs only when the combo has no built-in autocomplete source.
    ''' </summary>
    Public Sub AutoCompleteCombo_Leave(cbo As ComboBox)
        On Error Resume Next
        If cbo.AutoCompleteSource = AutoCompleteSource.None Then
            ' With no selection, the exact match is selected; FindStringExact gives -1 when there
            ' is none, which clears the selection. A completion that is still selected is cut off,
            ' so only the typed text remains.
            If cbo.SelectedText = "" Then
                Dim ind As Integer
                ind = cbo.FindStringExact(cbo.Text)
                cbo.SelectedIndex = ind
            ElseIf cbo.SelectionStart > 0 Then
                cbo.Text = Mid$(cbo.Text, 1, cbo.SelectionStart)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares in upper case, so "apple" and "APPLE" count as the same item. An empty list returns
    ''' True.
    ''' </summary>
    Public Function IsUniqueComboItem(ByRef sender As ComboBox, ByVal v As String)
        v = UCase$(v)
        Dim i As Integer
        For i = 0 To sender.Items.Count - 1
            If UCase(sender.Items(i)) = v Then
                IsUniqueComboItem = False
                Exit Function
            End If
        Next i
        IsUniqueComboItem = True
    End Function

    Public Function IsUniqueComboItemD(ByRef sender As DataGridViewComboBoxColumn, ByVal v As String)
        v = UCase$(v)
        Dim i As Integer
        For i = 0 To sender.Items.Count - 1
            If UCase(sender.Items(i)) = v Then
                IsUniqueComboItemD = False
                Exit Function
            End If
        Next i
        IsUniqueComboItemD = True
    End Function
    ''' <summary>
    ''' Fills a combo for one table and field. A tdlist list whose list_id is mapped from the table
    ''' name is used if it has items. Otherwise the combo gets up to 50 distinct field values, most
    ''' frequent first. An nField of "0" leaves the combo unchanged.
    ''' </summary>
    Public Sub AutoFill(ByRef sender As ComboBox, ByVal nTable As String, ByVal nField As String, Optional ByVal Encrypt As Integer = 1)
        On Error Resume Next
        Dim nColor As String
        Dim nColor2 As String
        nColor = ""
        nColor2 = ""
        If nField <> "0" Then
            Dim nTableId As Integer
            nTableId = -1
            ' Any other table gets list_id -1.
            If nTable = "tgservice" Then
                nTableId = 1
            ElseIf nTable = "tcalitem" Then
                nTableId = 2
                nColor = "color"
                nColor2 = ","
            ElseIf nTable = "tlink_client" Then
                nTableId = 3
            ElseIf nTable = "tcasenote" Then
                nTableId = 4
            End If
            Dim i As Integer
            i = 0
            ' For tcalitem, gDropDownColors is cleared and then filled in step with the items, so
            ' color k belongs to item k.
            If nTableId = 2 Then
                gDropDownColors.Clear()
            End If
            sender.Items.Clear()
            SelQuery("SELECT * FROM tdlist WHERE list_id='" + JStrL(nTableId) + "'", 0, 0, True)
            While slsGetRow(0)
                sender.Items.Add(InputGet("list_item", 1, False, 0))
                If nTableId = 2 Then
                    gUsingCalenderList = True
                    gDropDownColors.Add(InputGet("color", 1, False, 0))
                End If
            End While
            ' A non-empty tdlist list is final, and the frequency query below is not run.
            If sender.Items.Count > 0 Then
                InputCloseSelect(0)
                Exit Sub
            End If
            Dim nSQL As String
            Dim nTItem As String
            Dim nCTItem As String
            nCTItem = ""
            Dim nExcMenu As String
            nExcMenu = ""
            ' excmenu from trwd lists values to hide, each in square brackets.
            If InputSelectID("trwd", 1, 0, 0) Then
                nExcMenu = InputGet("excmenu", 2, False, 0)
            End If
            InputCloseSelect(0)
            ' nColor2 and nColor add ",color" only for tcalitem. For example, field "title" gives
            ' "SELECT  COUNT( title) as cnt, title,color FROM tcalitem GROUP BY title ORDER BY cnt
            ' DESC".
            nSQL = "SELECT  COUNT( " & nField & ") as cnt, " & nField & nColor2 & nColor & " FROM " & nTable & " GROUP BY " & nField & " ORDER BY cnt DESC"
            SelQuery(nSQL, 0, 0, True)
            ' i counts rows read, not items added, so skipped duplicates and hidden values still
            ' use up the 50.
            While slsGetRow(0) And i < 50
                nTItem = InputGet(nField, Encrypt, False, 0) ' single field name
                If nTableId = 2 Then
                    nCTItem = InputGet(nColor, 1, False, 0)
                End If
                If Len(nTItem) > 0 And IsUniqueComboItem(sender, nTItem) = True Then
                    ' An item is hidden when its bracketed text appears in excmenu. For example,
                    ' "[Lunch][Break]" hides "Lunch".
                    If InStr(nExcMenu, "[" & nTItem & "]") = 0 Then
                        sender.Items.Add(nTItem)
                        If nTableId = 2 Then
                            gDropDownColors.Add(nCTItem)
                        End If
                    End If
                End If
                i = i + 1
            End While
            InputCloseSelect(0) 'close any selects
        End If
    End Sub
    ''' <summary>
    ''' Works like AutoFill's frequency query, but fills a grid column using query slot 6, with no
    ''' tdlist list and no exclusion list.
    ''' </summary>
    Public Sub AutoFillD(ByRef sender As DataGridViewComboBoxColumn, ByVal nTable As String, ByVal nField As String, ByVal Encrypt As Integer, Optional ByVal nNoNumber As Boolean = False)
        On Error Resume Next
        If nField <> "0" Then
            sender.Items.Clear()
            Dim i As Integer
            i = 0
            Dim nSQL As String
            Dim nTItem As String
            nSQL = "SELECT  COUNT( " & nField & ") as cnt, " & nField & " FROM " & nTable & " GROUP BY " & nField & " ORDER BY cnt DESC"
            SelQuery(nSQL, 6, 0, True)
            While slsGetRow(6) And i < 50
                nTItem = InputGet(nField, Encrypt, False, 6) ' single field name
                ' With nNoNumber set, values whose Val is 1 or more are skipped. Continue While
                ' also skips the i increment, so those rows do not count toward the 50.
                If nNoNumber = True And Val(nTItem) >= 1 Then Continue While
                If Len(nTItem) > 0 And IsUniqueComboItemD(sender, nTItem) = True Then
                    sender.Items.Add(nTItem)
                End If
                i = i + 1
            End While
            InputCloseSelect(6) 'close any selects
        End If
    End Sub

    ''' <summary>
    ''' Returns False and leaves cf unchanged when the resource is empty. Otherwise it resets cf,
    ''' loads the text and copies the glb header values into the form's properties.
    ''' </summary>
    Public Function LoadFromResource(ByVal Type As Integer, Name As String, cf As CustomForm)
        ' ----------------------------------------------------
        '  Purpose: Load the template data from a resource
        '
        '   Inputs: Name, resource name
        '           cf, form control
        '   Returns: True if loaded
        ' ----------------------------------------------------
        On Error Resume Next
        ' ----------------------------------------------------
        Dim Data As String
        Data = LoadResource(Name)
        If Len(Data) = 0 Then 'Check
            LoadFromResource = False
            Exit Function
        End If
        cf.nReadFromCacheList = False
        cf.InitTempForm() ' initialize the form
        cf.LoadData(Data)
        cf.FormName = cf.LoadFieldKey(-1, 52547, "glbFormName", -1)
        cf.FormType = Val(cf.LoadFieldKey(-1, 28403, "glbType", -1))
        cf.IDCode = cf.LoadFieldKey(-1, 1299, "glbIDCode", -1)
        cf.glbActivityVisible = cf.LoadFieldKey(-1, 64604, "glbActivityVisible", -1)
        cf.glbActivityID = cf.LoadFieldKey(-1, 45421, "glbActivityID", -1)
        cf.glbServiceVisible = cf.LoadFieldKey(-1, 62510, "glbServiceVisible", -1)
        cf.glbServiceID = cf.LoadFieldKey(-1, 18411, "glbServiceID", -1)
        LoadFromResource = True
    End Function

    ''' <summary>
    ''' Only the first cached entry with this IDCode is removed. Every tform row with that IDCode is
    ''' then appended, so the reloaded form moves to the end of gListForm.
    ''' </summary>
    Public Sub ReloadForm(IDCode As String)
        Dim i As Integer
        For i = 0 To gListForm.Count - 1
            If gListForm(i).IDCode = IDCode Then
                gListForm.RemoveAt(i)
                Exit For
            End If
        Next i
        Dim giF As DatabaseForm ' local instance of the global class
        SelQuery("SELECT * FROM tform WHERE idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True)
        While slsGetRow(0)
            giF = New DatabaseForm()
            giF.Data = InputGet("data", 2, True, 0)
            giF.IDCode = InputGet("idcode", 2, False, 0)
            giF.FormType = Val(InputGet("type", 2, False, 0))
            giF.FormName = InputGet("formname", 2, False, 0)
            giF.WritePermission = InputGet("write", 2, False, 0)
            giF.ReadPermission = InputGet("read", 2, False, 0)
            giF.ClientFields = InputGet("cfields", 2, False, 0)
            giF.fList = New FormList()
            giF.fList.LoadData(giF.Data) ' initializes the column fields
            gListForm.Add(giF)
        End While
        InputCloseSelect(0) 'close the select statement
    End Sub

    Public Sub PreloadForms()
        On Error Resume Next
        ' When tform does not exist, gListForm and gPreLoadedForms stay as they were.
        If CheckTableExsists("tform", 0) Then
            gSearchComboInit = True
            ' The cache is rebuilt from scratch with one DatabaseForm per tform row, and each gets
            ' its own FormList.
            gListForm.Clear() ' remove all current records
            Dim giF As DatabaseForm ' local instance of the global class
            SelQuery("SELECT * FROM tform", 0, 0, True)
            While slsGetRow(0)
                giF = New DatabaseForm()
                giF.Data = InputGet("data", 2, True, 0)
                giF.IDCode = InputGet("idcode", 2, False, 0)
                giF.FormType = Val(InputGet("type", 2, False, 0))
                giF.FormName = InputGet("formname", 2, False, 0)
                giF.WritePermission = InputGet("write", 2, False, 0)
                giF.ReadPermission = InputGet("read", 2, False, 0)
                giF.ClientFields = InputGet("cfields", 2, False, 0)
                giF.fList = New FormList()
                giF.fList.LoadData(giF.Data) ' initializes the column fields
                gListForm.Add(giF)
            End While
            InputCloseSelect(0) 'close the select statement
            ' The flag is set only after every row has been read and the select closed.
            gPreLoadedForms = True
        End If
    End Sub
End Module
