' Lays out and drives one field of a form as a user control: a caption (Label1, or txtLabel while
' its text is edited), one input control picked by nType, a strip of drawn buttons, and border
' lines. A resize runs FieldResize, which calls UpdatePositionSize, which calls
' UpdateLabelPosWidth first; then UpdateLines redraws the borders against the new size. The
' caption layout sets PushDown and the input tops, and the height is then worked out from those.
' gEditMode, nType and the spans in button_image_list are shared by every step. Clicks on
' picButtons are turned into events or edit toggles by checking those spans.
Partial Public Class CustomField
    Inherits System.Windows.Forms.UserControl

    Public Function CharCount(ByVal OrigString As String, _
     ByVal Chars As String, _
     Optional ByVal CaseSensitive As Boolean = False) As Long
        ' Any run-time error is skipped, so a failure leaves the count reached so far, or 0.
        On Error Resume Next
        Dim lngLenOrig As Long
        Dim lngLenChar As Long
        Dim lngNumOccurs As Long
        Dim lngCtr As Long
        Dim strPart As String
        Dim varCompare As Byte
        Dim lngMax As Long
        Select Case OrigString
            Case ""
                ' Return a 0.
                CharCount = 0
                Exit Function
        End Select
        lngLenOrig = Len(OrigString)
        lngLenChar = Len(Chars)
        ' The last position where a whole copy of Chars still fits; if Chars is longer than
        ' OrigString this is 0 or less and the loop does not run.
        lngMax = lngLenOrig - lngLenChar + 1
        ' Text compare ignores case, which is the default; binary compare matches exact
        ' characters.
        varCompare = IIf(CaseSensitive, _
         vbBinaryCompare, vbTextCompare)
        ' Each start position is tested, so overlapping matches all count: "aaa" with "aa" gives
        ' lngMax 2, and positions 1 and 2 both match, so the result is 2.
        For lngCtr = 1 To lngMax
            strPart = Mid(OrigString, lngCtr, lngLenChar)
            If StrComp(strPart, Chars, varCompare) = 0 Then
                lngNumOccurs = lngNumOccurs + 1
            End If
        Next lngCtr
        CharCount = lngNumOccurs
    End Function
    Public Function MeasureLabelHeight(ByVal text As String, ByVal font As Font, ByVal maxWid As Integer)
        On Error Resume Next
        ' Make a Form and a Graphics object to use for measuring.
        Dim frm As Form = New Form
        ' The graphics of this control are used for measuring, so the result follows this
        ' control's device and scaling.
        Dim gr As Graphics = Me.CreateGraphics()

        ' Make a StringFormat object.
        Dim string_format As StringFormat = New StringFormat()

        ' Create a Region array with one Region.
        Dim bounds As RectangleF = New RectangleF( _
            0, 0, maxWid, 10000)
        ' A single range over the whole text means the first region returned is the box of all the
        ' wrapped text.
        Dim character_ranges() As CharacterRange = _
            {New CharacterRange(0, text.Length)}
        Dim regions(0 To 1) As Region
        regions(0) = New Region()
        regions(1) = New Region()

        string_format.SetMeasurableCharacterRanges(character_ranges)
        regions(0).Dispose()
        regions(1).Dispose()

        ' Measure.
        regions = gr.MeasureCharacterRanges(text, _
            font, bounds, string_format)

        If regions.Length > 0 Then
            bounds = regions(0).GetBounds(gr)
        Else
            ' With no region the height falls back to 23 from top 0, so the result is 24.
            bounds.Height = 23
        End If
        For Each rgn As Region In regions
            rgn.Dispose()
        Next
        string_format.Dispose()
        gr.Dispose()
        frm.Dispose()
        ' The return type is undeclared, so callers receive an Object; UpdateLabelPosWidth
        ' converts it to Integer.
        Return bounds.Bottom + 1.0
    End Function
    Private Sub UpdateLabelPosWidth()
        On Error Resume Next
        Dim ckecklist As Boolean
        ' The input column starts at this fraction of the width: 0.3 of it, or 0.4 when gEditMode
        ' is 0.
        Dim moveLabelRight As Single = 0.3
        Dim Multiline = False
        If gEditMode = 0 Then
            moveLabelRight = 0.4
        End If
        Dim TopEdit As Integer
        TopEdit = cmbEdit.Top
        Dim LabelLeft As Integer
        Dim WidthEnd As Integer
        WidthEnd = 30
        If nType = "Start Group" Then
            LabelLeft = 0
            ckecklist = True
            WidthEnd = 60
        Else
            ' Right-aligns the caption 5 pixels before the input column: Width 400 in mode 0 with
            ' Label1.Width 100 gives 400*0.4-100-5 = 55.
            LabelLeft = Width * moveLabelRight - Label1.Width - 5
        End If
        If InStr(Label1.Text, vbNewLine) > 0 Then Multiline = True

        ' A caption that would start within 15 pixels of the edge moves to its own row. Start
        ' Group always has LabelLeft 0, so it always takes this branch.
        If nType = "Label" Or LabelLeft < 15 Or Multiline Then 'Label take whole top row now
            Dim moveLabelright2 = False
            ' If txtLabel was not yet at the full-row position, its caret is moved to the end of
            ' the text after the switch.
            If txtLabel.Left = 15 Then moveLabelright2 = True
            If nType = "Start Group" Then
                Label1.Left = chkEdit.Right + 5
            ElseIf nType = "Image Menu" And gEditMode = 0 Then
                Label1.Left = picButtons.Left
            Else
                Label1.Left = 15
            End If
            txtLabel.Left = 15
            Dim lblGraphics As Graphics = Label1.CreateGraphics()
            lblGraphics.Dispose()
            Dim layout As SizeF
            layout = New SizeF
            layout.Width = Width - WidthEnd
            layout.Height = 0
            ' The height is measured against the same width that Label1 gets below, using the font
            ' of LabelT.
            Dim labelHeight As Integer = MeasureLabelHeight(Label1.Text, LabelT.Font, Width - WidthEnd)

            Label1.AutoSize = False
            Label1.Height = labelHeight
            Label1.Width = Width - WidthEnd
            Label1.SendToBack()
            txtLabel.Width = Label1.Width

            txtLabel.Multiline = True

            txtLabel.Height = Label1.Height
            Label1.Top = 5
            txtLabel.Top = 5
            ' Every input control moves to 5 pixels under the caption. For Start Group only the
            ' check box stays on the caption row, to the left of the caption.
            PushDown = Label1.Top + Label1.Height + 5
            cmbEdit.Top = PushDown
            txtEdit.Top = PushDown
            CheckedListBox1.Top = PushDown
            If ckecklist = False Then
                chkEdit.Top = PushDown
            Else
                chkEdit.Top = txtLabel.Top
            End If
            dateEdit.Top = PushDown
            If moveLabelright2 = False Then txtLabel.SelectionStart = txtLabel.Text.Length
        Else
            txtLabel.Left = Label1.Left
            txtLabel.Width = Label1.Width
            ' txtLabel is kept at least 20 wide so it can still be edited; the left edge is then
            ' worked out again from that width.
            If txtLabel.Width < 20 Then
                txtLabel.Width = 20
                LabelLeft = Width * moveLabelRight - txtLabel.Width - 5
            End If
            ' Only a small width can push the left edge under 10; the caption then goes on top and
            ' the inputs are moved below it.
            If LabelLeft < 10 Then
                txtLabel.Left = 10
                Label1.Left = 10
                Label1.Top = 5
                txtLabel.Top = 5
                PushDown = Label1.Top + Label1.Height + 5
            Else
                ' Otherwise the caption and the inputs share one row, 5 pixels from the top.
                PushDown = 5
                Label1.Top = cmbEdit.Top
                txtLabel.Top = cmbEdit.Top
                txtLabel.Left = LabelLeft
                Label1.Left = LabelLeft
            End If
            If nType = "Image Menu" And gEditMode = 0 Then
                Label1.Left = picButtons.Left
            End If
            cmbEdit.Top = PushDown
            txtEdit.Top = PushDown
            CheckedListBox1.Top = PushDown

            If ckecklist = False Then
                chkEdit.Top = PushDown
            Else
                chkEdit.Top = txtLabel.Top
            End If
            dateEdit.Top = PushDown
            txtLabel.Height = Label1.Height
            txtLabel.Multiline = False

        End If
    End Sub
    Public Sub UpdatePositionSize()
        On Error Resume Next
        ' A set gNoUodateGroup stops any layout, as it does in the Resize handler.
        If gNoUodateGroup Then Exit Sub
        Dim labelLeft As Single = 0.3
        If gEditMode = 0 Then labelLeft = 0.4

        ' The caption runs first because it sets the input tops, and the height below is computed
        ' from them.
        UpdateLabelPosWidth()

        cmbEdit.Left = CInt(Width * labelLeft)
        CheckedListBox1.Left = cmbEdit.Left
        If gEditMode = 1 Then
            ' In edit mode 1 the input is narrowed by the span of button 4 plus 90 pixels, leaving
            ' room for the design buttons. In mode 0, Width 400 gives left 160 and width
            ' 400*0.6-40 = 200.
            cmbEdit.Width = Width * (1.0 - labelLeft) - (button_image_list(4).xEnd - button_image_list(4).xStart + 90)
        Else
            cmbEdit.Width = Width * (1.0 - labelLeft) - (40)
        End If
        CheckedListBox1.Width = cmbEdit.Width
        txtEdit.Left = cmbEdit.Left
        txtEdit.Width = cmbEdit.Width
        If nType = "Start Group" Then
            chkEdit.Left = 15
        Else
            chkEdit.Left = cmbEdit.Left
        End If

        dateEdit.Left = cmbEdit.Left
        ' The height is chosen by the first case that matches: image menu, label, multiline text,
        ' min/max panel, date panel, then the plain input. button_count is added as bottom
        ' spacing, but not for summary fields.
        If nType = "Image Menu" Then
            If ImageIndex = 2 Then
                Height = Label1.Bottom + frmMain.picStarRating.Height + button_count
            Else
                Height = Label1.Bottom + frmMain.picContactType.Height + 5
            End If
        ElseIf nType = "Label" Then
            If gEditMode = 1 Then
                Height = Label1.Height + cmbEdit.Height + 15
            Else
                Height = Label1.Height + button_count
            End If
        ElseIf txtEdit.Multiline Then
            Height = txtEdit.Height + button_count
        ElseIf PanelMinMax.Visible Then
            Height = PanelMinMax.Height + PanelMinMax.Top
        ElseIf PanelDate.Visible Then
            Height = PanelDate.Height + PanelDate.Top
        Else
            If Not nSummary Then
                Height = cmbEdit.Height + cmbEdit.Top + button_count
            Else
                Height = cmbEdit.Height + cmbEdit.Top
            End If
        End If
        ' An image menu outside edit mode keeps picButtons where it is, because its caption is
        ' aligned to it.
        If nType <> "Image Menu" Or gEditMode = 1 Then
            picButtons.Left = 0
            picButtons.Top = txtEdit.Top
            If gEditMode = 1 Then
                picButtons.Width = Width - picButtons.Left
            Else
                picButtons.Width = Width - picButtons.Left - 20
            End If
        End If
        lblMandatory.Left = txtEdit.Left + txtEdit.Width
        lblMandatory.Top = txtEdit.Top
        ' The button spans are computed again after every resize, so clicks keep matching what is
        ' drawn.
        UpdateButtons()
    End Sub
    Public Sub ShowGroup(show As Boolean)
        On Error Resume Next
        LineShape3.Visible = show
        LineShape4.Visible = show
    End Sub
    Public Sub UpdateLines()
        On Error Resume Next
        ' The horizontal lines are inset by button_count at each end, and the bottom line sits on
        ' the last pixel row.
        LineShape1.X2 = Width - button_count
        LineShape1.X1 = button_count
        LineShape2.X2 = LineShape1.X2
        LineShape2.X1 = LineShape1.X1
        LineShape2.Y1 = Height - 1
        LineShape2.Y2 = Height - 1

        LineShape3.X1 = button_count
        ' The side lines run 20 pixels past the top and the bottom, so they always reach both
        ' edges of the control.
        LineShape3.Y1 = -20
        LineShape3.X2 = button_count
        LineShape3.Y2 = Height + 20
        LineShape4.X1 = Width - button_count
        LineShape4.Y1 = -20
        LineShape4.X2 = Width - button_count
        LineShape4.Y2 = Height + 20
    End Sub
    Public Sub FieldResize()
        On Error Resume Next
        UpdatePositionSize()
        ' The panels are placed after the layout, since txtLabel.Right is only final once it has
        ' run.
        PanelDate.Left = txtLabel.Right + button_count
        PanelMinMax.Left = PanelDate.Left


    End Sub
    Private Sub CustomField_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        If nType = "Image Menu" Then LostFocusColor()
    End Sub
    Private Sub CustomField_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
    End Sub
    ''' <summary>
    ''' The buttons are drawn on picButtons, and UpdateButtons keeps the span of each: a click on a
    ''' visible one does its work. Button 2 picks the services of a Service field, or the access
    ''' levels of a group; the others are design buttons. Button 5 holds move up, move down, other
    ''' side and delete, one quarter each.
    ''' </summary>
    Private Sub picButtons_MouseDown(sender As Object, e As MouseEventArgs) Handles picButtons.MouseDown
        On Error Resume Next
        For i As Integer = 1 To 5
            ' Only the first button whose span holds X reacts. Button 2 works in any mode; the
            ' others work only in edit mode 1.
            If button_image_list(i).visible And e.X >= button_image_list(i).xStart And e.X < button_image_list(i).xEnd And (i = 2 Or gEditMode = 1) Then
                Select Case i
                    Case 1 : RaiseEvent AddButton(Me)
                    Case 2
                        frmServicesCheckList.IsGroup = (nType = "Start Group")
                        frmServicesCheckList.ListString = txtEdit.Text
                        ' The dialog is modal, so the list is edited and read back before
                        ' SaveGroup is raised.
                        frmServicesCheckList.ShowDialog()
                        txtEdit.Text = frmServicesCheckList.ListString
                        If nType = "Start Group" Then RaiseEvent SaveGroup(Me)
                    Case 3 : RaiseEvent Activate(Me) : Delete = 0
                    Case 4 : UpdateClickEdit()
                    Case 5
                        ' The quarter comes from a 90-pixel width: an offset of 50 gives 200\90 =
                        ' 2 (other side), and an offset of 80 gives 3 (delete). Any larger offset
                        ' also falls to delete.
                        Select Case (e.X - button_image_list(5).xStart) * 4 \ 90
                            Case 0 : RaiseEvent MoveUp(Me, e)
                            Case 1 : RaiseEvent MoveDown(Me, e)
                            Case 2 : RaiseEvent SwapSides(Me, e)
                            Case Else : RaiseEvent DeleteClick(Me)
                        End Select
                End Select
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' A click on the caption: in design mode it edits the field as its edit button does, and
    ''' txtLabel takes the caption's place; in a record it puts the focus in the field's input.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        On Error Resume Next
        If gEditMode = 1 Then
            If button_image_list(4).visible Then UpdateClickEdit()
        Else
            ' Image menus, labels and groups are not listed, so a click on their caption focuses
            ' nothing.
            Select Case nType
                Case "Text Box", "Service" : txtEdit.Focus()
                Case "Drop Down Menu" : cmbEdit.Focus()
                Case "Check List S", "Check List M" : CheckedListBox1.Focus()
                Case "Date" : dateEdit.Focus()
                Case "Check Box" : chkEdit.Focus()
            End Select
        End If
    End Sub
    Private Sub CustomField_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If nType = "Image Menu" Then
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Then
                ' Marked as input keys, the arrows reach the image menu's key handling instead of
                ' moving the focus to another control.
                e.IsInputKey = True
            End If
        End If
    End Sub
    Private Sub CustomField_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        If gNoUodateGroup Then Exit Sub
        ' Either flag suppresses the work, so bulk changes can resize the control without a layout
        ' on each step.
        If gNoControlResize Then Exit Sub
        FieldResize()
        UpdateLines()

    End Sub
    Private Sub txtLabel_TextChanged(sender As Object, e As EventArgs) Handles txtLabel.TextChanged
        On Error Resume Next
        Label1.Text = txtLabel.Text
        ' UpdatePositionSize also calls UpdateLabelPosWidth, so the caption layout runs twice on
        ' each keystroke.
        UpdateLabelPosWidth()
        UpdatePositionSize()
    End Sub
    Public Sub UpdateEdit()
        On Error Resume Next
        ' Nothing toggles while a form is loading.
        If gLoadingForm Then Exit Sub
        ' A visible button 3 takes precedence: the field is greyed and button 5 is hidden,
        ' whatever the edit state.
        If button_image_list(3).visible Then
            ShowButton(5, False, 0)
            BackColor = Color.DimGray
            picButtons.BackColor = BackColor
        ElseIf button_image_list(4).visible Then
            ' State 1 means the field is being edited, so this click leaves editing and restores
            ' the colour saved on entry.
            If button_image_list(4).state = 1 Then
                BackColor = nBackColor
                picButtons.BackColor = BackColor
                ' The combo text becomes the type only in edit mode 1, and only a type of its list:
                ' Mono keeps the last value shown in a list emptied since. An empty type falls back
                ' to "Text Box".
                If Len(cmbEdit.Text) > 0 And gEditMode = 1 And cmbEdit.Items.Contains(cmbEdit.Text) Then Type = cmbEdit.Text
                If nType = "" Then Type = "Text Box"
                button_image_list(4).state = 0
                UpdateButtons()
                ShowButton(5, False, 0)
                nIsEdit = False
                EditMode()
            Else
                nIsEdit = True
                txtEdit.Visible = False
                ' The colour is saved before it is set to orange, so leaving editing restores the
                ' colour the field had before.
                nBackColor = BackColor
                BackColor = Color.Orange
                picButtons.BackColor = BackColor
                button_image_list(4).state = 1
                UpdateButtons()
                ShowButton(5, True, 0)
                EditMode()
                txtLabel.Focus()
            End If
        End If
    End Sub
    Public Sub ComboClickOption()
        On Error Resume Next
        ' Drop-down menus get this in any mode; check lists get it only in edit mode 1.
        If nType = "Drop Down Menu" Or (gEditMode = 1 And (nType = "Check List S" Or nType = "Check List M")) Then
            cmbEdit.Items.Clear()
            cmbEdit.Items.Add("Click to Edit List")
            cmbEdit.AutoCompleteMode = AutoCompleteMode.Append
            ' A drop-down list only shows text that is one of its items, so the placeholder is
            ' added before it is set as the text.
            cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList
            cmbEdit.AutoCompleteSource = AutoCompleteSource.ListItems
            cmbEdit.Text = "Click to Edit List"
        End If
    End Sub
    Public Sub SetComboReadOnly(nReadOnly As Boolean)
        On Error Resume Next
        ' Edit mode 1 forces select-only whatever nReadOnly is, and nDropDownSelectOnly records
        ' which style is in effect.
        If nReadOnly Or gEditMode = 1 Then
            cmbEdit.AutoCompleteMode = AutoCompleteMode.Append
            cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList
            cmbEdit.AutoCompleteSource = AutoCompleteSource.ListItems
            nDropDownSelectOnly = True
        Else
            cmbEdit.AutoCompleteMode = AutoCompleteMode.None
            cmbEdit.DropDownStyle = ComboBoxStyle.DropDown
            cmbEdit.AutoCompleteSource = AutoCompleteSource.None
            nDropDownSelectOnly = False
        End If

    End Sub
End Class
