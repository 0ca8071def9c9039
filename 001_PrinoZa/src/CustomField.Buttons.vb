' Draws a CustomField's button strip and switches which of its editor controls are shown.
' UpdateButtons paints picButtons in one of two ways: as an image menu with the chosen item
' highlighted, or as a row of small buttons cut from one shared strip and placed around txtEdit.
' ShowButton changes one entry of button_image_list and repaints at once. EditMode calls
' ShowButton while it uses nType, the edit-mode flags and the summary and search flags to decide
' which text box, combo, checked list, check box, date picker, panels and group lines are visible.
Imports System.ComponentModel

Partial Public Class CustomField
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rebuilds picButtons.Image from scratch on each call, so any earlier drawing is lost. The
    ''' result depends on gEditMode, nType, ImageIndex, indexImageItemSlected and the visible and
    ''' state values in button_image_list.
    ''' </summary>
    Public Sub UpdateButtons()
        ' An image menu outside edit mode gets the picture strip. Any other case draws the small
        ' buttons, unless it is outside edit mode with button 2 hidden, where the old image is
        ' kept unchanged.
        If gEditMode = 0 And nType = "Image Menu" Then
            If indexImageItemSlected >= 0 Then
                ' A negative index means no item is chosen, so the label shows only its prefix.
                Label1.Text = labelText & ": " & cmbEdit.Text
            Else
                Label1.Text = labelText & ": "
            End If
            ' Image code
            Dim thisButtonImage As New Bitmap(picButtons.Width, picButtons.Height)
            ' The new bitmap goes in before the old one is disposed, so the picture box never
            ' holds a disposed image.
            Dim oldImage As Image = picButtons.Image
            picButtons.Image = thisButtonImage
            If oldImage IsNot Nothing Then oldImage.Dispose()
            Dim bmp As Bitmap = CType(picButtons.Image, Bitmap)
            Dim rSource As New Rectangle(0, 0, Me.Width, Me.Height)
            Dim rDestTall As New Rectangle(0, 0, Me.Width, Me.Height)
            ' Selectable cells are 78 pixels wide and their highlighted copy sits 72 pixels lower.
            ' For index 2, the source is x=156,y=72 and it is copied over x=156,y=0.
            Dim rDestSmallSelect As New Rectangle(78 * indexImageItemSlected, 72, 78, Me.Height)
            Dim rDestTallSelect As New Rectangle(78 * indexImageItemSlected, 0, 78, Me.Height)
            ' The star highlight covers every star up to and including the chosen one. For index 2
            ' it copies a 108-pixel-wide strip from y=35 to the top row.
            Dim rDestSmallStarSelect As New Rectangle(0, 35, 36 * (indexImageItemSlected + 1), Me.Height)
            Dim rDestTallStarSelect As New Rectangle(0, 0, 36 * (indexImageItemSlected + 1), Me.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' ImageIndex 0, 1 and 2 pick the contact, service and star pictures. Any other
                ' value leaves the bitmap blank.
                If Me.ImageIndex = 0 Then
                    g.DrawImage(frmMain.picContactType.Image, rDestTall, rSource, GraphicsUnit.Pixel)
                    If indexImageItemSlected >= 0 Then
                        ' DrawImage takes the destination first, then the source, so the
                        ' highlighted cell replaces the plain cell at the same x.
                        g.DrawImage(frmMain.picContactType.Image, rDestTallSelect, rDestSmallSelect, GraphicsUnit.Pixel)
                    End If
                ElseIf Me.ImageIndex = 1 Then
                    g.DrawImage(frmMain.picServiceType.Image, rDestTall, rSource, GraphicsUnit.Pixel)
                    If indexImageItemSlected >= 0 Then
                        g.DrawImage(frmMain.picServiceType.Image, rDestTallSelect, rDestSmallSelect, GraphicsUnit.Pixel)
                    End If
                ElseIf Me.ImageIndex = 2 Then
                    g.DrawImage(frmMain.picStarRating.Image, rDestTall, rSource, GraphicsUnit.Pixel)
                    If indexImageItemSlected >= 0 Then
                        g.DrawImage(frmMain.picStarRating.Image, rDestTallStarSelect, rDestSmallStarSelect, GraphicsUnit.Pixel)
                    End If
                End If
            End Using
            picButtons.Image = bmp
        ElseIf Not (gEditMode = 0 And Me.button_image_list(2).visible = False) Then
            Dim thisButtonImage As New Bitmap(picButtons.Width, picButtons.Height)
            Dim oldImage As Image = picButtons.Image
            picButtons.Image = thisButtonImage
            If oldImage IsNot Nothing Then oldImage.Dispose()
            ' Buttons are laid out in index order. Button 5 is placed at button 4's xEnd, so
            ' button 4 must be measured earlier in the same pass. If button 4 is hidden, its xEnd
            ' from an earlier call is used.
            For i As Integer = 1 To button_count
                If button_image_list(i).visible = True Then
                    ' rDestTall is the slice of picCustomControl to copy and rDest is where it
                    ' lands in picButtons. Both are 23 pixels high at y=0.
                    Dim rDestTall As New Rectangle(0, 0, 0, 23)
                    Dim rDest As New Rectangle(0, 0, 0, 23)
                    Select Case i
                        Case 1
                            rDestTall.Width = 35
                            rDestTall.X = 173
                            rDest.Width = 35
                            rDest.X = 0
                        Case 2
                            ' Button 2 uses a 98-pixel slice when Up and a 73-pixel slice from
                            ' x=99 otherwise. Both start at txtEdit's left edge, over the editor.
                            If button_image_list(i).state = ButtonState.Up Then
                                rDestTall.Width = 98
                                rDestTall.X = 0

                                rDest.Width = 98
                                rDest.X = txtEdit.Left
                            Else
                                rDestTall.Width = 73
                                rDestTall.X = 99

                                rDest.Width = 73
                                rDest.X = txtEdit.Left
                            End If
                        Case 3
                            rDestTall.Width = 17
                            rDestTall.X = 209

                            rDest.Width = 17
                            ' Buttons 3 and 4 both start at txtEdit's right edge. When both are
                            ' visible, button 4 is drawn last and covers button 3.
                            rDest.X = txtEdit.Left + txtEdit.Width
                        Case 4
                            If button_image_list(i).state = ButtonState.Up Then
                                rDestTall.Width = 37
                                rDestTall.X = 227
                            Else
                                ' Button 4's other state uses the 37-pixel slice at x=265 instead
                                ' of the one at x=227.
                                rDestTall.Width = 37
                                rDestTall.X = 265
                            End If

                            rDest.Width = 37
                            rDest.X = txtEdit.Left + txtEdit.Width
                        Case 5
                            rDestTall.Width = 90
                            rDestTall.X = 303

                            rDest.Width = 90
                            ' For example, with txtEdit.Left=150 and Width=200, button 4 spans 350
                            ' to 387 and button 5 spans 387 to 477.
                            rDest.X = button_image_list(4).xEnd
                    End Select
                    ' These stored extents record where each button was drawn, and button 5 reads
                    ' button 4's extent to place itself.
                    button_image_list(i).xStart = rDest.X
                    button_image_list(i).xEnd = rDest.X + rDest.Width

                    ' Each visible button is drawn onto the same bitmap, so the buttons build up
                    ' within one pass.
                    Dim bmp As Bitmap = CType(picButtons.Image, Bitmap)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.DrawImage(frmMain.picCustomControl.Image, rDest, rDestTall, GraphicsUnit.Pixel)
                    End Using
                    picButtons.Image = bmp
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Each call repaints the whole strip, so several calls in a row redraw several times.
    ''' </summary>
    Public Sub ShowButton(ByVal button_index As Integer, ByVal show As Boolean, Optional ByVal state As Integer = ButtonState.Up)
        button_image_list(button_index).visible = show
        ' A state of -1 changes only visibility and keeps the button's current state.
        If state <> -1 Then
            button_image_list(button_index).state = state
        End If
        UpdateButtons()
    End Sub

    Public Sub EditMode()
        ' With Resume Next, any runtime error skips to the next statement, so a failed step leaves
        ' the controls partly configured instead of stopping.
        On Error Resume Next
        ' Does nothing while the form is loading.
        If gLoadingForm Then Exit Sub

        UpdateDateFormat()

        ' Buttons 1 and 4 change only for an existing, undeleted field. Otherwise button 1 keeps
        ' its previous visibility.
        If (nMode = 1) And (nDelete = False) Then
            If nIsLast And gEditMode = 1 Then
                ShowButton(1, True)        'Duplicate button enabled
            Else
                ShowButton(1, False)        'Duplicate button not enabled
            End If
            ShowButton(4, True, -1)        'Edit button enabled
        Else
            ShowButton(4, False, -1)        'Else disable it
        End If

        ' When the edit button is pressed and shown, the field's definition is edited: txtLabel
        ' replaces the label and cmbEdit lists the field types in place of the value editors.
        If (button_image_list(4).state = ButtonState.Down And button_image_list(4).visible) Then
            txtLabel.Visible = True
            txtLabel.Text = Label1.Text
            Label1.Visible = False
            cmbEdit.Items.Clear()
            cmbEdit.Items.Add("Text Box")
            cmbEdit.Items.Add("Drop Down Menu")
            cmbEdit.Items.Add("Check List S")
            cmbEdit.Items.Add("Check List M")
            cmbEdit.Items.Add("Label")
            cmbEdit.Items.Add("Date")
            cmbEdit.Items.Add("Check Box")
            cmbEdit.Items.Add("Start Group")
            cmbEdit.Items.Add("End Group")
            ' The Service and Image Menu types are offered only when gOfficial is 1.
            If gOfficial = 1 Then
                cmbEdit.Items.Add("Service")
                cmbEdit.Items.Add("Image Menu")
            End If
            cmbEdit.AutoCompleteMode = AutoCompleteMode.Append
            cmbEdit.DropDownStyle = ComboBoxStyle.DropDownList
            cmbEdit.AutoCompleteSource = AutoCompleteSource.ListItems
            ' Setting Text after the list is filled selects the entry matching the current type in
            ' the drop-down list.
            cmbEdit.Text = nType
            CheckedListBox1.Visible = False
            chkEdit.Visible = False
            dateEdit.Visible = False
            cmbEdit.Visible = True
        Else
            txtLabel.Visible = False
            Label1.Visible = True
            Dim bCustomRange As Boolean = False
            ' In search or query mode, Decimal and Total fields get a min/max panel. bCustomRange
            ' then stops the Text Box block below from showing txtEdit again.
            If nSearch Or (nQueryMode > 0) Then
                If (nFormat = "Decimal" Or nFormat = "Total") And (nType <> "Check Box") And (nType <> "Start Group") Then
                    PanelMinMax.Visible = True
                    bCustomRange = True
                    cmbEdit.Visible = False
                    CheckedListBox1.Visible = False
                    txtEdit.Visible = False
                Else
                    PanelMinMax.Visible = False
                End If
            End If

            ' Service fields use button 2, shown in its default Up state, in place of any value
            ' editor.
            If nType = "Service" Then
                ShowButton(2, True)
                CheckedListBox1.Visible = False
                cmbEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                txtEdit.Visible = False
            Else
                ShowButton(2, False)
            End If
            ' Image menus outside edit mode show the picture strip 150 pixels in, just under the
            ' label, with value editors hidden.
            If (nType = "Image Menu" And gEditMode = 0) Then
                picButtons.Visible = True
                picButtons.Left = 150
                picButtons.Top = Label1.Bottom + 5
                If gEditMode = 1 Then 'Not resizing properly
                    picButtons.Width = Me.Width - picButtons.Left
                Else
                    picButtons.Width = Me.Width - picButtons.Left - 20
                End If
                picButtons.BringToFront()
                ' Star menus take the star picture's height. The other image menus use the contact
                ' picture's height.
                If ImageIndex = 2 Then
                    picButtons.Height = frmMain.picStarRating.Height
                Else
                    picButtons.Height = frmMain.picContactType.Height
                End If
                CheckedListBox1.Visible = False
                cmbEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                txtEdit.Visible = False
                Call UpdatePositionSize()
            End If
            ' Each type block below runs in order and can override visibility set by an earlier
            ' block.
            If (nType = "Text Box" And bCustomRange = False) Then
                CheckedListBox1.Visible = False
                cmbEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                txtEdit.Visible = True
                If nReadOnly Then
                    txtEdit.ReadOnly = True
                Else
                    txtEdit.ReadOnly = False
                End If

                ' Summary mode shows the value as plain read-only text on the grandparent's
                ' background, moves it and the label to the top, and bolds the label, whatever
                ' nReadOnly says.
                If nSummary = True Then
                    txtEdit.ReadOnly = True
                    txtEdit.BackColor = txtEdit.Parent.Parent.BackColor
                    txtEdit.BorderStyle = BorderStyle.None
                    txtEdit.Top = 5
                    Label1.Top = 5
                    Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
                    Call UpdatePositionSize()
                End If
            End If

            If (nType = "Check List S") Or (nType = "Check List M") Then
                txtEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                CheckedListBox1.Visible = True
                ' S allows one selection at a time and M lets each click toggle an item.
                If nType = "Check List S" Then
                    CheckedListBox1.SelectionMode = SelectionMode.One
                Else
                    CheckedListBox1.SelectionMode = SelectionMode.MultiSimple
                End If
                cmbEdit.Visible = False
                If nReadOnly Then
                    cmbEdit.Enabled = False
                Else
                    cmbEdit.Enabled = True
                End If

                If nSummary = True Then
                    cmbEdit.Visible = False
                    CheckedListBox1.Visible = True
                    txtEdit.Visible = False

                    txtEdit.ReadOnly = True
                    txtEdit.BackColor = txtEdit.Parent.Parent.BackColor
                    txtEdit.BorderStyle = BorderStyle.None
                    txtEdit.Top = 5
                    Label1.Top = 5
                    Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
                    Call UpdatePositionSize()
                End If

                ' In edit mode 1 the combo is shown in place of the checked list.
                If gEditMode = 1 Then
                    cmbEdit.Visible = True
                    CheckedListBox1.Visible = False
                End If
            End If

            If nType = "Drop Down Menu" Then
                txtEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                CheckedListBox1.Visible = False
                cmbEdit.Visible = True
                If nReadOnly Then
                    cmbEdit.Enabled = False
                Else
                    cmbEdit.Enabled = True
                End If

                ' In summary, a drop-down's value is shown in a read-only text box instead of the
                ' combo.
                If nSummary = True Then
                    cmbEdit.Visible = False
                    CheckedListBox1.Visible = False
                    txtEdit.Visible = True
                    txtEdit.ReadOnly = True

                    txtEdit.BackColor = txtEdit.Parent.Parent.BackColor
                    txtEdit.BorderStyle = BorderStyle.None
                    txtEdit.Top = 5
                    Label1.Top = 5
                    Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
                    Call UpdatePositionSize()
                End If
            End If

            ' A group start shows button 2 in edit mode 1 and draws all four group lines.
            If nType = "Start Group" Then
                If gEditMode = 1 Then
                    ShowButton(2, True)
                Else
                    ShowButton(2, False)
                End If

                LineShape1.Visible = True
                LineShape2.Visible = True
                LineShape3.Visible = True
                LineShape4.Visible = True
                If gEditMode = 1 Then
                    ' Calling ShowButton a second time repaints the strip with the new state.
                    ShowButton(2, True, 1)        'Button 2 set to ButtonState.Down (first time use)
                End If
                Call UpdateLines()
            Else
                LineShape1.Visible = False
                LineShape2.Visible = False
            End If

            If nType = "End Group" Then
                LineShape1.Visible = True
                txtEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                cmbEdit.Visible = False
                CheckedListBox1.Visible = False
                Label1.Visible = False
                LineShape3.Visible = False
                LineShape4.Visible = False
            Else
                Label1.Visible = True
            End If

            ' Group starts also use the check box, but nReadOnly disables it only for Check Box
            ' fields.
            If nType = "Check Box" Or nType = "Start Group" Then
                txtEdit.Visible = False
                chkEdit.Visible = True
                dateEdit.Visible = False
                cmbEdit.Visible = False
                CheckedListBox1.Visible = False
                If (nType = "Check Box") And nReadOnly Then
                    chkEdit.Enabled = False
                Else
                    chkEdit.Enabled = True
                End If

                If nSummary = True Then
                    chkEdit.Enabled = False
                    chkEdit.BackColor = txtEdit.Parent.Parent.BackColor
                    chkEdit.Top = 5
                    Label1.Top = 5
                    Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
                    Call UpdatePositionSize()
                End If
            End If

            ' Outside search and query mode, a date is edited with the date picker, which summary
            ' mode disables and moves to the top.
            If (nType = "Date") And (nSearch = False) And (nQueryMode = 0) Then
                txtEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = True
                cmbEdit.Visible = False
                CheckedListBox1.Visible = False
                If nReadOnly Then
                    dateEdit.Enabled = False
                Else
                    dateEdit.Enabled = True
                End If

                If nSummary = True Then
                    dateEdit.Enabled = False
                    dateEdit.BackColor = txtEdit.Parent.Parent.BackColor
                    dateEdit.Top = 5
                    Label1.Top = 5
                    Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
                    Call UpdatePositionSize()
                End If
            ElseIf (nType = "Date") And ((nSearch) Or (nQueryMode > 0)) Then
                PanelDate.Visible = True
                txtEdit.Visible = False
                chkEdit.Visible = False
                dateEdit.Visible = False
                cmbEdit.Visible = False
                CheckedListBox1.Visible = False
            End If
        End If
        ' This check runs after both branches, so a Label field never shows txtEdit, even while
        ' its definition is being edited.
        If nType = "Label" Then
            txtEdit.Visible = False
        End If
    End Sub

End Class
