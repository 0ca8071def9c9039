Imports System.Text
Imports System.Linq
Partial Public Class CustomField
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the value in the tag.
    ''' </summary>
    ''' <param name="index">The index of the textbox. Text = 0, Min = 1, Max = 2</param>
    ''' <param name="fieldName">A string containing the sql code for this control</param>
    ''' <param name="description">String containing all the fieldnames and Values</param>
    ''' <returns>String</returns>
    Public Function GetValue(Optional ByVal index As Integer = 0, Optional ByVal fieldName As String = "", Optional ByRef Description As String = Nothing) As String

        ' Any failing step is skipped, so a conversion error leaves the "" set below as the
        ' result. For example, CDbl on an empty Min box gives "".
        On Error Resume Next

        GetValue = ""

        'Searching and Entering Data, Text Boxes


        If nType = "Text Box" Or nType = "Service" Then

            'Entering Data, Text Box Control
            If Not nSearch Then
                'Text / Tag
                If index <= 0 Then
                    If IsCurrency Then
                        ' Currency text has its formatting stripped before it is converted to a
                        ' number.
                        GetValue = JStrD(Convert.ToDouble(strCurrencyToDecimal(txtEdit.Text)))
                    Else
                        GetValue = Trim(txtEdit.Text)
                    End If
                    'Min
                ElseIf index = 1 Then
                    ' CDbl fails on an empty or non-numeric box, and the result then stays "".
                    GetValue = JStrD(CDbl(txtMin.Text))
                    'Max
                ElseIf index = 2 Then
                    GetValue = JStrD(CDbl(txtMax.Text))
                End If


                'Search Mode, Set Data ...............................

            Else

                ' With no field name, the raw text is returned instead of a condition.
                If Len(fieldName) = 0 Then

                    'Add to Description
                    If Not IsNothing(Description) And Len(Trim(txtEdit.Text)) > 0 Then
                        Description &= Label1.Text & " = " & txtEdit.Text & "<br/>"
                    End If

                    ' no field to search on.  Probably results from a locally saved search
                    Return Trim(txtEdit.Text)

                    'except for Min & Max which is probably not quite finished in FlexTower.
                    'This code required more than just a replace of the variables. 26-Jun-07
                ElseIf Len(txtMin.Text) > 0 And Len(txtMax.Text) > 0 And Val(txtMin.Text) > Val(txtMax.Text) Then

                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " < " & txtMin.Text & " OR " & Label1.Text & " > " & txtMax.Text & "<br/>"
                    End If

                    Return " " + fieldName + "+0<" + JStrD(Val(txtMin.Text)) + " OR " + fieldName + "+0>" + JStrD(Val(txtMax.Text))


                ElseIf Len(txtMin.Text) > 0 And Len(txtMax.Text) > 0 Then

                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " >= " & txtMin.Text & " AND " & Label1.Text & " <= " & txtMax.Text & "<br/>"
                    End If

                    ' Val reads only the leading number, so "12abc" becomes 12. Empty boxes never
                    ' reach here because of the Len checks. +0 compares the stored text as a number.
                    Return " " + fieldName + "+0>=" + JStrD(Val(txtMin.Text)) + " AND " + fieldName + "+0<=" + JStrD(Val(txtMax.Text))

                ElseIf Len(txtMin.Text) > 0 And Len(txtMax.Text) = 0 Then

                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " >= " & txtMin.Text & "<br/>"
                    End If

                    Return " " + fieldName + "+0>=" + JStrD(Val(txtMin.Text))

                ElseIf Len(txtMin.Text) = 0 And Len(txtMax.Text) > 0 Then

                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " <= " & txtMax.Text & "<br/>"
                    End If

                    Return " " + fieldName + "+0<=" + JStrD(Val(txtMax.Text))

                End If

            End If

        ElseIf nType = "Drop Down Menu" Or nType = "Image Menu" Then

            ' A select-only list with nothing selected is empty: Mono keeps the last text that once
            ' matched an entry (such as an earlier record's, in this reused field) as its text.
            If cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList And cmbEdit.SelectedIndex = -1 Then Return ""

            'Add to Description
            If Not IsNothing(Description) And Len(Trim(cmbEdit.Text)) > 0 Then
                Description &= Label1.Text & " = " & cmbEdit.Text & "<br/>"
            End If


            If IsCurrency Then
                GetValue = JStrD(Val(cmbEdit.Text))
            Else
                GetValue = Trim(cmbEdit.Text)
            End If

            'Check List Box .....................................................................

        ElseIf nType = "Check List S" Or nType = "Check List M" Then
            Dim sSearchString As New StringBuilder
            Dim sStringNoComma As New StringBuilder
            For Each l As Object In CheckedListBox1.CheckedItems
                ' The description lists the checked items separated by spaces, while the return
                ' value uses "|".
                sSearchString.Append(l)
                sSearchString.Append(" ")
                sStringNoComma.Append(l)
                sStringNoComma.Append("|")
            Next

            'Add to Description
            If Not IsNothing(Description) And Len(Trim(sSearchString.ToString)) > 0 Then
                Description &= Label1.Text & " = " & sSearchString.ToString & "<br/>"
            End If

            ' Items are joined with a trailing "|", so Red and Blue give "Red|Blue|". SetValue
            ' splits on "|" and skips the empty last piece, so the value round-trips. No checked
            ' items gives "".
            Return sStringNoComma.ToString

        ElseIf nType = "Date" Then
            If Not nSearch Then
                If index = 0 Then
                    If nFormat = "Time" Then
                        GetValue = Trim(Format(CDate(dateEdit.Value), "HH:mm"))
                    ElseIf Label1.Text = "Date Created" Then
                        ' Only the field labelled "Date Created" keeps its time of day. Other
                        ' dates return the date alone. NoDate turns 1900-01-01 into "".
                        GetValue = NoDate(Trim(Format(CDate(dateEdit.Value), "yyyy-MM-dd HH:mm:ss")))
                    Else
                        GetValue = NoDate(Trim(Format(CDate(dateEdit.Value), "yyyy-MM-dd")))
                    End If
                ElseIf index = 1 Then
                    If nFormat = "Time" Then
                        GetValue = Trim(Format(CDate(StartDate.Value), "HH:mm"))
                    Else
                        GetValue = Trim(Format(CDate(StartDate.Value), "yyyy-MM-dd"))
                    End If
                ElseIf index = 2 Then
                    If nFormat = "Time" Then
                        GetValue = Trim(Format(CDate(EndDate.Value), "HH:mm"))
                    Else
                        GetValue = Trim(Format(CDate(EndDate.Value), "yyyy-MM-dd"))
                    End If

                    'Custom Date Field in the Dailys Grid
                ElseIf index = -1 Then
                    If nFormat = "Time" Then
                        Dim sDate As New Date
                        sDate = Date.Parse("1900-01-01")

                        Dim dDate As New Date
                        dDate = Date.Parse("1900-01-01" + " " + JStrL(dateEdit.Value.Hour) + ":" + JStrL(dateEdit.Value.Minute))
                        ' Seconds counted from 1900-01-01 00:00 to the picker's time of day, the
                        ' date being ignored, so 08:30 gives 30600.
                        GetValue = JStrL(DateDiff(DateInterval.Second, sDate, dDate))
                    Else
                        Dim sDate As New Date
                        sDate = Date.Parse("1900-01-01")
                        GetValue = JStrL(DateDiff(DateInterval.Second, sDate, dateEdit.Value))
                    End If
                End If

            Else
                If nFormat = "Time" Then
                    Dim lMinutes As Long
                    ' This is negative when the end time is earlier than the start time, and that
                    ' chooses the OR form below.
                    lMinutes = DateDiff(DateInterval.Minute, StartDate.Value, EndDate.Value)
                    'Start Time and End Time
                    If chkStartDate.Checked And chkEndDate.Checked And lMinutes < 0 Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " < " & Format(StartDate.Value, "HH:mm") & " OR " & Label1.Text & " > " & Format(EndDate.Value, "HH:mm") & "<br/>"
                        End If
                        Return " " & fieldName & "<'" & Trim(Format(CDate(StartDate.Value), "HH:mm")) & "' OR " & fieldName & ">'" & Trim(Format(CDate(EndDate.Value), "HH:mm")) & "'"
                        'Start Time and End Time
                    ElseIf chkStartDate.Checked And chkEndDate.Checked Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " >= " & Format(StartDate.Value, "HH:mm") & " AND " & Label1.Text & " <= " & Format(EndDate.Value, "HH:mm") & "<br/>"
                        End If
                        Return " " & fieldName & ">='" & Trim(Format(CDate(StartDate.Value), "HH:mm")) & "' AND " & fieldName & "<='" & Trim(Format(CDate(EndDate.Value), "HH:mm")) & "'"
                    ElseIf chkStartDate.Checked And Not chkEndDate.Checked Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " = " & Format(StartDate.Value, "HH:mm") & "<br/>"
                        End If
                        Return " " & fieldName & "='" & Trim(Format(CDate(StartDate.Value), "HH:mm")) & "'"
                    ElseIf Not chkStartDate.Checked And chkEndDate.Checked Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " <= " & Format(EndDate.Value, "HH:mm") & "<br/>"
                        End If
                        Return " " & fieldName & "<='" & Trim(Format(CDate(EndDate.Value), "HH:mm")) & "'"
                    Else
                        Return ""
                    End If
                Else
                    Dim lDays As Long
                    ' This is negative when the end date is before the start date, and that
                    ' chooses the OR form below.
                    lDays = DateDiff(DateInterval.Day, StartDate.Value, EndDate.Value)
                    'Start Date and End Date
                    If chkStartDate.Checked And chkEndDate.Checked And lDays < 0 Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " < " & Format(StartDate.Value, "yyyy-MM-dd") & " OR " & Label1.Text & " > " & Format(EndDate.Value, "yyyy-MM-dd") & "<br/>"
                        End If
                        ' End dates get " 23:59:59" so stored values that carry a time on the end
                        ' day still fall inside the condition.
                        Return " " & fieldName & "<'" & Trim(Format(CDate(StartDate.Value), "yyyy-MM-dd")) & "' OR " & fieldName & ">'" & Trim(Format(CDate(EndDate.Value), "yyyy-MM-dd")) & " 23:59:59'"
                    ElseIf chkStartDate.Checked And chkEndDate.Checked Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " >= " & Format(StartDate.Value, "yyyy-MM-dd") & " AND " & Label1.Text & " <= " & Format(EndDate.Value, "yyyy-MM-dd") & "<br/>"
                        End If
                        Return " " & fieldName & ">='" & Trim(Format(CDate(StartDate.Value), "yyyy-MM-dd")) & "' AND " & fieldName & "<='" & Trim(Format(CDate(EndDate.Value), "yyyy-MM-dd")) & " 23:59:59'"
                    ElseIf chkStartDate.Checked And Not chkEndDate.Checked Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " = " & Format(StartDate.Value, "yyyy-MM-dd") & "<br/>"
                        End If
                        ' With only a start date, the condition covers that whole day, from
                        ' midnight to 23:59:59, which is why the description shows "=".
                        Return " " & fieldName & ">='" & Trim(Format(CDate(StartDate.Value), "yyyy-MM-dd")) & "' AND " & fieldName & "<='" & Trim(Format(CDate(StartDate.Value), "yyyy-MM-dd")) & " 23:59:59'"
                    ElseIf Not chkStartDate.Checked And chkEndDate.Checked Then
                        'Add to Description
                        If Not IsNothing(Description) Then
                            Description &= Label1.Text & " <= " & Format(EndDate.Value, "yyyy-MM-dd") & "<br/>"
                        End If
                        Return " " & fieldName & "<='" & Trim(Format(CDate(EndDate.Value), "yyyy-MM-dd") & " 23:59:59") & "'"
                    Else
                        Return ""
                    End If
                End If
            End If

            'Check Boxes
        ElseIf nType = "Check Box" Or nType = "Start Group" Then
            'if starting a group of controls then need to assign a value to detect if the group has been expanded when label was
            'clicked
            If nType = "Start Group" And gEditMode = 1 Then
                Return Trim(txtEdit.Text)
            End If
            If Not nSearch Then
                If chkEdit.CheckState = CheckState.Checked Then
                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " = 1.00<br/>"
                    End If
                    ' Check boxes store "1.00" and "0.00". An indeterminate box returns "", so it
                    ' adds no value or condition.
                    Return "1.00"
                ElseIf chkEdit.CheckState = CheckState.Unchecked Then
                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " = 0.00<br/>"
                    End If
                    Return "0.00"
                Else
                    Return ""
                End If
            Else
                If chkEdit.CheckState = CheckState.Checked Then
                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " = 1.00<br/>"
                    End If
                    Return fieldName & "='1.00'"
                ElseIf chkEdit.CheckState = CheckState.Unchecked Then
                    'Add to Description
                    If Not IsNothing(Description) Then
                        Description &= Label1.Text & " = 0.00<br/>"
                    End If
                    Return fieldName & "='0.00'"
                Else
                    Return ""
                End If
            End If

        Else

            Return ""

        End If
    End Function

    ''' <summary>
    ''' Returns null date if date is 1900-01-01
    ''' </summary>
    ''' <param name="strDate">Current Datetime Value</param>
    ''' <returns>Current Datetime or null (empty string)</returns>
    Public Function NoDate(ByVal strDate) As Object
        On Error Resume Next
        ' button_count is 10, which is also the length of "1900-01-01", so this compares only the
        ' date part and a value such as "1900-01-01 00:00:00" also comes back empty. Changing that
        ' constant changes this test.
        If Mid$(strDate, 1, button_count) = "1900-01-01" Then
            Return ""
        Else
            Return strDate
        End If
    End Function

    ''' <summary>
    ''' Sets the value of a control.
    ''' </summary>
    ''' <param name="Value">New value of the control</param>
    Public Sub SetValue(ByVal Value As String)

        On Error Resume Next

        'Prevent .Change event when listindex changed
        IsSetValue = True

        If IsCurrency Then
            ' This runs before the type test, so every field type with IsCurrency set gets its
            ' value reformatted.
            Value = JStrC(Convert.ToDouble(strCurrencyToDecimal(Value)))
        End If

        If nType = "Start Group" And gEditMode = 1 Then
            txtEdit.Text = Value
            cmbEdit.Text = Value
        ElseIf nType = "Text Box" Or nType = "Service" Then
            txtEdit.Text = Value
            cmbEdit.Text = Value

        ElseIf nType = "Check List S" Or nType = "Check List M" Then

            'Split array based on delimiter
            Dim strList() As String = Value.Split("|")


            'Uncheck All items First
            ' Existing checks are cleared before the items in the value are checked.
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemCheckState(i, CheckState.Unchecked)
            Next


            'Check Items that are selected
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1
                For Each s As String In strList
                    ' The Length check skips the empty piece left by the trailing "|" and by an
                    ' empty value.
                    If CheckedListBox1.Items(i) = s And s.Length > 0 Then
                        CheckedListBox1.SetItemCheckState(i, CheckState.Checked)
                    End If
                Next
            Next

        ElseIf nType = "Drop Down Menu" Or nType = "Image Menu" Then
            Dim found As Boolean
            found = False

            If DSS_RefFieldType = 1 Then 'Invoice Category
                Dim iSelect As Integer = Val(Value)
                ' Stored values 1 to 5 pick list items 0 to 4, so "3" selects the third item.
                ' Other numbers, and text where Val gives 0, keep the value as it is.
                If iSelect >= 1 And iSelect <= 5 Then
                    Value = cmbEdit.Items.Item(iSelect - 1) 'value of field matches index of list (-1) because list is zero based.
                End If
            End If

            For i As Integer = 0 To cmbEdit.Items.Count - 1
                If cmbEdit.Items.Item(i) = Value Then
                    found = True
                    Exit For
                End If
            Next i
            If Not found Then
                ' An unknown value is added to the list only in Append mode. Otherwise the text is
                ' set with no matching list entry.
                If cmbEdit.AutoCompleteMode = AutoCompleteMode.Append Then
                    cmbEdit.Items.Add(Value)
                End If
            End If

            indexImageItemSlected = -1
            ' The image position comes from CheckedListBox1, not cmbEdit. The last match wins, and
            ' the position stays -1 when nothing matches.
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1
                If CheckedListBox1.Items.Item(i) = Value Then
                    indexImageItemSlected = i
                End If
            Next

            cmbEdit.Text = Value
            txtEdit.Text = Value

            If nType = "Image Menu" Then
                UpdateButtons()
            End If

        ElseIf nType = "Date" Then

            If Len(Value) > 0 Then
                dateEdit.Format = DateTimePickerFormat.Short
                cmbEdit.Text = Value
                txtEdit.Text = Value
                If nFormat = "Time" Then
                    ' The picker shows 12-hour time, but GetValue returns 24-hour "HH:mm".
                    dateEdit.CustomFormat = "hh:mm  tt"
                    dateEdit.Format = DateTimePickerFormat.Custom

                Else
                    dateEdit.CustomFormat = ""
                    dateEdit.Format = DateTimePickerFormat.Short

                End If
                ' Date.Parse fails on text it cannot read, and the error trap then leaves the
                ' previous picker value in place.
                dateEdit.Value = Date.Parse(Value)
            Else
                ' An empty date is held as 1900-01-01 (NoDate gives it back as ""), shown blank by a
                ' single-space custom format.
                dateEdit.Value = Date.Parse("1900-01-01")
                dateEdit.CustomFormat = " "
                dateEdit.Format = DateTimePickerFormat.Custom
            End If

            'Check Boxes
        ElseIf nType = "Check Box" Or nType = "Start Group" Then

            ' Only the exact text "1.00" checks the box, so "1" or "1.0" leave it unchecked.
            If Value = "1.00" Then
                chkEdit.CheckState = CheckState.Checked
            Else
                chkEdit.CheckState = CheckState.Unchecked
            End If

            cmbEdit.Text = Value
            txtEdit.Text = Value

        End If

        CheckRed()
        'Turn Change event back on
        IsSetValue = False

    End Sub

    ''' <summary>
    ''' Sets the value of the control to empty string or unchecked
    ''' </summary>
    Public Sub ClearValue()

        On Error Resume Next

        'Prevent .Change event when listindex changed
        IsSetValue = True

        If nType = "Text Box" Then

            ' Service and Image Menu fields are not handled here, so they keep their values.
            txtEdit.Text = ""

        ElseIf nType = "Drop Down Menu" Then

            cmbEdit.Text = ""

        ElseIf nType = "Check List S" Or nType = "Check List M" Then

            For i As Integer = 0 To CheckedListBox1.Items.Count - 1

                CheckedListBox1.SetItemCheckState(i, CheckState.Unchecked)

            Next

        ElseIf nType = "Date" Then

            ' The date is only hidden. dateEdit.Value is unchanged, so GetValue still returns it.
            dateEdit.CustomFormat = " "
            dateEdit.Format = DateTimePickerFormat.Custom

        ElseIf nType = "Check Box" Or nType = "Start Group" Then
            chkEdit.CheckState = CheckState.Unchecked

        End If

        'Turn Change event back on
        IsSetValue = False

    End Sub

    ''' <summary>
    ''' Sets the controls to the default value
    ''' </summary>
    Public Sub LoadField()

        On Error Resume Next

        ResetFields()

        ' All editors share the combo box's top, so whichever one is visible for the field type
        ' sits in the same place.
        txtEdit.Top = cmbEdit.Top
        chkEdit.Top = cmbEdit.Top
        dateEdit.Top = cmbEdit.Top
        CheckedListBox1.Top = cmbEdit.Top
        PanelDate.Top = cmbEdit.Top
        PanelMinMax.Top = cmbEdit.Top

        Me.Text = "Field"
        ' The type is set to Text Box before EditMode and UpdateEdit so they start from that
        ' layout.
        nType = "Text Box"
        EditMode()


        'Required to initialize the control values
        UpdateEdit()


        If nMode = 1 Then txtLabel.Focus()

    End Sub

    Private Sub CustomField_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.GotFocus


        If nType = "Image Menu" Then

            If gEditMode = 0 Then
                ' The scroll reposition is only requested when gEditMode is 0.
                RaiseEvent RepositionScroll(Me)

            End If


            FocusColor()

        End If


    End Sub

    Private Sub CustomField_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Delete Then
            'deletes the selected image
            indexImageItemSlected = -1
            UpdateButtons()
        End If

        If e.KeyCode = Keys.Right Then
            indexImageItemSlected += 1
            Dim iMax As Integer
            ' The right arrow stops at item 4 when ImageIndex is 2 and at item 3 otherwise.
            ' CheckedListBox1 must hold that many items, because this handler has no error trap.
            If ImageIndex = 2 Then
                iMax = 4
            Else
                iMax = 3
            End If
            indexImageItemSlected = Math.Min(indexImageItemSlected, iMax)
            cmbEdit.Text = CheckedListBox1.Items.Item(indexImageItemSlected)
            UpdateButtons()
        End If

        If e.KeyCode = Keys.Left Then
            indexImageItemSlected -= 1
            ' The left arrow stops at the first item, including from the -1 "no image" position.
            indexImageItemSlected = Math.Max(indexImageItemSlected, 0)
            cmbEdit.Text = CheckedListBox1.Items.Item(indexImageItemSlected)
            UpdateButtons()
        End If

    End Sub


    Private Sub CustomField_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        'Used for Debug
        If gNoReset = False Then
            ' LoadField runs and LabelT is created only when gNoReset is False. Otherwise LabelT
            ' stays Nothing.
            LoadField()


            LabelT = New System.Windows.Forms.Label
            LabelT.AutoSize = True
            LabelT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!)

        End If

    End Sub


End Class
