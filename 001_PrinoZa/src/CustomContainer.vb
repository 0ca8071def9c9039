''' <summary>
''' A user control that hosts a form-designer surface (CustomForm1) with a vertical scroll bar, a
''' field-settings panel (pnlSettings) and an editor for drop-down items (lvDropDown). Its FormName,
''' ID and FormType properties pass through to CustomForm1. Load fills the type and format combos
''' and hides the panel and list. ReclacSize then sets the scroll range, and updateScroll moves the
''' form, panel and list to match the bar; Reposition and ScrollWheel move the bar first and then
''' call updateScroll. Changes to either combo go through CorrectCombo, which enforces type and
''' format pairings and resizes the settings panel, while sindex carries the selected list row
''' between the list's event handlers.
''' </summary>
Public Class CustomContainer
    Private nFormName As String
    Private nFormType As Integer
    Private nID As Long
    ''' <summary>
    ''' Holds the mouse-down X position in lvDropDown, which MouseUp reads to tell whether the press
    ''' landed in the second column; the first column is 280 px wide.
    ''' </summary>
    Private kX As Integer
    ''' <summary>
    ''' Index of the selected row in lvDropDown, or -1 when none is selected; it is set by
    ''' SelectedIndexChanged, reset by RestDropDownList, and used as the target of delete and
    ''' insert.
    ''' </summary>
    Private sindex As Integer = -1
    ''' <summary>
    ''' Compared against literal field-type names in UpdatePanel to choose which settings are
    ''' enabled; a value matching none of them leaves every control as it was.
    ''' </summary>
    Public FieldType As String
    Public Sub InitFormCode()
        CustomForm1.InitFormCode()
    End Sub

    Public Property FormName() As String
        Get
            On Error Resume Next
            ' The value is read from CustomForm1 rather than from nFormName, so the two can
            ' differ; if the read fails, On Error Resume Next leaves the result at its default.
            FormName = CustomForm1.FormName
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            nFormName = Value
            CustomForm1.FormName = nFormName
        End Set
    End Property
    Public Property ID() As Long
        Get
            On Error Resume Next
            ID = CustomForm1.ID
        End Get
        Set(ByVal Value As Long)
            On Error Resume Next
            nID = Value
            CustomForm1.ID = nID
        End Set
    End Property

    Public Property FormType() As Integer
        Get
            On Error Resume Next
            ' The FormType of CustomForm1 is converted with CInt; a failed conversion is skipped
            ' and the property returns 0.
            FormType = CInt(CustomForm1.FormType)
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next
            nFormType = Value
            CustomForm1.FormType = nFormType
        End Set
    End Property

    ''' <summary>
    ''' Resets lvDropDown to an empty two-column list with hidden headers.
    ''' </summary>
    Public Sub RestDropDownList()
        On Error Resume Next
        With lvDropDown
            ' ListView.Clear removes columns as well as items, so the two columns added below do
            ' not pile up on repeated calls, and sindex must be reset because the old indices no
            ' longer exist.
            .Clear()
            sindex = -1
            .FullRowSelect = True
            .GridLines = True

            .LabelEdit = True

            .View = View.Details
            .Columns.Add("", 280)
            ' The narrow second column holds the "X" cell; MouseUp treats a press past x = 280 as
            ' a click on it.
            .Columns.Add("", 40)
            .HeaderStyle = ColumnHeaderStyle.None
        End With

    End Sub

    Private Sub CustomContainer_GotFocus(sender As System.Object, e As System.EventArgs) Handles MyBase.GotFocus


    End Sub

    Private Sub CustomContainer_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        RestDropDownList()
        ' The developer field and its label appear only when gOfficial is 1.
        If gOfficial = 1 Then
            txtDeveloper.Visible = True
            lblDev.Visible = True
        Else
            txtDeveloper.Visible = False
            lblDev.Visible = False
        End If
        If gOfficial = 1 And gEditMode = 1 Then

        End If
        VScrollBar1.Value = 0
        cmbType.Items.Clear()
        cmbType.Items.Add("None")
        ' Contact and address field types are offered only when gOfficial is 1; the three list
        ' types that follow are always offered.
        If gOfficial = 1 Then
            cmbType.Items.Add("Organization")
            cmbType.Items.Add("Title")
            cmbType.Items.Add("FirstName")
            cmbType.Items.Add("MiddleName")
            cmbType.Items.Add("LastName")
            cmbType.Items.Add("Department")
            cmbType.Items.Add("JobTitle")
            cmbType.Items.Add("AddressBuildingName")
            cmbType.Items.Add("AddressStreet")
            cmbType.Items.Add("AddressSuburb")
            cmbType.Items.Add("AddressPostcode")
            cmbType.Items.Add("AddressState")
            cmbType.Items.Add("AddressCountry")
            cmbType.Items.Add("AddressGroup")
            cmbType.Items.Add("PAddressBuildingName")
            cmbType.Items.Add("PAddressStreet")
            cmbType.Items.Add("PAddressSuburb")
            cmbType.Items.Add("PAddressPostcode")
            cmbType.Items.Add("PAddressState")
            cmbType.Items.Add("PAddressCountry")
            cmbType.Items.Add("PAddressGroup")
            cmbType.Items.Add("HomePhone")
            cmbType.Items.Add("WorkPhone")
            cmbType.Items.Add("Mobile")
            cmbType.Items.Add("Fax")
            cmbType.Items.Add("Email")
            cmbType.Items.Add("Website")
            cmbType.Items.Add("Date Of Birth")

        End If
        cmbType.Items.Add("List Organization")
        cmbType.Items.Add("List User")
        cmbType.Items.Add("List Employee")
        ' FormType is read through CustomForm1, so the accounting types appear only when the
        ' hosted form already has a type above 1.
        If FormType > 1 Then
            cmbType.Items.Add("Resource")
            cmbType.Items.Add("Debit")
            cmbType.Items.Add("Credit")
            cmbType.Items.Add("Quantity In")
            cmbType.Items.Add("Quantity Out")
            cmbType.Items.Add("Invoice Number")
        End If
        cmbType.AutoCompleteMode = Windows.Forms.AutoCompleteMode.Append
        cmbType.DropDownStyle = ComboBoxStyle.DropDownList
        cmbType.AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
        ' With DropDownList style, an empty Text leaves no item selected until the user picks one.
        cmbType.Text = ""

        cmbFormat.Items.Clear()
        cmbFormat.Items.Add("Name")
        cmbFormat.Items.Add("Alphanumeric")
        cmbFormat.Items.Add("Numeric")
        cmbFormat.Items.Add("Decimal")
        cmbFormat.Items.Add("Total")
        cmbFormat.Items.Add("Date")
        cmbFormat.Items.Add("Time")
        cmbFormat.Items.Add("Voucher/Cheque")
        cmbFormat.AutoCompleteMode = Windows.Forms.AutoCompleteMode.Append
        cmbFormat.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFormat.AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
        cmbFormat.Text = ""
        pnlSettings.Visible = False
        lvDropDown.Visible = False
        VScrollBar1.Value = 0
        ' Resets the bar and aligns the form to it before any sizing call runs.
        updateScroll()
    End Sub
    Public Sub ReclacSize(Optional ByVal Extra As Boolean = False)
        On Error Resume Next
        ' The form is pinned to the left edge; only its Top moves with scrolling.
        CustomForm1.Left = 0
        Dim Offset As Integer = 0
        If (pnlSettings.Visible = True Or Extra = True) Then
            Offset = pnlSettings.Height
        End If
        ' CustomForm1 is resized first so that the Height compared below is current.
        CustomForm1.UpdateSize()
        ' Offset reserves room for the settings panel below the form. Extra lets a caller reserve
        ' it before the panel is shown. The overflow becomes the reachable scroll range. For example, a form
        ' of 900 with a panel of 370 in a container of 709 lets the bar reach 561.
        If CustomForm1.Height + Offset > Me.Height Or (VScrollBar1.Value <> 0 And CustomForm1.Height + Offset - Me.Height > 0) Then
            VScrollBar1.Visible = True
            If CustomForm1.Height + Offset > Me.Height Then
                ' LargeChange - 1 is added because a scroll bar's highest reachable Value is
                ' Maximum - LargeChange + 1, which makes the reachable top equal to the overflow.
                VScrollBar1.Maximum = CustomForm1.Height + Offset - Me.Height + VScrollBar1.LargeChange - 1
            End If
            VScrollBar1.Minimum = 0
        Else
            ' When everything fits, the bar is hidden and reset to 0, and the form is moved back
            ' to the top.
            VScrollBar1.Visible = False
            VScrollBar1.Maximum = VScrollBar1.LargeChange - 1
            VScrollBar1.Value = 0
            updateScroll()
        End If
        ' The form is narrowed by the bar's width so that the bar does not cover its right edge.
        If VScrollBar1.Visible = True Then
            CustomForm1.Width = Me.Width - VScrollBar1.Width
        Else
            CustomForm1.Width = Me.Width
        End If
    End Sub

    Private Sub CustomContainer_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel

    End Sub

    Private Sub CustomContainer_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ReclacSize()
    End Sub

    ''' <summary>
    ''' Compares heights only and ignores the settings-panel offset that ReclacSize adds, so it can
    ''' report False while the bar is shown.
    ''' </summary>
    Public Function IsScroll()
        On Error Resume Next
        If Me.Height < CustomForm1.Height Then
            IsScroll = True
        Else
            IsScroll = False
        End If
    End Function
    ''' <summary>
    ''' Extra is passed on so that the scroll range already includes the settings panel before the
    ''' panel becomes visible.
    ''' </summary>
    Public Sub Reposition(Optional ByVal Extra As Boolean = False)
        On Error Resume Next
        ReclacSize(Extra)

        ' Scrolls so the current panel position sits 100 px below the top, clamped to 0 and the
        ' highest value the bar can reach. A position of 450 gives 350, and 60 gives 0.
        VScrollBar1.Value = Math.Min(Math.Max(CustomForm1.CurrentPosPanel - 100, 0), VScrollBar1.Maximum - VScrollBar1.LargeChange + 1)
        updateScroll()
    End Sub
    ''' <summary>
    ''' Moves the bar by Value, with positive values scrolling down, and clamps the result to the
    ''' reachable range. With Maximum 570 and LargeChange 10, the top is 561, so 550 + 20 gives 561;
    ''' with Minimum 0, 5 - 20 gives 0.
    ''' </summary>
    Public Sub ScrollWheel(ByVal Value As Integer)
        Try
            ' Nothing happens while the bar is hidden or when Value is 0, and any exception is
            ' swallowed.
            If VScrollBar1.Visible = True Then
                If Value > 0 Then
                    If VScrollBar1.Value + Value <= VScrollBar1.Maximum - VScrollBar1.LargeChange + 1 Then
                        VScrollBar1.Value += Value
                    Else
                        VScrollBar1.Value = VScrollBar1.Maximum - VScrollBar1.LargeChange + 1
                    End If
                End If
                If Value < 0 Then
                    If VScrollBar1.Value + Value >= VScrollBar1.Minimum Then
                        VScrollBar1.Value += Value
                    Else
                        VScrollBar1.Value = VScrollBar1.Minimum
                    End If
                End If
                updateScroll()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub updateScroll()
        On Error Resume Next
        ' The form is moved whenever its Top differs from the scroll position.
        If CustomForm1.Top <> 0 - VScrollBar1.Value Then
            CustomForm1.Top = 0 - VScrollBar1.Value
        End If
        ' The panel tracks the form's CurrentPosPanel shifted by the scroll amount, and it is
        ' moved only while shown.
        If pnlSettings.Visible = True Then
            pnlSettings.Top = CustomForm1.CurrentPosPanel - VScrollBar1.Value
        End If
        If lvDropDown.Visible = True Then
            ' This uses the form's actual Top rather than the scroll value.
            lvDropDown.Top = CustomForm1.CurrentPosPanel2 + CustomForm1.Top
        End If
    End Sub
    Private Sub VScrollBar1_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        On Error Resume Next
        updateScroll()
    End Sub
    Private Sub btnMath_Click(sender As System.Object, e As System.EventArgs) Handles btnMath.Click
        On Error Resume Next
        ' The math dialog receives the current field and its existing total expression; an empty
        ' expression or "0" opens the dialog blank.
        frmMath.This_CodeID = CustomForm1.CurrentField
        Dim TotalStr As String = CStr(CustomForm1.GetTotalStr())
        If Len(TotalStr) > 0 And TotalStr <> "0" Then
            frmMath.txtCalcString.Text = TotalStr
        Else
            frmMath.txtCalcString.Text = ""
        End If
        ' The dialog is shown modally with frmCustomForm as its owner.
        frmMath.ShowDialog(frmCustomForm)
    End Sub
    Private Sub pnlSettings_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlSettings.Paint

    End Sub
    Public Sub UpdatePanel()
        On Error Resume Next
        ' The client, organisation and employee options are available only when the hosted form's
        ' type is 1.
        If CustomForm1.FormType = 1 Then
            chkClient.Enabled = True
            chkOrganisation.Enabled = True
            chkEmployee.Enabled = True
        Else
            chkClient.Enabled = False
            chkOrganisation.Enabled = False
            chkEmployee.Enabled = False
        End If
        ' For each field type, every option it does not support is disabled and, in most branches,
        ' unchecked, so no inapplicable setting is left on.
        If FieldType = "Text Box" Then


            chkClientSummary.Enabled = True
            chkSearch.Enabled = True
            chkMandatory.Enabled = True
            chkUnique.Enabled = True
            chkDropDownFixed.Enabled = False
            chkDropDownFixed.Checked = False
            chkProtect.Enabled = True
            chkMultiLine.Enabled = True
            NumericUpDownMultiLine.Enabled = True
            cmbFormat.Enabled = True
            cmbType.Enabled = True


        ElseIf FieldType = "Drop Down Menu" Then


            chkClientSummary.Enabled = True
            chkSearch.Enabled = True
            chkMandatory.Enabled = True
            chkUnique.Enabled = True
            chkDropDownFixed.Enabled = True
            chkProtect.Enabled = True
            chkMultiLine.Enabled = False
            NumericUpDownMultiLine.Enabled = False
            chkMultiLine.Checked = False
            cmbFormat.Enabled = True
            cmbType.Enabled = True


        ElseIf FieldType = "Label" Or FieldType = "End Group" Then


            ' The combos are disabled before their Text is set, so the CorrectCombo run fired by
            ' that selection change exits at its first check.
            chkClientSummary.Enabled = False
            chkClientSummary.Checked = False
            chkSearch.Enabled = False
            chkSearch.Checked = False
            chkMandatory.Enabled = False
            chkMandatory.Checked = False
            chkUnique.Enabled = False
            chkUnique.Checked = False
            chkDropDownFixed.Enabled = False
            chkDropDownFixed.Checked = False
            chkProtect.Enabled = False
            chkProtect.Checked = False
            chkMultiLine.Enabled = False
            NumericUpDownMultiLine.Enabled = False
            chkMultiLine.Checked = False
            cmbFormat.Enabled = False
            cmbType.Enabled = False
            ' Labels and group ends are fixed to Alphanumeric with no type.
            cmbFormat.Text = "Alphanumeric"
            cmbType.Text = "None"

        ElseIf FieldType = "Date" Then


            chkClientSummary.Enabled = True
            chkSearch.Enabled = True
            chkMandatory.Enabled = True
            chkUnique.Enabled = False
            chkUnique.Checked = False
            chkDropDownFixed.Enabled = False
            chkDropDownFixed.Checked = False
            chkProtect.Enabled = True
            chkMultiLine.Enabled = False
            NumericUpDownMultiLine.Enabled = False
            chkMultiLine.Checked = False
            cmbFormat.Enabled = True
            cmbType.Enabled = True

        ElseIf FieldType = "Check Box" Or FieldType = "Start Group" Then


            chkClientSummary.Enabled = True
            chkSearch.Enabled = True
            chkMandatory.Enabled = False
            chkMandatory.Checked = False
            chkUnique.Enabled = False
            chkUnique.Checked = False
            chkDropDownFixed.Enabled = False
            chkDropDownFixed.Checked = False
            chkProtect.Enabled = True
            chkMultiLine.Enabled = False
            NumericUpDownMultiLine.Enabled = False

            cmbFormat.Enabled = False
            cmbType.Enabled = False
            ' Check boxes and group starts are fixed to Decimal with no type.
            cmbFormat.Text = "Decimal"
            cmbType.Text = "None"

        End If
    End Sub

    Private Sub pnlSettings_VisibleChanged(sender As Object, e As System.EventArgs) Handles pnlSettings.VisibleChanged
        On Error Resume Next
        ' Offset in ReclacSize depends on pnlSettings.Visible, so showing or hiding the panel must
        ' recompute the scroll range.
        ReclacSize()

    End Sub

    Private Sub lvDropDown_Click(sender As System.Object, e As System.EventArgs) Handles lvDropDown.Click

    End Sub

    Private Sub lvDropDown_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles lvDropDown.KeyDown
        On Error Resume Next
        ' Shift+Delete deletes the selected row after confirmation, Shift+Enter inserts a "New"
        ' row before the last row, and Shift+N inserts one directly after the selection, or at the
        ' top when sindex is -1.
        If e.Shift = True And e.KeyCode = Keys.Delete Then
            If MsgBox("Do you want to delete the dropdown list item?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                lvDropDown.Items.RemoveAt(sindex)
                Dim objitem As ListViewItem
                ' Clearing every selection leaves no row selected, so SelectedIndexChanged sets
                ' sindex back to -1 and a second delete cannot remove a neighbouring row.
                For Each objitem In lvDropDown.Items
                    objitem.Selected = False
                Next
            End If
        ElseIf e.Shift = True And e.KeyCode = Keys.Enter Then
            Dim objitem As New ListViewItem
            objitem.Text = "New"
            objitem.SubItems.Add("X")
            ' Inserting before the last row keeps the trailing row (the "[ADD TO LIST]" entry that
            ' SelectedIndexChanged also inserts above) at the bottom.
            lvDropDown.Items.Insert(lvDropDown.Items.Count - 1, objitem)
        ElseIf e.Shift = True And e.KeyCode = Keys.N Then
            Dim objitem As New ListViewItem
            objitem.Text = "New"
            objitem.SubItems.Add("X")
            lvDropDown.Items.Insert(sindex + 1, objitem)
        End If
    End Sub

    Private Sub lvDropDown_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvDropDown.MouseDown

        kX = e.X
    End Sub

    Private Sub lvDropDown_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvDropDown.MouseUp
        On Error Resume Next
        ' A release after a press past x = 280 falls in the 40 px "X" column, and it deletes only
        ' when a row is selected.
        If kX > 280 And sindex >= 0 Then

            If MsgBox("Do you want to delete the dropdown list item?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                lvDropDown.Items.RemoveAt(sindex)
                Dim objitem As ListViewItem
                For Each objitem In lvDropDown.Items
                    objitem.Selected = False
                Next
            End If

        End If
    End Sub

    Private Sub lvDropDown_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvDropDown.SelectedIndexChanged
        On Error Resume Next
        Dim sText As String = ""
        Dim row As ListView.SelectedIndexCollection

        row = lvDropDown.SelectedIndices
        sindex = -1
        Dim item As Integer
        ' When several rows are selected the last index wins; with none, sindex stays -1 and sText
        ' stays empty.
        For Each item In row
            sText = lvDropDown.Items(item).SubItems(0).Text
            sindex = item
        Next

        ' Selecting the add row inserts a "New" row just above it, so the add row stays last. For
        ' example, the rows A and [ADD TO LIST] become A, New and [ADD TO LIST].
        If sText = "[ADD TO LIST]" Then

            Dim objitem As New ListViewItem
            objitem.Text = "New"
            objitem.SubItems.Add("X")
            lvDropDown.Items.Insert(lvDropDown.Items.Count - 1, objitem)
        End If

    End Sub

    Private Sub grpSettingA_Enter(sender As System.Object, e As System.EventArgs) Handles grpSettingA.Enter

    End Sub

    Private Sub chkMultiLine_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMultiLine.CheckedChanged
        ' This and the NumericUpDown handler send the same pair, so a change to either control
        ' passes both the flag and the line count to the current field.
        CustomForm1.UpateCurrentMultiline(chkMultiLine.Checked, Convert.ToInt64(NumericUpDownMultiLine.Value))
    End Sub

    Private Sub GroupBox3_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox3.Enter

    End Sub
    Public Sub CorrectCombo()
        On Error Resume Next
        ' Label-like fields have both combos disabled, so no correction applies to them.
        If cmbFormat.Enabled = False And cmbType.Enabled = False Then
            Exit Sub
        End If
        ' These six types may appear only once per form; when FindFieldFormat returns True,
        ' another field already uses the chosen type, and the selection is reset to None.
        If cmbType.Text = "Debit" Or cmbType.Text = "Credit" Or cmbType.Text = "Quantity In" Or cmbType.Text = "Quantity Out" Or cmbType.Text = "Resource" Or cmbType.Text = "Invoice Number" Then
            Dim tFormatError As Boolean = CustomForm1.FindFieldFormat(cmbType.Text)
            If tFormatError = True Then
                MsgBox("There is already a " & cmbType.Text & " Field in this form.")
                cmbType.Text = "None"
            End If
        End If

        ' Amount and quantity types require a numeric format, so any format other than Decimal or
        ' Total becomes Decimal. For example, Debit with Name becomes Debit with Decimal.
        If cmbType.Text = "Debit" Or cmbType.Text = "Credit" Or cmbType.Text = "Quantity In" Or cmbType.Text = "Quantity Out" Then
            If cmbFormat.Text <> "Decimal" And cmbFormat.Text <> "Total" Then
                ' Setting Text on a DropDownList combo changes its selection and fires
                ' SelectedIndexChanged, which runs CorrectCombo again; that nested run finds the
                ' pair already valid and changes nothing further.
                cmbFormat.Text = "Decimal"
            End If
        End If

        If cmbType.Text = "Invoice Number" Then
            cmbFormat.Text = "Voucher/Cheque"
        End If
        Dim CurrentFormat As String = CStr(CustomForm1.GetCurrentFormat())
        If CurrentFormat.Length > 0 Then
            If CurrentFormat = "Decimal" Or CurrentFormat = "Total" Or CurrentFormat = "Date" Or CurrentFormat = "Time" Or CurrentFormat = "Voucher/Cheque" Then

            End If
            If cmbFormat.Text = "Decimal" Or cmbFormat.Text = "Total" Or cmbFormat.Text = "Date" Or cmbFormat.Text = "Time" Or cmbFormat.Text = "Voucher/Cheque" Then

            End If

        End If

        CustomForm1.UpdateFormat()
        ' Resource and the three list types always become fixed drop-down menus on the hosted
        ' form.
        If cmbType.Text = "Resource" Or cmbType.Text = "List User" Or cmbType.Text = "List Organization" Or cmbType.Text = "List Employee" Then
            chkDropDownFixed.Checked = True
            CustomForm1.SetCurrentFieldType("Drop Down Menu")
        End If
        ' The panel grows to reveal btnMath only for Total; otherwise it ends just below cmbType.
        If cmbFormat.Text = "Total" Then
            btnMath.Visible = True
            pnlSettings.Height = grpSettingA.Height + btnMath.Bottom + 10
        Else
            btnMath.Visible = False
            pnlSettings.Height = grpSettingA.Height + cmbType.Bottom + 10
        End If
        ' GroupBox3 fills the panel height left below grpSettingA.
        GroupBox3.Height = pnlSettings.Height - grpSettingA.Height
    End Sub
    Private Sub cmbType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        On Error Resume Next
        ' Either combo change runs the same correction, so type and format are checked together
        ' whichever one the user edits.
        CorrectCombo()
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        On Error Resume Next
        CorrectCombo()
    End Sub

    Private Sub CustomForm1_Load(sender As System.Object, e As System.EventArgs) Handles CustomForm1.Load

    End Sub

    Private Sub CustomForm1_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles CustomForm1.MouseWheel

    End Sub

    Private Sub NumericUpDownMultiLine_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDownMultiLine.ValueChanged
        CustomForm1.UpateCurrentMultiline(chkMultiLine.Checked, Convert.ToInt64(NumericUpDownMultiLine.Value))
    End Sub
End Class
