' Handles the input events of the CustomField control's editors: a text box, a combo box, a check
' box, a date picker, min and max boxes, and start and end date controls. Focus handlers call
' FocusColor and lost-focus handlers call LostFocusColor, which share PrevColor and IsRed, while
' CheckRed recomputes IsRed from a trailing "!" as text or check state changes. Key handlers
' filter numeric input and turn Enter into the control's Enter event, and Leave handlers normalise
' currency and decimal text before raising ValueChange. Most handlers start with On Error Resume
' Next, so a failing statement is skipped and the rest still runs. The global gEditMode value, 0
' or 1, switches many handlers between two sets of behaviour.
Imports System.Data.OleDb
Imports System.ComponentModel


Partial Public Class CustomField
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Refuses to go on when FeildProtected returns 1, 2 or 3, showing a message for each, while
    ''' any other value lets the edit proceed. nIsEdit is read only after UpdateEdit has run, so the
    ''' event raised (ClickEdit, or ClickSave followed by ComboClickOption) follows whatever state
    ''' UpdateEdit leaves.
    ''' </summary>
    Public Sub UpdateClickEdit() 'REVISION 22

        On Error Resume Next

        'PROTECT OASIS FIELDS
        Dim nProtected As Integer = FeildProtected(FieldName)
        If nProtected = 1 Then
            MsgBox("DSS Fields can not be changed.")
            Exit Sub
        ElseIf nProtected = 2 Then
            MsgBox("Contact VELMERIX Flex to change OASIS Fields.")
            Exit Sub
        ElseIf nProtected = 3 Then
            MsgBox("This Field can not be changed.")
            Exit Sub
        End If

        cmbEdit.BringToFront()
        UpdateEdit()

        If nIsEdit Then
            RaiseEvent ClickEdit(Me)
        Else
            RaiseEvent ClickSave(Me)
            ComboClickOption()
        End If

    End Sub

    ''' <summary>
    ''' Acts only when gEditMode is 1 and the combo shows one of its two toggle captions; it flips
    ''' between them and raises ShowListEdit on each switch. Any other click does nothing.
    ''' </summary>
    Private Sub cmbEdit_Click(sender As Object, e As System.EventArgs) Handles cmbEdit.Click

        On Error Resume Next

        If gEditMode = 1 And (cmbEdit.Text = "Click to Edit List" Or cmbEdit.Text = "Click to Finish") Then
            If cmbEdit.Text = "Click to Edit List" Then
                ' The combo is DropDownList, so its Text can only take an existing item; Clear
                ' leaves the new caption as the only item, and that item is added before Text is
                ' assigned.
                cmbEdit.Items.Clear()
                cmbEdit.Items.Add("Click to Finish")
                cmbEdit.AutoCompleteMode = AutoCompleteMode.Append
                cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList
                cmbEdit.AutoCompleteSource = AutoCompleteSource.ListItems
                cmbEdit.Text = "Click to Finish"
            Else
                cmbEdit.Items.Clear()
                cmbEdit.Items.Add("Click to Edit List")
                cmbEdit.AutoCompleteMode = AutoCompleteMode.Append
                cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList
                cmbEdit.AutoCompleteSource = AutoCompleteSource.ListItems
                cmbEdit.Text = "Click to Edit List"
            End If
            RaiseEvent ShowListEdit(Me)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Highlights the control and its label in yellow, only when nSummary is False and gEditMode is
    ''' 0.
    ''' </summary>
    Public Sub FocusColor()

        On Error Resume Next

        If nSummary = False And gEditMode = 0 Then
            Label1.BackColor = Color.Yellow
            ' PrevColor is saved only if the current colour is neither the yellow highlight nor
            ' the red warning, so a second focus before a lost focus cannot overwrite the real
            ' background with yellow.
            If Color.Yellow <> Me.BackColor And Me.BackColor <> Color.Red Then PrevColor = Me.BackColor
            Me.BackColor = Color.Yellow
            ' Reads as (nType = "Image Menu") = False, so picButtons follows the new colour for
            ' every type except Image Menu.
            If nType = "Image Menu" = False Then picButtons.BackColor = Me.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Sets IsRed from a trailing "!": Mid with a start equal to the length returns the last
    ''' character, so "Low!" (length 4) gives "!" and IsRed True, while "Low" gives False. For Text
    ''' Box and Drop Down Menu an empty text gives False.
    ''' </summary>
    Public Sub CheckRed()

        On Error Resume Next

        If nType = "Text Box" Then
            If txtEdit.Text.Length > 0 Then
                If Mid(txtEdit.Text, txtEdit.Text.Length) = "!" Then
                    IsRed = True
                Else
                    IsRed = False
                End If
            Else
                IsRed = False
            End If

        ElseIf nType = "Drop Down Menu" Then
            If cmbEdit.Text.Length > 0 Then
                If Mid(cmbEdit.Text, cmbEdit.Text.Length) = "!" Then
                    IsRed = True
                Else
                    IsRed = False
                End If
            Else
                IsRed = False
            End If
        ElseIf nType = "Check Box" Or nType = "Start Group" Then
            If Mid(Label1.Text, Label1.Text.Length) = "!" Then
                If chkEdit.Checked Then
                    IsRed = True
                Else
                    IsRed = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restores the colour after focus leaves, only when gEditMode is 0: red when CheckRed last
    ''' flagged the value, otherwise PrevColor as saved by FocusColor.
    ''' </summary>
    Public Sub LostFocusColor()

        On Error Resume Next

        If gEditMode = 0 Then
            Label1.BackColor = Color.Transparent
            If IsRed Then
                Me.BackColor = Color.Red
                If nType = "Image Menu" = False Then picButtons.BackColor = Me.BackColor
            Else
                ' A red PrevColor becomes Transparent, so a warning colour that no longer applies
                ' does not come back once the value is unflagged.
                If PrevColor = Color.Red = True Then PrevColor = Color.Transparent
                Me.BackColor = PrevColor
                If nType = "Image Menu" = False Then picButtons.BackColor = Me.BackColor
            End If

        End If
    End Sub

    Private Sub cmbEdit_GotFocus(sender As Object, e As System.EventArgs) Handles cmbEdit.GotFocus

        On Error Resume Next

        If gEditMode = 0 Then RaiseEvent RepositionScroll(Me)
        ' Currency text is turned by strCurrencyToDecimal and JStrD into its editing form on
        ' focus; cmbEdit_Leave turns it back with JStrC, so the two steps work as a pair.
        If IsCurrency And cmbEdit.Text.Length > 0 Then cmbEdit.Text = JStrD(strCurrencyToDecimal(cmbEdit.Text))
        FocusColor()

    End Sub

    Private Sub cmbEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbEdit.KeyDown

        On Error Resume Next

        ' Delete clears the selection only when completion draws on the list items.
        If e.KeyCode = Keys.Delete And cmbEdit.AutoCompleteSource = AutoCompleteSource.ListItems Then
            cmbEdit.SelectedIndex = -1
        End If

        ' Enter raises the control's Enter event, and the next line then uses SuppressKeyPress so
        ' the key is not passed on to the combo.
        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

        If e.KeyCode = Keys.Enter Then e.SuppressKeyPress = True

    End Sub

    Private Sub cmbEdit_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbEdit.KeyPress

        On Error Resume Next

        ' For Numeric, Decimal and Total formats only digits and # space $ % ( ) - + . get
        ' through; Backspace is always allowed, and any other character is dropped by setting
        ' Handled. Other formats are not filtered.
        If nFormat = "Numeric" Or nFormat = "Decimal" Or nFormat = "Total" Then
            If e.KeyChar <> ChrW(Keys.Back) Then
                If (e.KeyChar.ToString >= "0" And e.KeyChar.ToString <= "9") Or e.KeyChar.ToString = "#" Or e.KeyChar.ToString = " " Or e.KeyChar.ToString = "$" _
                Or e.KeyChar.ToString = "%" Or e.KeyChar.ToString = "(" Or e.KeyChar.ToString = ")" Or e.KeyChar.ToString = "-" Or e.KeyChar.ToString = "+" Or e.KeyChar.ToString = "." Then
                    Exit Sub
                Else
                    e.Handled = True
                End If
            Else
            End If
        End If

    End Sub

    Private Sub cmbEdit_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbEdit.KeyUp

        On Error Resume Next

        ' An empty combo skips AutoCompleteCombo_KeyUp.
        If cmbEdit.Text = "" Then Exit Sub

        AutoCompleteCombo_KeyUp(cmbEdit, e)

    End Sub

    ''' <summary>
    ''' Runs AutoCompleteCombo_Leave, then currency or two-decimal formatting, then clears the
    ''' selection highlight, and only then raises ValueChange, so listeners see the final text.
    ''' </summary>
    Private Sub cmbEdit_Leave(sender As Object, e As System.EventArgs) Handles cmbEdit.Leave

        On Error Resume Next

        AutoCompleteCombo_Leave(cmbEdit)

        If IsCurrency Then
            cmbEdit.Text = JStrC(strCurrencyToDecimal(cmbEdit.Text))
        ElseIf nFormat = "Decimal" Or nFormat = "Total" Then
            ' Val reads the leading number, so "7" becomes "7.00" and "2.456" becomes "2.46"; text
            ' with no leading number becomes "0.00", and empty text stays empty.
            If Len(cmbEdit.Text) > 0 Then cmbEdit.Text = Val(cmbEdit.Text).ToString("0.00")
        End If
        cmbEdit.SelectionStart = 0
        cmbEdit.SelectionLength = 0
        RaiseEvent ValueChange(Me)

    End Sub

    Private Sub cmbEdit_LostFocus(sender As Object, e As System.EventArgs) Handles cmbEdit.LostFocus

        On Error Resume Next

        LostFocusColor()

    End Sub

    ''' <summary>
    ''' Raises UpdateForm under the same condition cmbEdit_SelectedIndexChanged uses, so a caller
    ''' can fire it once without a selection change. It has no On Error handler, so an exception
    ''' from an event handler reaches the caller.
    ''' </summary>
    Public Sub UpdateFormOnLoad()
        If gEditMode = 0 And (OnChangeUpdateForm = 1 Or FieldName = "f_c4f58a746db49") Then 'COST ALLOCATION EXPENSE CROP
            RaiseEvent UpdateForm(Me)
        End If
    End Sub

    Private Sub cmbEdit_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbEdit.SelectedIndexChanged

        On Error Resume Next

        ResetAutoLogout()

        ' Selecting a "Start Group" item checks chkEdit; if it was unchecked, that fires
        ' chkEdit_CheckStateChanged and chkEdit_CheckedChanged.
        If cmbEdit.Text = "Start Group" Then
            chkEdit.CheckState = CheckState.Checked
        End If

        If gEditMode = 1 Then RaiseEvent ClickDropDown(Me)

        ' In gEditMode 0, UpdateForm is raised when OnChangeUpdateForm is 1, or for the one field
        ' named here whatever its OnChangeUpdateForm value.
        If gEditMode = 0 And (OnChangeUpdateForm = 1 Or FieldName = "f_c4f58a746db49") Then 'COST ALLOCATION EXPENSE CROP
            RaiseEvent UpdateForm(Me)
        End If

        If gEditMode = 0 And nFType = "AddressSuburb" Then RaiseEvent SelectSuburb(Me)

    End Sub

    Private Sub chkEdit_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkEdit.CheckedChanged

        On Error Resume Next

        CheckRed()

    End Sub

    ''' <summary>
    ''' Shows StartDate only while chkStartDate is checked; chkEndDate_CheckedChanged and
    ''' PanelDate_VisibleChanged keep the same rule for their pickers.
    ''' </summary>
    Private Sub chkStartDate_CheckedChanged(sender As Object, e As EventArgs)

        On Error Resume Next

        If chkStartDate.Checked Then
            StartDate.Visible = True
        Else
            StartDate.Visible = False
        End If

    End Sub

    Private Sub chkEndDate_CheckedChanged(sender As Object, e As EventArgs)

        On Error Resume Next

        If chkEndDate.Checked Then
            EndDate.Visible = True
        Else
            EndDate.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Re-applies both checkbox rules whenever the panel's visibility changes, so each picker
    ''' matches its checkbox however the panel comes to be shown.
    ''' </summary>
    Private Sub PanelDate_VisibleChanged(sender As Object, e As EventArgs)

        On Error Resume Next

        If chkEndDate.Checked Then
            EndDate.Visible = True
        Else
            EndDate.Visible = False
        End If

        If chkStartDate.Checked Then
            StartDate.Visible = True
        Else
            StartDate.Visible = False
        End If

    End Sub

    Private Sub txtEdit_GotFocus(sender As Object, e As System.EventArgs) Handles txtEdit.GotFocus

        On Error Resume Next

        If gEditMode = 0 Then RaiseEvent RepositionScroll(Me)

        If IsCurrency And txtEdit.Text.Length > 0 Then txtEdit.Text = JStrD(strCurrencyToDecimal(txtEdit.Text))

        FocusColor()

    End Sub

    Private Sub txtEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtEdit.KeyDown

        On Error Resume Next

        ' Key events that arrive before the text box has a window handle are ignored.
        If txtEdit.IsHandleCreated = False Then Exit Sub


        ' Enter counts as a field-level Enter only when the box does not accept returns; a box
        ' with AcceptsReturn keeps Enter as a new line.
        If e.KeyCode = Keys.Enter And txtEdit.AcceptsReturn = False Then RaiseEvent Enter(Me)

        If e.KeyCode = Keys.Enter And txtEdit.AcceptsReturn = False Then e.SuppressKeyPress = True

    End Sub

    Private Sub txtEdit_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtEdit.KeyPress

        On Error Resume Next

        If txtEdit.IsHandleCreated = False Then Exit Sub

        ' Typing a digit into a read-only Client ID box empties and unlocks it. Handled is not set
        ' here, so the digit is then inserted into the empty box unless the format filter below
        ' drops it.
        If txtEdit.ReadOnly And Label1.Text = "Client ID" And ((e.KeyChar.ToString >= "0" And e.KeyChar.ToString <= "9")) Then
            txtEdit.Text = ""
            txtEdit.ReadOnly = False
        End If

        If nFormat = "Numeric" Or nFormat = "Decimal" Or nFormat = "Total" Then
            If e.KeyChar <> ChrW(Keys.Back) Then
                If (e.KeyChar.ToString >= "0" And e.KeyChar.ToString <= "9") Or e.KeyChar.ToString = "#" Or e.KeyChar.ToString = " " Or e.KeyChar.ToString = "$" _
                Or e.KeyChar.ToString = "%" Or e.KeyChar.ToString = "(" Or e.KeyChar.ToString = ")" Or e.KeyChar.ToString = "-" Or e.KeyChar.ToString = "+" Or e.KeyChar.ToString = "." Then
                    Exit Sub
                Else
                    e.Handled = True
                End If
            Else
            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no declared return type, so it returns True or False as Object; True only for the
    ''' Decimal and Total formats.
    ''' </summary>
    Function IsDecimal()
        If nFormat = "Decimal" Or nFormat = "Total" Then
            IsDecimal = True
        Else
            IsDecimal = False
        End If
    End Function

    Private Sub txtEdit_Leave(sender As Object, e As System.EventArgs) Handles txtEdit.Leave

        On Error Resume Next

        ' Uses the same currency and two-decimal normalising as cmbEdit_Leave and then raises
        ' ValueChange, but with no AutoCompleteCombo_Leave step and no selection reset.
        If IsCurrency Then
            txtEdit.Text = JStrC(strCurrencyToDecimal(txtEdit.Text))
        ElseIf nFormat = "Decimal" Or nFormat = "Total" Then
            If Len(txtEdit.Text) > 0 Then txtEdit.Text = Val(txtEdit.Text).ToString("0.00")
        End If

        RaiseEvent ValueChange(Me)

    End Sub

    Private Sub txtEdit_LostFocus(sender As Object, e As System.EventArgs) Handles txtEdit.LostFocus

        LostFocusColor()

    End Sub

    Private Sub txtEdit_TextChanged(sender As Object, e As System.EventArgs) Handles txtEdit.TextChanged

        On Error Resume Next

        ' FormatString runs on every change, including values set from code; while IsSetValue is
        ' True the scroll, the auto-logout reset and the red check are skipped.
        FormatString(txtEdit)
        If IsSetValue = True Then Exit Sub
        If txtEdit.Multiline Then txtEdit.ScrollToCaret()
        ResetAutoLogout()
        CheckRed()

    End Sub

    Private Sub cmbEdit_TextChanged(sender As Object, e As System.EventArgs) Handles cmbEdit.TextChanged

        On Error Resume Next

        ' ResetAutoLogout runs before the IsSetValue check, so a value set from code resets it
        ' too. FormatString applies only when the combo has no autocomplete, is not select-only
        ' and no form is loading.
        ResetAutoLogout()
        If IsSetValue = True Then Exit Sub
        If cmbEdit.AutoCompleteMode = AutoCompleteMode.None And cmbEdit.AutoCompleteMode = AutoCompleteMode.None And nDropDownSelectOnly = False And gLoadingForm = False Then FormatString(cmbEdit)

        CheckRed()

    End Sub


    Private Sub dateEdit_GotFocus(sender As Object, e As System.EventArgs) Handles dateEdit.GotFocus

        ' Returns when focus comes back within about two seconds of a Delete, so the date just
        ' cleared by dateEdit_KeyDown is not refilled with the current time below. This check
        ' comes before On Error Resume Next.
        If DateDiff(DateInterval.Second, TimePressDelete, Date.Now) < 2 Then Exit Sub

        On Error Resume Next

        If gEditMode = 0 Then RaiseEvent RepositionScroll(Me)
        ' A CustomFormat of one space is the blank state that Delete sets; focusing the picker
        ' switches it back to a visible format.
        If dateEdit.CustomFormat = " " Then
            If FieldFormat = "Time" Then
                dateEdit.Format = DateTimePickerFormat.Custom
            Else
                dateEdit.Format = DateTimePickerFormat.Short
            End If
        End If
        ' A date field that holds no date (1900-01-01) is set to now on focus, except Date Of Birth
        ' fields. A stored date is kept.
        If nFType <> "Date Of Birth" And dateEdit.Value = Date.Parse("1900-01-01") Then dateEdit.Value = Date.Now
        FocusColor()

    End Sub

    Private Sub dateEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dateEdit.KeyDown

        On Error Resume Next

        ' Delete records the time, stores the 1900-01-01 empty value through SetValue, and shows a
        ' blank by switching to a one-space custom format.
        If e.KeyCode = Keys.Delete Then
            TimePressDelete = Date.Now
            SetValue("1900-01-01")
            ' These lines come after SetValue, so if that call fires dateEdit_ValueChanged, which
            ' sets Format back, the blank custom format is applied last.
            dateEdit.CustomFormat = " "
            dateEdit.Format = DateTimePickerFormat.Custom
        ElseIf e.KeyCode = Keys.Enter Then
            RaiseEvent Enter(Me)
        End If

    End Sub

    Private Sub dateEdit_LostFocus(sender As Object, e As System.EventArgs) Handles dateEdit.LostFocus

        LostFocusColor()

    End Sub

    Private Sub dateEdit_ValueChanged(sender As Object, e As System.EventArgs) Handles dateEdit.ValueChanged

        On Error Resume Next
        If nFormat = "Time" Then
            dateEdit.Format = DateTimePickerFormat.Custom
        Else
            dateEdit.Format = DateTimePickerFormat.Short
        End If
        ' The date is copied into cmbEdit.Text as yyyy-MM-dd before ValueChange is raised, so
        ' listeners can read it there.
        cmbEdit.Text = Trim(Format(dateEdit.Value, "yyyy-MM-dd"))

        RaiseEvent ValueChange(Me)

    End Sub

    Private Sub CustomField_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged

        On Error Resume Next

        ' Layout is skipped while a form is loading or preloading; otherwise UpdatePositionSize
        ' runs before UpdateLines.
        If gLoadingForm Or gPreloading = 1 Then Exit Sub

        UpdatePositionSize()

        UpdateLines()

    End Sub

    Private Sub txtMin_GotFocus(sender As Object, e As System.EventArgs)

        FocusColor()

    End Sub

    Private Sub txtMin_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        On Error Resume Next

        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

        If e.KeyCode = Keys.Enter Then e.SuppressKeyPress = True

    End Sub

    Private Sub txtMin_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)

        On Error Resume Next

        If e.KeyChar <> ChrW(Keys.Back) Then
            ' Uses the main editors' character filter without the space, and applies it whatever
            ' nFormat is.
            If (e.KeyChar.ToString >= "0" And e.KeyChar.ToString <= "9") Or e.KeyChar.ToString = "#" Or e.KeyChar.ToString = "$" _
            Or e.KeyChar.ToString = "%" Or e.KeyChar.ToString = "(" Or e.KeyChar.ToString = ")" Or e.KeyChar.ToString = "-" Or e.KeyChar.ToString = "+" Or e.KeyChar.ToString = "." Then
                Exit Sub
            Else
                e.Handled = True
            End If
        Else
        End If

    End Sub

    Private Sub txtMin_Leave(sender As Object, e As System.EventArgs)

        On Error Resume Next

        ' Gives the minimum two decimals for the Decimal and Total formats, as txtEdit_Leave does,
        ' but raises no ValueChange.
        If nFormat = "Decimal" Or nFormat = "Total" Then
            If Len(txtMin.Text) > 0 Then txtMin.Text = Val(txtMin.Text).ToString("0.00")
        End If

    End Sub

    Private Sub txtMin_LostFocus(sender As Object, e As System.EventArgs)

        LostFocusColor()

    End Sub

    Private Sub txtMax_GotFocus(sender As Object, e As System.EventArgs)

        FocusColor()

    End Sub

    Private Sub txtMax_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        On Error Resume Next

        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

        If e.KeyCode = Keys.Enter Then e.SuppressKeyPress = True

    End Sub

    Private Sub txtMax_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)

        On Error Resume Next

        If e.KeyChar <> ChrW(Keys.Back) Then
            ' Applies the same filter as txtMin_KeyPress, so both bounds accept the same
            ' characters.
            If (e.KeyChar.ToString >= "0" And e.KeyChar.ToString <= "9") Or e.KeyChar.ToString = "#" Or e.KeyChar.ToString = "$" _
            Or e.KeyChar.ToString = "%" Or e.KeyChar.ToString = "(" Or e.KeyChar.ToString = ")" Or e.KeyChar.ToString = "-" Or e.KeyChar.ToString = "+" Or e.KeyChar.ToString = "." Then
                Exit Sub
            Else
                e.Handled = True
            End If
        Else
        End If

    End Sub

    Private Sub txtMax_Leave(sender As Object, e As System.EventArgs)

        On Error Resume Next

        If nFormat = "Decimal" Or nFormat = "Total" Then
            ' Formats the maximum the same way as txtMin_Leave, again without raising ValueChange.
            If Len(txtMax.Text) > 0 Then txtMax.Text = Val(txtMax.Text).ToString("0.00")
        End If

    End Sub

    Private Sub txtMax_LostFocus(sender As Object, e As System.EventArgs)

        LostFocusColor()

    End Sub


    Private Sub chkEdit_CheckStateChanged(sender As Object, e As System.EventArgs) Handles chkEdit.CheckStateChanged

        On Error Resume Next

        ' A Start Group box reports its new checked state through UpdateVisibleGroup before the
        ' general ValueChange.
        If nType = "Start Group" Then
            RaiseEvent UpdateVisibleGroup(chkEdit.Checked)
        End If

        RaiseEvent ValueChange(Me)

    End Sub

    Private Sub chkEdit_GotFocus(sender As Object, e As System.EventArgs) Handles chkEdit.GotFocus

        On Error Resume Next

        If gEditMode = 0 Then RaiseEvent RepositionScroll(Me)
        FocusColor()

    End Sub

    Private Sub chkEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chkEdit.KeyDown

        On Error Resume Next

        ' Enter toggles the box at most once per second, measured from nTimeKeyPrev, so a held or
        ' repeated Enter does not flip it back and forth; the Enter event itself is raised on
        ' every Enter press.
        If e.KeyValue = Keys.Enter And DateDiff(DateInterval.Second, nTimeKeyPrev, Date.Now) >= 1 Then
            nTimeKeyPrev = Date.Now
            If chkEdit.CheckState = CheckState.Checked Then
                chkEdit.CheckState = CheckState.Unchecked
            Else
                chkEdit.CheckState = CheckState.Checked
            End If
        End If

        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

    End Sub

    Private Sub chkEdit_LostFocus(sender As Object, e As System.EventArgs) Handles chkEdit.LostFocus

        LostFocusColor()

    End Sub


    ''' <summary>
    ''' The start and end date pickers and their checkboxes share the main editors' highlight
    ''' colours and Enter handling.
    ''' </summary>
    Private Sub StartDate_GotFocus(sender As Object, e As System.EventArgs)
        FocusColor()
    End Sub

    Private Sub StartDate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        On Error Resume Next

        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

    End Sub

    Private Sub StartDate_LostFocus(sender As Object, e As System.EventArgs)
        LostFocusColor()
    End Sub

    Private Sub EndDate_GotFocus(sender As Object, e As System.EventArgs)
        FocusColor()
    End Sub

    Private Sub EndDate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        On Error Resume Next

        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

    End Sub

    Private Sub EndDate_LostFocus(sender As Object, e As System.EventArgs)
        LostFocusColor()
    End Sub

    Private Sub chkStartDate_GotFocus(sender As Object, e As System.EventArgs)
        FocusColor()
    End Sub

    Private Sub chkStartDate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        On Error Resume Next

        If e.KeyCode = Keys.Enter Then RaiseEvent Enter(Me)

    End Sub

    Private Sub chkStartDate_LostFocus(sender As Object, e As System.EventArgs)
        LostFocusColor()
    End Sub

    Private Sub chkEndDate_GotFocus(sender As Object, e As System.EventArgs)
        FocusColor()
    End Sub

End Class
