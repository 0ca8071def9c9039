' Renders the form's fields as HTML fragments or as rows of a two-sided list, and builds compacted
' ColumnInfo arrays of field settings for other callers. Each renderer seeds a position for one
' form side with FindMinMaxOrder, then calls FindNextSide repeatedly and branches on the returned
' field type until no field is found. GetHTMLFieldsSequenced then repeats the walk for the right
' side. Group fields open nested tables, counted so that an End Group, or the end of the walk, can
' close them all. The field-list builders read each setting through LoadFieldKey, pack the
' matching fields at the front of the array and return how many in FC.
Imports PrinoZa.mdlGlobal
Imports PrinoZa.mdlAutoReport
Imports System.Data.OleDb
Imports PrinoZa.mdlDatabase
Imports System.Text.RegularExpressions
Imports PrinoZa.mdlEmail
Imports PrinoZa.mdlFSPM
Imports PrinoZa.mdlVerbalMessage
Imports Ionic.Zip
Imports PrinoZa.mdlFunctions
Imports PrinoZa.mdlEncounterNotes
Imports PrinoZa.mdlSQLLite

Partial Public Class CustomForm
    Inherits UserControl

    ''' <summary>
    ''' Lays out the visible fields as a full HTML page, with two 48-wide columns per row and each
    ''' group drawn as a bordered table. When RightSide is False it walks the left side and then the
    ''' right side; when it is True only the right side is walked.
    ''' </summary>
    Public Function GetHTMLFieldsSequenced(RightSide As Boolean, IncludeValue As Boolean)


        ' On Error Resume Next

        Dim LabelText As String = ""
        Dim LabelValue As String = ""
        Dim FieldType As String = ""
        Dim more As Boolean
        Dim ReturnString As String = ""
        ' Number of group tables still open. Each one needs a closing "</td></tr>" and "</table>".
        Dim IncludeEnd As Integer = 0
        ' Set once any group or input has been written, so only later groups get a leading break.
        Dim BR As Boolean = False
        ' Extra attributes for a group's checkbox, chosen from the group value.
        Dim ICO As String = ""

        Dim Min As Integer
        Dim Max As Integer
        Dim H As Integer
        Dim Field As Integer
        Dim I As Integer
        Dim GroupField As String = ""
        Dim Total As Integer

        ' FindMinMaxOrder fills Min, Max and Total for the chosen side. H starts at Max and is the
        ' position handed to each FindNextSide call.
        FindMinMaxOrder(Min, Max, RightSide, Total)
        H = Max

        Dim AddHTMLHeader As Boolean = True
        Dim IncludeTail As Boolean = False
        Dim HTMLCloseCol As Boolean = False
        ' Number of columns placed in the open layout row. 0 means no row is open, 1 means a half
        ' row is waiting for a second field, and reaching 2 closes the row.
        Dim CloseTableCharCount As Integer = 0

        Do

            ' Stays False unless FindNextSide finds a field. That either ends the loop or triggers
            ' the switch to the right side below.
            more = False

            If FindNextSide(RightSide, Field, H, LabelText, LabelValue, FieldType, False, GroupField, "") = True Then


                ' If a part of the form, add the header information that defines the start of the page...
                If AddHTMLHeader = True Then
                    ' The page start is written only when the first field is found. An empty form
                    ' therefore yields an empty string, with no page start, trailing "</td>" or
                    ' page end.
                    ReturnString = ReturnString + GetHTMLPageStart()
                    HTMLCloseCol = True
                    AddHTMLHeader = False
                    IncludeTail = True
                End If

                more = True

                ' If this field is not supposed to be visible, then don't show it.
                If FormType = 1 And gEditMode = 0 And Not InStr(cstField(Field - 1).ClientFilter, "[" + JStrL(ClientFilterID) + "]") > 0 Then
                    ' skip to next field.
                Else


                    If FieldType = "Start Group" Then
                        ' Make a new group...

                        ' Insert a break if one already exists...
                        ReturnString += CloseCol()
                        ReturnString += CloseTable()

                        ' A group value of "1.00" shows a ticked, disabled checkbox and "0.00" an
                        ' unticked, disabled one. Any other value leaves the checkbox enabled and
                        ' unticked.
                        If LabelValue = "1.00" Then
                            ICO = "disabled=""disabled"" checked=""true"""
                        ElseIf LabelValue = "0.00" Then
                            ICO = "disabled=""disabled"""
                        Else
                            ICO = ""
                        End If

                        If BR Then
                            ReturnString += "<br />"
                        End If

                        ReturnString += "<table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""5"" valign=""top"">"
                        ReturnString += "<tr valign=""top""><td style=""border: 1px solid #000;"" bgcolor=""#7fd9ff"" class=""StartGroupFont""  valign=""top"">"
                        ReturnString += "<label>"
                        ReturnString += "<input class=""bigcheck"" type=""checkbox"" name=""CheckboxGroup1"" value=""checkbox"" id=""CheckboxGroup1_0"" " + ICO + "/>"
                        ReturnString += LabelText + "</label>"

                        ReturnString += "</td></tr>"

                        ' This row and cell are left open to hold the group's fields until an End
                        ' Group or the end of the walk closes them.
                        ReturnString += "<tr><td style=""border: 1px solid #000;""  valign=""top"">"

                        CloseTableCharCount = 0
                        BR = True
                        IncludeEnd += 1

                    ElseIf FieldType = "Check Box" Then
                        ' Add a check box.

                        ' Insert a break if one already exists...
                        If CloseTableCharCount = 0 Then
                            ReturnString += AddRow()
                        End If
                        ' Each half-width field bumps the column count, and the check below closes
                        ' the row after the second field. For example, a check box opens a row
                        ' (count 0 to 1); a following text box makes it 2, which closes the row
                        ' and resets the count to 0.
                        CloseTableCharCount += 1

                        ReturnString += AddCol(48)
                        ReturnString += mdlAutoReport.AddCheckBox(LabelText, LabelValue)
                        ReturnString += "<br />"

                        ReturnString += CloseCol()

                        If CloseTableCharCount = 2 Then
                            ReturnString += CloseRow()
                            CloseTableCharCount = 0
                        End If

                    ElseIf FieldType = "Drop Down Menu" Then
                        ' Add a drop down menu...
                        ' Insert a break if one already exists...
                        If CloseTableCharCount = 0 Then
                            ReturnString += AddRow()
                        End If
                        CloseTableCharCount += 1

                        ReturnString += AddCol(48)
                        ' Only DropDownList combos are rendered as a select list. Editable combos
                        ' render as a text box holding the value.
                        If cstField(Field - 1).cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList Then
                            ReturnString += mdlAutoReport.AddDropDown(LabelText, cstField(Field - 1).cmbEdit, LabelValue)
                            ReturnString += "<br />"
                        Else
                            ReturnString += mdlAutoReport.AddTextBox(LabelText, LabelValue)
                            ReturnString += "<br />"
                        End If

                        BR = True

                        ReturnString += CloseCol()

                        If CloseTableCharCount = 2 Then
                            ReturnString += CloseRow()
                            CloseTableCharCount = 0
                        End If

                    ElseIf FieldType = "Text Box" And cstField(Field - 1).Multiline = True Then
                        ' Add a text box...
                        ' Insert a break if one already exists...

                        If CloseTableCharCount = 1 Then
                            ' A multi-line text box takes a row of its own. Any waiting half row
                            ' is first padded with an empty column and closed.
                            ReturnString += AddCol(48)
                            ReturnString += "&nbsp;"
                            ReturnString += CloseRow()
                        End If

                        ReturnString += CloseRow()

                        ReturnString += AddRow()
                        ' This bump has no lasting effect, because the row is finished below and
                        ' the count is reset to 0.
                        CloseTableCharCount += 1

                        ReturnString += AddCol(48)
                        ReturnString += mdlAutoReport.AddMultiLineTextBox(LabelText, LabelValue)
                        ReturnString += "<br />"
                        BR = True

                        ReturnString += CloseCol()

                        ' The second column holds only a non-breaking space, so the row keeps its
                        ' two-column shape.
                        ReturnString += AddCol(48)
                        ReturnString += "&nbsp;"

                        ReturnString += CloseRow()

                        ReturnString += CloseRow()
                        CloseTableCharCount = 0

                    ElseIf FieldType = "Text Box" Or FieldType = "Date" Then
                        ' Add a text box...
                        ' Insert a break if one already exists...
                        If CloseTableCharCount = 0 Then
                            ReturnString += AddRow()
                        End If
                        CloseTableCharCount += 1

                        ReturnString += AddCol(48)
                        ReturnString += mdlAutoReport.AddTextBox(LabelText, LabelValue)
                        ReturnString += "<br />"
                        BR = True

                        ReturnString += CloseCol()

                        If CloseTableCharCount = 2 Then
                            ReturnString += CloseRow()
                            CloseTableCharCount = 0
                        End If

                    ElseIf FieldType = "Label" Then
                        ' Insert a label....

                        If UCase(LabelText) = "BLANK" Then
                            ' A label whose text is "BLANK", in any case, acts as an empty
                            ' half-width spacer and takes a column slot like an input field.
                            If CloseTableCharCount = 0 Then
                                ReturnString += AddRow()
                            End If
                            CloseTableCharCount += 1
                            ReturnString += AddCol(48)
                            ReturnString += "&nbsp;"
                            ReturnString += CloseCol()
                            If CloseTableCharCount = 2 Then
                                ReturnString += CloseRow()
                                CloseTableCharCount = 0
                            End If
                        Else

                            ' Any other label takes a full row. As with multi-line text boxes, a
                            ' waiting half row is padded and closed first.
                            If CloseTableCharCount = 1 Then
                                ReturnString += AddCol(48)
                                ReturnString += "&nbsp;"
                                ReturnString += CloseRow()
                            End If

                            ReturnString += CloseRow()

                            ReturnString += AddRow()
                            CloseTableCharCount += 1

                            ReturnString += AddCol(48)
                            ' Line breaks in the label text become HTML breaks, so multi-line
                            ' labels keep their layout.
                            LabelText = Replace(LabelText, vbCrLf, "<br />")
                            ReturnString += mdlAutoReport.AddLabel(LabelText)
                            ReturnString += "<br />"
                            BR = True

                            ReturnString += CloseCol()

                            ReturnString += AddCol(4)
                            ReturnString += "&nbsp;"
                            ReturnString += CloseRow()

                            ReturnString += AddCol(48)
                            ReturnString += "&nbsp;"
                            ReturnString += CloseRow()

                            ReturnString += CloseRow()
                            CloseTableCharCount = 0

                        End If


                    ElseIf FieldType = "End Group" Then
                        ' End a group!
                        For I = 1 To IncludeEnd
                            ' One End Group closes every open group at once, not only the
                            ' innermost, and IncludeEnd returns to 0.
                            ReturnString += "</td></tr>"
                            ReturnString += "</table>"
                        Next I
                        IncludeEnd = 0
                        BR = True
                    End If
                End If
            End If

            ' When the left side runs out, the walk switches to the right side with a freshly
            ' computed start position and carries on. The left side's fields therefore always come
            ' first. RightSide is passed by value, so the caller's argument is unchanged.
            If RightSide = False And more = False Then
                more = True
                RightSide = True
                Min = 0
                Max = 0

                FindMinMaxOrder(Min, Max, RightSide, Total)
                H = Max
            End If
        Loop While more

        ' Insert any need closing tags...
        For I = 1 To IncludeEnd
            ' Groups left open without an End Group are closed here so the tables stay balanced.
            ReturnString += "</td></tr>"
            ReturnString += "</table>"
        Next I

        If HTMLCloseCol = True Then
            ' Only written when the page start was emitted, pairing with it.
            ReturnString += "</td>"
        End If

        If IncludeTail = True Then
            ReturnString += GetHTMLPageEnd()
        End If

        Return ReturnString

    End Function


    ''' <summary>
    ''' Runs the same field walk, visibility filter and group handling as GetHTMLFieldsSequenced,
    ''' but for one side only. There is no page start or end and no row or column layout: the fields
    ''' are simply appended in order. Returns an empty string when the side has no fields.
    ''' </summary>
    Function GetHTMLFields(RightSide As Boolean, IncludeValue As Boolean)

        ' On Error Resume Next

        Dim LabelText As String = ""
        Dim LabelValue As String = ""
        Dim FieldType As String = ""
        Dim more As Boolean
        Dim ReturnString As String = ""
        Dim IncludeEnd As Integer = 0
        Dim BR As Boolean = False
        Dim ICO As String = ""

        Dim Min As Integer
        Dim Max As Integer
        Dim H As Integer
        Dim Field As Integer
        Dim I As Integer
        Dim GroupField As String = ""
        Dim Total As Integer


        FindMinMaxOrder(Min, Max, RightSide, Total)
        H = Max

        Do

            more = False

            If FindNextSide(RightSide, Field, H, LabelText, LabelValue, FieldType, False, GroupField, "") = True Then

                more = True

                ' If this field is not supposed to be visible, then don't show it.
                If FormType = 1 And gEditMode = 0 And Not InStr(cstField(Field - 1).ClientFilter, "[" + JStrL(ClientFilterID) + "]") > 0 Then
                    ' skip to next field.
                Else

                    If FieldType = "Start Group" Then
                        ' Make a new group...
                        If LabelValue = "1.00" Then
                            ICO = "disabled=""disabled"" checked=""true"""
                        ElseIf LabelValue = "0.00" Then
                            ICO = "disabled=""disabled"""
                        Else
                            ICO = ""
                        End If

                        ' A group gets a leading break only after something has already been
                        ' written.
                        If BR = True Then
                            ReturnString += "<br />"
                        End If

                        ReturnString += "<table width=""100%"" border=""0"" cellspacing=""5"" cellpadding=""5"" valign=""top"">"
                        ReturnString += "<tr valign=""top""><td style=""border: 1px solid #000;"" bgcolor=""#7fd9ff"" class=""StartGroupFont""  valign=""top"">"
                        ReturnString += "<label>"
                        ReturnString += "<input class=""bigcheck"" type=""checkbox"" name=""CheckboxGroup1"" value=""checkbox"" id=""CheckboxGroup1_0"" " + ICO + "/>"
                        ReturnString += LabelText + "</label>"

                        ReturnString += "</td></tr>"

                        ReturnString += "<tr><td style=""border: 1px solid #000;""  valign=""top"">"

                        BR = True
                        ' Counted so that an End Group, or the closing loop below, can close every
                        ' open group.
                        IncludeEnd += 1

                    ElseIf FieldType = "Check Box" Then
                        ' Add a check box.
                        ReturnString += mdlAutoReport.AddCheckBox(LabelText, LabelValue)
                    ElseIf FieldType = "Drop Down Menu" Then
                        ' Add a drop down menu.
                        If cstField(Field - 1).cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList Then
                            ReturnString += mdlAutoReport.AddDropDown(LabelText, cstField(Field - 1).cmbEdit, LabelValue)
                        Else
                            ReturnString += mdlAutoReport.AddTextBox(LabelText, LabelValue)
                        End If
                        BR = True
                    ElseIf FieldType = "Text Box" And cstField(Field - 1).Multiline = True Then
                        ' Add a text box...
                        ReturnString += mdlAutoReport.AddMultiLineTextBox(LabelText, LabelValue)
                        BR = True
                    ElseIf FieldType = "Text Box" Or FieldType = "Date" Then
                        ' Add a text box...
                        ReturnString += mdlAutoReport.AddTextBox(LabelText, LabelValue)
                        BR = True
                    ElseIf FieldType = "Label" Then
                        ' Insert a label....
                        LabelText = Replace(LabelText, vbCrLf, "<br />")
                        ReturnString += mdlAutoReport.AddLabel(LabelText)
                        BR = True
                    ElseIf FieldType = "End Group" Then
                        ' End a group!
                        For I = 1 To IncludeEnd
                            ReturnString += "</td></tr>"
                            ReturnString += "</table>"
                        Next
                        IncludeEnd = 0
                        BR = True
                    End If
                End If
            End If

        Loop While more

        ' Insert any need closing tags...
        For I = 1 To IncludeEnd
            ' Closes any groups still open when the side runs out.
            ReturnString += "</td></tr>"
            ReturnString += "</table>"
        Next I

        Return ReturnString

    End Function

    ''' <summary>
    ''' Fills a ListView with the form's fields side by side. Each row pairs the next left-side
    ''' field with the next right-side field and adds a running number. A side that runs out first
    ''' leaves blank cells, and rows continue until both sides are exhausted.
    ''' </summary>
    Sub GetFieldAndValues(ByRef lstView As ListView)
        ' On Error Resume Next

        Dim Label1 As String = ""
        Dim Value1 As String = ""
        Dim FieldType As String = ""
        Dim Index1 As Integer
        Dim Index2 As Integer
        Dim A1 As Boolean
        Dim A2 As Boolean
        Dim itemX As ListViewItem
        Dim Added As Integer = 1
        Dim Min As Integer
        Dim Max As Integer

        Dim First As Integer
        Dim Second As Integer
        Dim GroupField As String = ""
        Dim Total As Integer

        ' Each side gets its own start position (First and Second), and the two advance
        ' independently as the FindNextSide calls below consume fields.
        FindMinMaxOrder(Min, Max, False, Total)
        First = Max

        FindMinMaxOrder(Min, Max, True, Total)
        Second = Max

        With lstView
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            ' Five columns: left label, left value, right label, right value and the row number.
            ' The two label columns carry the Tag "b".
            .Columns.Add("", 90)
            .Columns.Item(.Columns.Count - 1).Tag = "b"
            .Columns.Add("", 90)
            .Columns.Add("", 90)
            .Columns.Item(.Columns.Count - 1).Tag = "b"
            .Columns.Add("", 90)
            .Columns.Add("No.", 90)

            Do
                itemX = New ListViewItem()
                If FindNextSide(False, Index1, First, Label1, Value1, FieldType, True, GroupField, "Label,End Group") = True Then
                    A1 = True
                    itemX.Text = Label1
                    ' DateConvert is applied only when both FieldType and GroupField are "Date";
                    ' other values are shown as read.
                    If FieldType = "Date" And GroupField = "Date" Then
                        Value1 = DateConvert(Value1)
                    End If
                    itemX.SubItems.Add(Value1)
                Else
                    A1 = False
                    itemX.Text = ""
                    itemX.SubItems.Add("")
                End If

                If FindNextSide(True, Index2, Second, Label1, Value1, FieldType, True, GroupField, "Label,End Group") = True Then
                    A2 = True
                    itemX.SubItems.Add(Label1)
                    If FieldType = "Date" And GroupField = "Date" Then
                        Value1 = DateConvert(Value1)
                    End If
                    itemX.SubItems.Add(Value1)
                Else
                    A2 = False
                    itemX.SubItems.Add("")
                    itemX.SubItems.Add("")
                End If

                ' Numbering starts at 1 and rises once per pass. The loop stops right after the
                ' first pass in which neither side yields a field, so the rows that are kept are
                ' numbered without gaps.
                itemX.SubItems.Add(JStrL(Added))
                Added = Added + 1

                If A1 = True Or A2 = True Then
                    ' The item built on the final pass, when both sides came back empty, is not
                    ' added.
                    .Items.Add(itemX)
                End If
            Loop While A1 = True Or A2 = True
        End With

    End Sub

    ''' <summary>
    ''' Builds a compacted list of every stored field that is not marked deleted. Settings are read
    ''' by stored index 0 to count-1 rather than through cstField. FC returns how many entries were
    ''' filled.
    ''' </summary>
    Sub GetFields(ByRef Fields() As ColumnInfo, ByRef FC As Integer)
        ' On Error Resume Next
        Dim LC As Long
        Dim I As Long
        LC = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        ' ReDim with upper bound LC gives LC + 1 slots, so there is room even when no field is
        ' deleted.
        ReDim Fields(LC)
        FC = 0
        For I = 0 To LC - 1
            ' Only fields whose FieldDelete value evaluates to 0 are kept. Kept entries are packed
            ' from index 0, so FC also marks the next free slot.
            If Val(LoadFieldKey(I, 29405, "FieldDelete", -1)) = 0 Then
                Fields(FC).Name = LoadFieldKey(I, 23645, "LabelName", -1)
                Fields(FC).DSS_RefFieldName = LoadFieldKey(I, 11238, "DSS_RefFieldName", -1)
                Fields(FC).DSS_RefFieldType = LoadFieldKey(I, 50951, "DSS_RefFieldType", -1)
                Fields(FC).VisibleIf = LoadFieldKey(I, 18711, "VisibleIf", -1)
                Fields(FC).OnChangeUpdateForm = LoadFieldKey(I, 8064, "OnChangeUpdateForm", -1)
                Fields(FC).IDCode = LoadFieldKey(I, 65172, "FieldName", -1)
                FC = FC + 1
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Like GetFields, but walks the loaded cstField entries and reads settings by each field's ID.
    ''' It keeps fields with a Total or Decimal format, or of type Check Box or Start Group. The
    ''' caller gets the selected entries in Fields(0) to Fields(FC - 1).
    ''' </summary>
    Sub GetDecimalFields(ByRef Fields() As ColumnInfo, ByRef FC As Long)
        ' On Error Resume Next

        ReDim Fields(FieldCount)
        FC = 0

        Dim F As String

        Dim I As Integer
        For I = 0 To FieldCount - 1

            ' Format is read from the stored settings, while the type comes from cstField, so a
            ' field can qualify through either one.
            F = LoadFieldKey(cstField(I).ID, 60411, "Format", -1)

            If F = "Total" Or F = "Decimal" Or cstField(I).Type = "Check Box" Or cstField(I).Type = "Start Group" Then
                Fields(FC).Name = LoadFieldKey(cstField(I).ID, 23645, "LabelName", -1)
                Fields(FC).DSS_RefFieldName = LoadFieldKey(cstField(I).ID, 11238, "DSS_RefFieldName", -1)
                Fields(FC).DSS_RefFieldType = LoadFieldKey(cstField(I).ID, 50951, "DSS_RefFieldType", -1)
                Fields(FC).VisibleIf = LoadFieldKey(cstField(I).ID, 18711, "VisibleIf", -1)
                Fields(FC).OnChangeUpdateForm = LoadFieldKey(cstField(I).ID, 8064, "OnChangeUpdateForm", -1)
                Fields(FC).IDCode = LoadFieldKey(cstField(I).ID, 65172, "FieldName", -1)
                FC = FC + 1
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Strips a leading "(R)" or "(C)" marker from a label. For example, "(C) Weight" gives "
    ''' Weight" from Mid at position 4, and then Trim gives "Weight". "(C)" is matched after
    ''' upper-casing, so "(c)" is stripped too, while "(R)" is compared as written. Names without a
    ''' marker are returned unchanged and untrimmed.
    ''' </summary>
    Function FixLabel(Name As String)
        If Mid(Name, 1, 3) = "(R)" Or UCase(Mid(Name, 1, 3)) = "(C)" Then
            Return Trim(Mid(Name, 4))
        Else
            Return Name
        End If
    End Function
    ''' <summary>
    ''' Selects the same fields as GetDecimalFields plus Date fields. The label and the reference
    ''' name pass through FixLabel so marker prefixes are removed; the other settings are copied as
    ''' read.
    ''' </summary>
    Sub GetDecimalDateFields(ByRef Fields() As ColumnInfo, ByRef FC As Long)
        ' On Error Resume Next

        ReDim Fields(FieldCount)
        FC = 0

        Dim F As String

        Dim I As Integer
        For I = 0 To FieldCount - 1

            F = LoadFieldKey(cstField(I).ID, 60411, "Format", -1)

            If F = "Total" Or F = "Decimal" Or cstField(I).Type = "Check Box" Or cstField(I).Type = "Start Group" Or cstField(I).Type = "Date" Then
                Fields(FC).Name = FixLabel(LoadFieldKey(cstField(I).ID, 23645, "LabelName", -1))
                ' Unlike GetDecimalFields, the reference name is cleaned here as well as the
                ' label.
                Fields(FC).DSS_RefFieldName = FixLabel(LoadFieldKey(cstField(I).ID, 11238, "DSS_RefFieldName", -1))
                Fields(FC).DSS_RefFieldType = LoadFieldKey(cstField(I).ID, 50951, "DSS_RefFieldType", -1)
                Fields(FC).VisibleIf = LoadFieldKey(cstField(I).ID, 18711, "VisibleIf", -1)
                Fields(FC).OnChangeUpdateForm = LoadFieldKey(cstField(I).ID, 8064, "OnChangeUpdateForm", -1)
                Fields(FC).IDCode = LoadFieldKey(cstField(I).ID, 65172, "FieldName", -1)
                FC = FC + 1
            End If
        Next I
    End Sub


End Class
