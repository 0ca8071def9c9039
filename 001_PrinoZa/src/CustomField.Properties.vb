' Holds the property logic and helpers of a field control that shows a label and one of several
' editors: text box, combo box, checked list, check box or date picker. Most properties store a
' value in an n-prefixed backing field and then redraw through EditMode, UpdatePositionSize,
' UpdateEdit or ShowButton, but they do nothing while gPreloading is 1. Clone builds a copy with
' the reflection-based CloneControl and then copies the backing fields one by one. ResetFields
' puts an instance back to a blank state for reuse. SetFieldType fills the combo and checked list
' from a given list or from query result slot 6, which is read with SelQuery, slsGetRow and
' InputGet.
Partial Public Class CustomField
    Inherits UserControl


    ''' <summary>
    ''' Sets the caption and labelText together, so labelText always holds the text that Label1
    ''' shows.
    ''' </summary>
    Public Sub SetLabel(label As String)
        Label1.Text = label
        labelText = label
    End Sub

    ''' <summary>
    ''' Builds a new instance of the same runtime type and copies each property by a shared index
    ''' into the source and clone descriptor collections, so it relies on both collections listing
    ''' properties in the same order.
    ''' </summary>
    Private Function CloneControl(ByVal Ctrl As Control, ByVal Parent As Object) As Control
        'clones a control via relfection
        Try
            Dim ctrl_clone As Control


            ' This needs a public parameterless constructor; if creation fails, control goes to
            ' the outer Catch and Nothing is returned.
            ctrl_clone = Activator.CreateInstance(Ctrl.GetType())

            Dim src_props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Ctrl)
            Dim dest_props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(ctrl_clone)

            For i As Integer = 0 To src_props.Count - 1
                ' The clone gets the Parent argument rather than the source's parent, so a
                ' top-level clone made with Nothing starts detached and each cloned child attaches
                ' to the new control.
                If (src_props(i).Name = "Parent") Then
                    ctrl_clone.Parent = Parent
                    Continue For
                End If
                ' "Controls" is a collection and cannot be assigned. Each child is cloned
                ' recursively, with the new control as its parent, unless the new control's own
                ' constructor already made its children.
                If (src_props(i).Name = "Controls") Then
                    If Not Ctrl.Controls Is Nothing Then
                        'recursively copy over child controls (if any)
                        If ctrl_clone.Controls.Count = 0 Then
                            For Each child As Control In Ctrl.Controls
                                ctrl_clone.Controls.Add(CloneControl(child, ctrl_clone))
                            Next
                        End If

                    End If
                    Continue For
                End If

                ' Each remaining property is copied by value as returned. A property that fails to
                ' copy is skipped, and the rest are still copied.
                Try
                    dest_props(i).SetValue(ctrl_clone, src_props(i).GetValue(Ctrl))
                Catch
                End Try
            Next

            Return ctrl_clone
        Catch

            ' Any failure outside the per-property copy, such as a type that cannot be created,
            ' ends the whole clone with Nothing.
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns a copy of this field that holds the same state without running the property setters
    ''' again.
    ''' </summary>
    Public Function Clone() As CustomField
        Dim A As CustomField

        ' Passing Nothing leaves the clone without a parent, and the result is converted
        ' implicitly from Control to CustomField.
        A = CloneControl(Me, Nothing)

        ' The backing fields are assigned directly, which skips each setter's gPreloading check
        ' and its redraw calls such as EditMode and UpdatePositionSize.
        A.nMode = nMode
        A.nType = nType
        A.nIsFirst = nIsFirst
        A.nIsLast = nIsLast
        A.nIsEdit = nIsEdit
        A.nRightSide = nRightSide
        A.nSearch = nSearch
        A.nReadOnly = nReadOnly
        A.nDropDownSelectOnly = nDropDownSelectOnly
        A.nBackColor = nBackColor
        A.nID = nID
        A.nSummary = nSummary
        A.nValueVisible = nValueVisible
        A.nMandatory = nMandatory
        A.TotalCalcOrder = TotalCalcOrder
        A.nDelete = nDelete
        A.nQueryMode = nQueryMode
        A.nFormat = nFormat
        A.IsSetValue = IsSetValue
        A.nFType = nFType
        A.FieldName = FieldName
        A.AccessLevels = AccessLevels
        A.Confidential = Confidential
        A.Blank = Blank
        A.MultiLineSize = MultiLineSize
        A.nMultiline = nMultiline
        A.ClientFilter = ClientFilter
        A.PushDown = PushDown
        A.LabelT = LabelT
        A.PrevColor = PrevColor
        A.IsCurrency = IsCurrency
        A.IsRed = IsRed
        A.TimePressDelete = TimePressDelete

        Clone = A

    End Function
    ''' <summary>
    ''' On Error Resume Next lets every later reset run even if one step throws, for example when a
    ''' child control is missing.
    ''' </summary>
    Public Sub ResetFields()
        On Error Resume Next

        picButtons.SendToBack()

        indexImageItemSlected = -1
        IsRed = False
        IsCurrency = False
        Blank = False
        nMode = 0
        nType = ""
        nIsFirst = False
        nIsLast = False
        nIsEdit = False
        nRightSide = False
        nSearch = False
        nReadOnly = False
        ' The marker is hidden directly because the Mandatory setter does nothing while
        ' gPreloading is 1 and only touches lblMandatory when gEditMode is 0.
        lblMandatory.Visible = False
        Mandatory = False

        nID = 0
        nSummary = False
        nValueVisible = True
        nMandatory = False
        TotalCalcOrder = 0
        nDelete = 0
        nQueryMode = 0
        nFormat = ""
        nFType = ""
        txtEdit.AcceptsReturn = False
        PanelMinMax.Visible = False
        ' Hides buttons 3 and 1; button 3 is the same one the Delete setter shows for a positive
        ' value.
        ShowButton(3, False, 0)
        ShowButton(1, False, 0)

        cmbEdit.Visible = False
        CheckedListBox1.Visible = False
        txtEdit.Visible = False
        chkEdit.Visible = False
        dateEdit.Visible = False
        Label1.AutoSize = True
        cmbEdit.Items.Clear()
        cmbEdit.Text = ""
        txtEdit.Text = ""

        ' A single-space custom format makes the picker show nothing, so the Value of now set next
        ' stays hidden until a format is applied.
        dateEdit.CustomFormat = " "
        dateEdit.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        dateEdit.Value = Date.Now
        chkEdit.CheckState = CheckState.Unchecked

        Label1.Text = "Label"
        chkEdit.CheckState = CheckState.Unchecked

        Me.BackColor = Color.Transparent
        picButtons.BackColor = Me.BackColor
        nBackColor = Color.Transparent


        chkEdit.ThreeState = False
        nDropDownSelectOnly = False
        ' This goes through the Multiline property, which has no gPreloading check, so the text
        ' box always returns to 22 pixels and 50 characters and the layout is recomputed.
        Multiline = False
        PanelDate.Visible = False
        picButtons.Image = Nothing


    End Sub

    ''' <summary>
    ''' A positive value shows button 3, hides button 4 and refreshes the editor; zero or a negative
    ''' value shows button 4 and hides button 3 instead.
    ''' </summary>
    Public Property Delete As Integer
        Get
            On Error Resume Next
            Delete = nDelete
        End Get
        Set(value As Integer)
            On Error Resume Next
            ' Every setter in this class except Multiline follows this guard: while gPreloading is
            ' 1, the new value is thrown away and the backing field keeps its old value.
            If gPreloading = 1 Then
                Exit Property
            End If
            nDelete = value
            If nDelete > 0 Then
                ShowButton(3, True, 0)
                ShowButton(4, False, 0)

                UpdateEdit()
            Else
                ShowButton(3, False, 0)
                ShowButton(4, True, 0)

            End If


        End Set
    End Property

    Public Property ID As Integer
        Get
            On Error Resume Next
            ID = nID
        End Get
        Set(value As Integer)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nID = value

        End Set
    End Property

    ''' <summary>
    ''' Sets only dateEdit: the exact, case-sensitive format "Time" gives 12-hour hh:mm with AM/PM
    ''' and spin buttons, and any other format gives a short date with a drop-down calendar.
    ''' </summary>
    Sub UpdateDateFormatEditMode()
        On Error Resume Next

        If nFormat = "Time" Then
            dateEdit.CustomFormat = "hh:mm  tt"
            dateEdit.Format = DateTimePickerFormat.Custom
            dateEdit.ShowUpDown = True

        Else

            dateEdit.CustomFormat = ""
            dateEdit.Format = DateTimePickerFormat.Short
            dateEdit.ShowUpDown = False

        End If

    End Sub

    ''' <summary>
    ''' For "Time", sets dateEdit, StartDate and EndDate to the time display; for any other format
    ''' it sets only StartDate and EndDate back to short dates.
    ''' </summary>
    Sub UpdateDateFormat()
        On Error Resume Next

        If nFormat = "Time" Then
            dateEdit.CustomFormat = "hh:mm  tt"
            dateEdit.Format = DateTimePickerFormat.Custom
            dateEdit.ShowUpDown = True
            StartDate.CustomFormat = "hh:mm  tt"
            StartDate.Format = DateTimePickerFormat.Custom
            StartDate.ShowUpDown = True
            EndDate.CustomFormat = "hh:mm  tt"
            EndDate.Format = DateTimePickerFormat.Custom
            EndDate.ShowUpDown = True

        Else
            StartDate.CustomFormat = ""
            StartDate.Format = DateTimePickerFormat.Short
            StartDate.ShowUpDown = False
            EndDate.CustomFormat = ""
            EndDate.Format = DateTimePickerFormat.Short
            EndDate.ShowUpDown = False

        End If

    End Sub

    Public Property FieldFormat As String
        Get
            On Error Resume Next
            FieldFormat = nFormat
        End Get
        Set(value As String)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nFormat = value

            ' The pickers are reformatted as soon as the format changes.
            UpdateDateFormat()

        End Set
    End Property

    ''' <summary>
    ''' Stores FT and, for four known type names, clears both lists and refills them with the same
    ''' items in the same order; any other name leaves the lists as they are.
    ''' </summary>
    Public Sub SetFieldType(FT As String, ResList As List(Of String), ResCount As Integer)
        On Error Resume Next

        nFType = FT


        If nFType = "Resource" Then

            cmbEdit.Items.Clear()
            CheckedListBox1.Items.Clear()
            Dim J As Integer

            Dim R As String
            ' The loop is bounded by ResCount, not by ResList.Count; a ResCount of 0 leaves both
            ' lists empty.
            For J = 0 To ResCount - 1
                R = ResList(J)
                cmbEdit.Items.Add(R)
                CheckedListBox1.Items.Add(R)
            Next
        ElseIf nFType = "List User" Then
            cmbEdit.Items.Clear()
            CheckedListBox1.Items.Clear()


            Dim R As String
            ' Reads the employee rows through slot 6 and adds each display name, skipping the row
            ' whose username is "admin999".
            SelQuery("SELECT * FROM temployee", 6, 0, True)
            Do While slsGetRow(6)
                If InputGet("username", 2, False, 6) <> "admin999" Then
                    R = InputGet("displayname", 2, False, 6)
                    cmbEdit.Items.Add(R)
                    CheckedListBox1.Items.Add(R)
                End If

            Loop


        ElseIf nFType = "List Organization" Then
            cmbEdit.Items.Clear()
            CheckedListBox1.Items.Clear()
            Dim R As String
            Dim mainField As String
            Dim N As Integer
            ' GetOrgMainField is given N, and N then goes to InputGet along with the returned
            ' field name; if the name is empty, both lists stay cleared.
            mainField = GetOrgMainField(N)

            If Len(mainField) > 0 Then

                SelQuery("SELECT * FROM tclientdetails WHERE client_type='2'", 6, 0, True)
                Do While slsGetRow(6)
                    R = InputGet(mainField, N, False, 6)
                    cmbEdit.Items.Add(R)
                    CheckedListBox1.Items.Add(R)
                Loop

            End If

        ElseIf nFType = "List Employee" Then
            cmbEdit.Items.Clear()
            CheckedListBox1.Items.Clear()
            Dim R As String
            Dim N1 As Integer
            Dim fieldname1 As String
            fieldname1 = GetFieldOfType("FirstName", N1)

            Dim N2 As Integer
            Dim fieldname2 As String
            fieldname2 = GetFieldOfType("LastName", N2)

            ' Both name fields must be found. Each row with client_type 3 becomes "First Last",
            ' trimmed, so a missing part leaves no stray space, for example "Ann" and "" give
            ' "Ann".
            If Len(fieldname1) > 0 And Len(fieldname2) > 0 Then
                SelQuery("SELECT * FROM tclientdetails WHERE client_type='3'", 6, 0, True)
                Do While slsGetRow(6)
                    R = Trim(InputGet(fieldname1, N1, False, 6) & " " & InputGet(fieldname2, N2, False, 6))
                    cmbEdit.Items.Add(R)
                    CheckedListBox1.Items.Add(R)
                Loop

            End If


        End If




    End Sub

    Public Property Type As String
        Get
            On Error Resume Next
            Type = nType
        End Get
        Set(value As String)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nType = value
            ' For a Date field whose combo text is empty, the picker is blanked with the
            ' single-space format.
            If nType = "Date" Then
                If Len(cmbEdit.Text) = 0 Then
                    dateEdit.CustomFormat = " "
                    dateEdit.Format = System.Windows.Forms.DateTimePickerFormat.Custom
                End If
            End If
            ' "Click to Edit List" is stored as "Drop Down Menu", so the getter never returns the
            ' first name.
            If nType = "Click to Edit List" Then
                nType = "Drop Down Menu"
            End If
            ' In edit mode the combo box shows the type name itself instead of a value.
            If gEditMode = 1 Then
                cmbEdit.Text = nType
            End If

        End Set
    End Property

    ''' <summary>
    ''' Only for the "Name" format, it capitalizes the first character and each character after a
    ''' space and leaves the rest unchanged, for example "ann o'neil" becomes "Ann O'neil". Sender
    ''' is late-bound, so it must have Text and SelectionStart.
    ''' </summary>
    Public Sub FormatString(Sender As Object)
        On Error Resume Next

        Dim PrevPos As Integer
        PrevPos = Sender.SelectionStart
        Dim str As String
        If nFormat = "Name" Then
            str = ""
            Dim ixc As Object
            For ixc = 0 To Sender.Text.Length - 1
                If ixc = 0 Then
                    str = UCase(Sender.Text.Chars(ixc))
                ElseIf Sender.Text.Chars(ixc - 1) = " " Then
                    str = str + UCase(Sender.Text.Chars(ixc))
                Else
                    str = str + Sender.Text.Chars(ixc)

                End If

            Next

            Sender.Text = str
            ' Replacing Text moves the caret, so it is put back where it was.
            Sender.SelectionStart = PrevPos


        End If

    End Sub

    Public Property Multiline As Boolean
        Get
            On Error Resume Next
            Multiline = nMultiline
        End Get
        Set(value As Boolean)
            On Error Resume Next
            nMultiline = value

            txtEdit.Multiline = value
            If value Then
                Dim nscale As Double
                ' The length limit grows in step with the size: 512 characters per 110, with 110
                ' as the floor. For example, a MultiLineSize of 220 gives 1024, and any value up
                ' to 110 gives 512. The height is never less than 40.
                nscale = Math.Max(MultiLineSize, 110) / 110 * 512
                txtEdit.Height = Math.Max(MultiLineSize, 40)
                txtEdit.MaxLength = nscale
                txtEdit.AcceptsReturn = True
                CheckedListBox1.Height = txtEdit.Height

            Else
                ' A single-line field uses a 22-pixel height and a 50-character limit, and the
                ' checked list matches the text box height in both branches.
                txtEdit.Height = 22
                txtEdit.MaxLength = 50
                txtEdit.AcceptsReturn = False
                CheckedListBox1.Height = txtEdit.Height
            End If
            UpdatePositionSize()

        End Set
    End Property

    ''' <summary>
    ''' Button 4 is shown in state 1 only while UpdateEdit runs; it is then set back to 0 and
    ''' redrawn before EditMode applies the new mode.
    ''' </summary>
    Public Property IsEdit As Integer
        Get
            On Error Resume Next
            IsEdit = nIsEdit
        End Get
        Set(value As Integer)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nIsEdit = value

            button_image_list(4).state = 1
            UpdateButtons()


            UpdateEdit()

            button_image_list(4).state = 0
            UpdateButtons()
            EditMode()
        End Set
    End Property

    Public Property Mode As Integer
        Get
            On Error Resume Next
            Mode = nMode
        End Get
        Set(value As Integer)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nMode = value
            EditMode()
        End Set
    End Property


    Public Property ValueReadOnly As Boolean
        Get
            On Error Resume Next
            ValueReadOnly = nReadOnly
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nReadOnly = value
            EditMode()
        End Set
    End Property


    Public Property Mandatory As Boolean
        Get
            On Error Resume Next
            Mandatory = nMandatory
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nMandatory = value
            ' Outside edit mode the asterisk marker follows the flag; in edit mode only the flag
            ' is stored.
            If gEditMode = 0 Then
                lblMandatory.Visible = value
            End If
        End Set
    End Property


    Public Property ValueVisible As Boolean
        Get
            On Error Resume Next
            ValueVisible = nValueVisible
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nValueVisible = value
            ' Hiding masks both editors with asterisks, hides the date picker and check box, and
            ' forces read-only through the ValueReadOnly setter, which runs EditMode. Setting the
            ' value back to True does not undo any of this here.
            If Not value Then

                txtEdit.Text = "**********"
                cmbEdit.Text = "**********"
                dateEdit.Visible = False
                chkEdit.Visible = False
                ValueReadOnly = True

            End If
        End Set
    End Property

    Public Property Summary As Boolean
        Get
            On Error Resume Next
            Summary = nSummary
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nSummary = value
            EditMode()
        End Set
    End Property

    Public Property RightSide As Boolean
        Get
            On Error Resume Next
            RightSide = nRightSide
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nRightSide = value
            ' While gNoUodateGroup is True, the side is recorded but the layout is not recomputed.
            If gNoUodateGroup = True Then Exit Property
            UpdatePositionSize()

        End Set
    End Property

    Public Property Search As Boolean
        Get
            On Error Resume Next
            Search = nSearch
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nSearch = value
            ' In search mode the check box gets a third, indeterminate state so it can stand for
            ' "no condition". Turning search off leaves ThreeState on; ResetFields is what clears
            ' it.
            If nSearch Then
                chkEdit.ThreeState = True
                chkEdit.CheckState = CheckState.Indeterminate

            End If
            EditMode()

        End Set
    End Property

    Public Property IsFirst As Boolean
        Get
            On Error Resume Next
            IsFirst = nIsFirst
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            nIsFirst = value
            UpdatePositionSize()

        End Set
    End Property

    Public Property IsLast As Boolean
        Get
            On Error Resume Next
            IsLast = nIsLast
        End Get
        Set(value As Boolean)
            On Error Resume Next
            If gPreloading = 1 Then
                Exit Property
            End If
            ' Being last changes both the layout and the edit mode, so both are refreshed.
            nIsLast = value
            UpdatePositionSize()
            EditMode()

        End Set
    End Property


    ''' <summary>
    ''' Sets the state of button 4 directly and redraws it, with no gPreloading check.
    ''' </summary>
    Public Sub UpdateEditButton(state As Integer)
        button_image_list(4).state = state
        UpdateButtons()
    End Sub


End Class
