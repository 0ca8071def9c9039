' Handles the editing side of the form designer. It moves fields up, down and between the left and
' right columns, copies the settings panel of the parent CustomContainer into a field's stored
' keys and back, and computes 'Total' fields from formulas that name other fields. Settings are
' read and written with LoadFieldKey and UpdateFieldKey, keyed by the field's ID. LoadSetting
' fills the panel, UpdateSettings writes it back, and CurrentFieldID and nCurrentField hold the
' field being edited between those calls. CalcTotals first ranks totals through OrderTotal and
' FindNextIDCode so a total named inside another's formula ranks higher, then evaluates from the
' highest rank down. Almost every method runs under On Error Resume Next, so a failing step is
' skipped and the rest still runs.
Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Lowers the field's index in its parent's Controls collection by one and refreshes z-order.
    ''' It then makes the field current and reopens the settings panel beside it, with
    ''' FieldPositionChanged marking the layout as altered.
    ''' </summary>
    Sub MoveDown(sender As Object, e As EventArgs)
        ' moves field down
        On Error Resume Next

        FieldPositionChanged = True

        Dim p As Integer = DirectCast(sender, CustomField).Parent.Controls.GetChildIndex(sender)
        p -= 1
        DirectCast(sender, CustomField).Parent.Controls.SetChildIndex(sender, p)
        Me.UpdateZOrder()

        nCurrentField = sender

        UpdateSettingsPanel()
        UpdateGroup()
    End Sub

    ''' <summary>
    ''' Mirror of MoveDown: raises the child index by one instead of lowering it, then runs the same
    ''' refresh steps.
    ''' </summary>
    Sub MoveUp(sender As Object, e As EventArgs)
        ' moves field up
        On Error Resume Next

        FieldPositionChanged = True

        Dim p As Integer = DirectCast(sender, CustomField).Parent.Controls.GetChildIndex(sender)
        p += 1
        DirectCast(sender, CustomField).Parent.Controls.SetChildIndex(sender, p)
        Me.UpdateZOrder()

        nCurrentField = sender

        UpdateSettingsPanel()
        UpdateGroup()
    End Sub

    ''' <summary>
    ''' Toggles RightSide and reparents the field into whichever container holds btnDummyL or
    ''' btnDummyR, so those buttons mark which column is which. It sets no FieldPositionChanged flag
    ''' and writes no stored key itself.
    ''' </summary>
    Sub MoveSides(ByVal sender As Object)
        ' move field to left/right side
        On Error Resume Next

        If DirectCast(sender, CustomField).RightSide Then
            DirectCast(sender, CustomField).RightSide = False
            DirectCast(sender, CustomField).Parent = btnDummyL.Parent
        Else
            DirectCast(sender, CustomField).RightSide = True
            DirectCast(sender, CustomField).Parent = btnDummyR.Parent
        End If

        nCurrentField = sender
        UpdateSettingsPanel()
    End Sub

    Sub SwapSides(sender As Object, e As EventArgs)
        ' moves field to left to right
        On Error Resume Next
        FieldPositionChanged = True

        ' A Start Group carries every field whose order lies between the group's min and max order
        ' on the same side, so the whole group changes column together.
        If DirectCast(sender, CustomField).Type = "Start Group" Then
            ' swap all fields in the group together
            Dim nGrpRightSide As Boolean = DirectCast(sender, CustomField).RightSide
            Dim nGrpOrderMin As Integer
            Dim nGrpOrderMax As Integer
            Dim nSwap As Boolean

            ' nSwap is the side the group ends up on, the opposite of where the group header is
            ' now.
            If nGrpRightSide Then
                nSwap = False
            Else
                nSwap = True
            End If

            ' Field count read from the global key and used for the order lookups below.
            Dim FieldCount As Integer = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))
            Dim nGrpIndex As New List(Of Integer)
            Dim index As Integer

            FindMinMaxGroupOrder(DirectCast(sender, CustomField).ID, nGrpOrderMin, nGrpOrderMax, nGrpRightSide, FieldCount)

            ' Orders with no matching field give a negative index and are skipped.
            For j = nGrpOrderMin To nGrpOrderMax
                index = FindIndexFromOrder(j, nGrpRightSide, FieldCount)
                If index >= 0 Then nGrpIndex.Add(index)
            Next

            For i = 0 To nGrpIndex.Count - 1
                index = nGrpIndex(i)
                MoveSides(cstField(index))
                ' Persists the new side of each moved field, since MoveSides changes only the live
                ' control.
                UpdateFieldKey(nGrpIndex(i), "RightSide", CStr(nSwap), False)
            Next

            ' After the reparenting, z-order is rebuilt and these three controls are pushed to the
            ' back of the stacking order.
            Me.UpdateZOrder()
            CF_ServiceType.SendToBack()
            CustomFieldDate.SendToBack()
            CustomFieldID.SendToBack()

            UpdateGroup()
        Else
            MoveSides(sender)
            UpdateGroup()
        End If
    End Sub

    Sub UpdateSettings(sender As Object)
        On Error Resume Next

        UpdateFieldDetails(sender)

        Dim FType As String = LoadFieldKey(sender.ID, 4725, "FieldType", -1)

        ' Labels and End Group markers hold no data, so every data flag is forced off and the size
        ' and image are reset, whatever the panel shows.
        If FType = "Label" Or FType = "End Group" Then
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Summary", Str(False), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Mandatory", Str(False), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Multiline", Str(False), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "MultilineSize", "110", False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "ImageIndex", "0", False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Protect", Str(False), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Unique", Str(False), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Search", Str(False), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "FixedList", Str(False), False)

            ' An End Group still showing the default caption 'Label' is renamed 'End Group'.
            If FType = "End Group" And DirectCast(sender, CustomField).Label1.Text = "Label" Then UpdateFieldKey(DirectCast(sender, CustomField).ID, "LabelName", "End Group", False)
        Else
            ' Every other type copies each panel checkbox and the multiline height straight into
            ' the field's keys.
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Summary", Str(DirectCast(Me.Parent, CustomContainer).chkClientSummary.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Mandatory", Str(DirectCast(Me.Parent, CustomContainer).chkMandatory.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Multiline", Str(DirectCast(Me.Parent, CustomContainer).chkMultiLine.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "MultilineSize", Str(DirectCast(Me.Parent, CustomContainer).NumericUpDownMultiLine.Value), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Protect", Str(DirectCast(Me.Parent, CustomContainer).chkProtect.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Unique", Str(DirectCast(Me.Parent, CustomContainer).chkUnique.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Search", Str(DirectCast(Me.Parent, CustomContainer).chkSearch.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "FixedList", Str(DirectCast(Me.Parent, CustomContainer).chkDropDownFixed.Checked), False)
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "DefaultValue", Str(DirectCast(Me.Parent, CustomContainer).chkDefault.Checked), False)
        End If

        ' only update if developer is not blank (so it doesnt overwrite stuff)
        If gOfficial = 1 Then
            ' Each key below takes the text after the first '=' in the box, so one entry per save
            ' works. IndexOf is zero-based and Mid one-based, hence the +2: for 'VisibleIf=X>1'
            ' the '=' sits at index 9, and Mid starts at character 11, giving 'X>1'.
            Dim t As String = DirectCast(Me.Parent, CustomContainer).txtDeveloper.Text
            If t.Length > 0 Then
                If t.IndexOf("VisibleIf=") >= 0 Then UpdateFieldKey(DirectCast(sender, CustomField).ID, "VisibleIf", Mid(t, t.IndexOf("=") + 2), False)
                If t.IndexOf("OnChangeUpdateForm=") >= 0 Then UpdateFieldKey(DirectCast(sender, CustomField).ID, "OnChangeUpdateForm", Mid(t, t.IndexOf("=") + 2), False)
                If t.IndexOf("ImageIndex=") >= 0 Then UpdateFieldKey(DirectCast(sender, CustomField).ID, "ImageIndex", Mid(t, t.IndexOf("=") + 2), False)
            End If
        End If

        UpdateFieldKey(DirectCast(sender, CustomField).ID, "Official", JStrL(gOfficial), False)

        Dim pns As String = LoadFieldKey(sender.ID, 4580, "FType", -1)
        Dim TFound As Boolean = False
        ' Built-in contact and address types count as default client fields. The result goes to
        ' the Default key, which LoadSetting uses to lock type and format for non-official users.
        If pns = "Organization" Or
            pns = "Title" Or
            pns = "FirstName" Or
            pns = "MiddleName" Or
            pns = "LastName" Or
            pns = "Department" Or
            pns = "JobTitle" Or
            pns = "AddressGroup" Or
            pns = "AddressBuildingName" Or
            pns = "AddressStreet" Or
            pns = "AddressUnitNumber" Or
            pns = "AddressStreetNumber" Or
            pns = "AddressSuburb" Or
            pns = "AddressPostcode" Or
            pns = "AddressState" Or
            pns = "AddressCountry" Or
            pns = "PAddressGroup" Or
            pns = "PAddressBuildingName" Or
            pns = "PAddressStreet" Or
            pns = "PAddressUnitNumber" Or
            pns = "PAddressStreetNumber" Or
            pns = "PAddressSuburb" Or
            pns = "PAddressPostcode" Or
            pns = "PAddressState" Or
            pns = "PAddressCountry" Or
            pns = "HomePhone" Or
            pns = "WorkPhone" Or
            pns = "Mobile" Or
            pns = "Fax" Or
            pns = "Email" Or
            pns = "Website" Or
            pns = "Date Of Birth" Then
            TFound = True
        End If

        ' gDefaultClient forces Default on for any type.
        If gDefaultClient Then TFound = True
        UpdateFieldKey(DirectCast(sender, CustomField).ID, "Default", Str(TFound), False)

        ' ListOnly takes the same checkbox as FixedList, so the two keys are saved equal;
        ' LoadSetting reads ListOnly last, so it decides the checkbox.
        UpdateFieldKey(DirectCast(sender, CustomField).ID, "ListOnly", Str(DirectCast(Me.Parent, CustomContainer).chkDropDownFixed.Checked), False)

        ' Format is saved only while the combo is enabled. LoadSetting disables it for default
        ' fields when gOfficial is 0, so their stored format is left untouched.
        If DirectCast(Me.Parent, CustomContainer).cmbFormat.Enabled Then
            UpdateFieldKey(DirectCast(sender, CustomField).ID, "Format", DirectCast(Me.Parent, CustomContainer).cmbFormat.Text, False)
            DirectCast(sender, CustomField).FieldFormat = DirectCast(Me.Parent, CustomContainer).cmbFormat.Text
        End If

        ' Each ticked audience appends its bracketed code, so Client plus Employee gives '[1][3]';
        ' LoadSetting tests for each code with InStr.
        Dim ClientFilter As String = ""
        If DirectCast(Me.Parent, CustomContainer).chkClient.Checked Then ClientFilter = ClientFilter & "[1]"
        If DirectCast(Me.Parent, CustomContainer).chkOrganisation.Checked Then ClientFilter = ClientFilter & "[2]"
        If DirectCast(Me.Parent, CustomContainer).chkEmployee.Checked Then ClientFilter = ClientFilter & "[3]"
        UpdateFieldKey(DirectCast(sender, CustomField).ID, "ClientFilter", ClientFilter, False)

        DirectCast(sender, CustomField).UpdateDateFormatEditMode()

    End Sub

    ''' <summary>
    ''' Stores both formula strings against CurrentFieldID, the field LoadSetting last loaded, not
    ''' against a field passed in.
    ''' </summary>
    Sub SaveTotalCalc(str As String, str2 As String)
        On Error Resume Next

        UpdateFieldKey(CurrentFieldID, "TotalCalc", str, False)
        UpdateFieldKey(CurrentFieldID, "TotalCalcF", str2, False)
    End Sub

    ''' <summary>
    ''' Returns the index of the first field whose name matches and whose Format is 'Total'. With no
    ''' match it returns 0, which is also a valid index, so callers must test found.
    ''' </summary>
    Public Function GetFieldIfTotal(ByVal Name As String, ByRef found As Boolean)
        ' given the name of the field, return the field index if the field format is a total
        On Error Resume Next

        found = False
        For i = 0 To FieldCount - 1
            If LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1) = Name Then
                If LoadFieldKey(cstField(i).ID, 60411, "Format", -1) = "Total" Then
                    found = True
                    Return i
                End If
            End If
        Next
        found = False
        Return 0

    End Function

    ''' <summary>
    ''' Numeric value of the first field with this name via Val, so non-numeric text gives 0; an
    ''' unknown name also gives 0.
    ''' </summary>
    Public Function GetFieldValue(ByVal Name As String) As Double
        On Error Resume Next

        For i = 0 To FieldCount - 1
            If LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1) = Name Then
                Return Val(cstField(i).GetValue(0, "", Nothing))
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Same lookup as GetFieldValue but returns the raw value, or an empty string when no field
    ''' matches.
    ''' </summary>
    Public Function GetFieldEntry(ByVal Name As String)
        On Error Resume Next

        For i = 0 To FieldCount - 1
            If LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1) = Name Then
                Return cstField(i).GetValue(0, "", Nothing)
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Ranks totals by nesting depth. Order is ByRef and grows by one on every call, never going
    ''' back down, so each nested call gets a larger nmax than the call that led to it. Example: for
    ''' A = B+1, B = C*2 and C = D+E, A's pass gives B rank 1 and B's pass gives C rank 2, so
    ''' CalcTotals computes C, then B, then A.
    ''' </summary>
    Sub OrderTotal(ByVal str As String, ByRef Order As Long, ByRef MaxOrder As Long)
        On Error Resume Next

        Order = Order + 1
        Dim nmax As Long = Order
        Dim idx As Long
        Dim found As Boolean
        ' str is a local copy; FindNextIDCode trims it on each call, which ends the loop once no
        ' field name remains in it.
        Dim g As String = FindNextIDCode(str)

        While Len(g) > 0
            idx = GetFieldIfTotal(g, found)
            If found Then
                ' Math.Max keeps the deepest rank when one total is reached along several
                ' formulas.
                cstField(idx).TotalCalcOrder = Math.Max(cstField(idx).TotalCalcOrder, nmax)
                MaxOrder = Math.Max(MaxOrder, cstField(idx).TotalCalcOrder)
                OrderTotal(LoadFieldKey(cstField(idx).ID, 17091, "TotalCalc", -1), Order, MaxOrder)
            End If
            g = FindNextIDCode(str)
        End While

    End Sub

    ''' <summary>
    ''' Returns the field name that occurs earliest in StrTotal, or an empty string when none
    ''' occurs.
    ''' </summary>
    Function FindNextIDCode(ByRef StrTotal As String)
        ' if a matching ID code is found, the string is modifed to start from after the code (for future searches)
        On Error Resume Next

        Dim nMin As Long = 1000000
        Dim Imin As Long = 0
        Dim nIndex As Long = -1
        Dim nValue As String = ""
        Dim nReturn As String = ""

        For j = 0 To FieldCount - 1
            nValue = LoadFieldKey(cstField(j).ID, 65172, "FieldName", -1)

            ' Keeps the earliest position at which any field name appears. Once every name has
            ' been checked, the text is cut to start just after that name. This is how the
            ' caller's While loop consumes the string.
            Imin = Math.Min(InStr(StrTotal, nValue), nMin)
            ' InStr gives 0 for a missing name, which is skipped, and on a tie the lower field
            ' index wins because the test is strict. For 'Price*Qty', 'Price' at 1 beats 'Qty' at
            ' 7, and the string becomes '*Qty'.
            If (Imin > 0) And (Imin < nMin) Then
                nMin = Imin
                nIndex = j
                nReturn = nValue
            End If
        Next j

        If nIndex <> -1 Then
            StrTotal = Mid(StrTotal, nMin + Len(nReturn))
            Return nReturn
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' In grid mode, a column whose Tag equals the field name supplies the value from row
    ''' gGridRowIndex instead of the field; column 0 is never checked. With no matching column it
    ''' falls back to the field itself.
    ''' </summary>
    Function GetValueRap(ByVal i As Integer, ByVal FieldName As String)
        ' if we are filling a gridview, replace all these predefined fields with that row entry
        Dim j As Integer

        If gCalculateGrid Then
            For j = 1 To DataGridView1.Columns.Count - 1
                If DataGridView1.Columns(j).Tag = FieldName Then
                    Return DataGridView1.Rows(gGridRowIndex).Cells(j).Value
                End If
            Next
        End If

        Return cstField(i).GetValue(-1, "", Nothing)
    End Function

    Function CalcFieldTotal(ByVal strTotal As String) As Double
        ' calculates the value for a field total if the calc string is given
        On Error Resume Next

        Dim mc As New mcCalc
        Dim Err As Boolean
        Dim result As Double
        Dim fieldName As String
        Dim v As Double

        ' Plain text substitution: every field name in the formula is replaced by its value, in
        ' field index order. Str puts a leading space before non-negative numbers and Trim removes
        ' it, so 3 becomes '3' and -2 stays '-2'.
        For i = 0 To FieldCount - 1
            fieldName = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
            v = Val(cstField(i).GetValue(-1, "", Nothing))
            strTotal = Replace(strTotal, fieldName, Trim(Str(v)))
        Next i

        ' A True flag from evaluate is taken as success; any other outcome returns 0.
        result = mc.evaluate(strTotal, Err)
        If Err Then
            Return JStrD(result)
        End If

        Return "0"
    End Function

    Sub CalcTotals()
        On Error Resume Next

        Dim nMaxOrder As Long = 0
        Dim index As Long

        ' Nothing is computed while searching or while a form is loading.
        If nFormSearch Or gLoadingForm Then Exit Sub

        ' Ranks are reset on each run, so totals that no formula references stay at rank 0.
        For i = 0 To FieldCount - 1
            cstField(i).TotalCalcOrder = 0
        Next

        ' Every total with a non-empty formula other than '0' ranks the totals it references.
        For i = 0 To FieldCount - 1
            If LoadFieldKey(cstField(i).ID, 60411, "Format", -1) = "Total" Then
                index = 0
                Dim s As String = LoadFieldKey(cstField(i).ID, 17091, "TotalCalc", -1)
                If Len(s) > 0 And s <> "0" Then
                    OrderTotal(s, index, nMaxOrder)
                End If
            End If
        Next

        ' Highest rank first, so each total is computed after every total its formula uses;
        ' results are written with two decimals.
        For i = nMaxOrder To 0 Step -1
            For j = 0 To FieldCount - 1
                If LoadFieldKey(cstField(j).ID, 60411, "Format", -1) = "Total" Then
                    If cstField(j).TotalCalcOrder = i Then
                        cstField(j).SetValue(CalcFieldTotal(LoadFieldKey(cstField(j).ID, 17091, "TotalCalc", -1)).ToString("0.00"))
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' In grid mode the value goes only to the matching grid cell, with NaN and infinity texts
    ''' blanked. The Exit Sub leaves the field untouched even when no column matches.
    ''' </summary>
    Sub SetValueRap(ByVal i As Integer, ByVal FieldName As String, ByVal nValue As String)
        Dim j As Integer

        If gCalculateGrid Then
            For j = 1 To DataGridView1.Columns.Count - 1
                If DataGridView1.Columns(j).Tag = FieldName Then
                    DataGridView1.Rows(gGridRowIndex).Cells(j).Value = nValue

                    If DataGridView1.Rows(gGridRowIndex).Cells(j).Value = "NaN" Or DataGridView1.Rows(gGridRowIndex).Cells(j).Value = "Infinity" Or DataGridView1.Rows(gGridRowIndex).Cells(j).Value = "-Infinity" Then
                        DataGridView1.Rows(gGridRowIndex).Cells(j).Value = ""
                    End If

                End If
            Next
            Exit Sub
        End If

        cstField(i).SetValue(nValue)
    End Sub

    ''' <summary>
    ''' Reverse of UpdateSettings: reads each stored key into the matching panel control of the
    ''' parent CustomContainer.
    ''' </summary>
    Sub LoadSetting(sender As Object)
        On Error Resume Next

        DirectCast(Me.Parent, CustomContainer).chkClientSummary.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 16804, "Summary", -1)
        DirectCast(Me.Parent, CustomContainer).chkMandatory.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 7804, "Mandatory", -1)

        DirectCast(Me.Parent, CustomContainer).chkProtect.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 49179, "Protect", -1)
        DirectCast(Me.Parent, CustomContainer).chkUnique.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 27603, "Unique", -1)
        DirectCast(Me.Parent, CustomContainer).chkSearch.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 44582, "Search", -1)

        DirectCast(Me.Parent, CustomContainer).NumericUpDownMultiLine.Value = LoadFieldKey(DirectCast(sender, CustomField).ID, 7963, "MultilineSize", -1)
        DirectCast(Me.Parent, CustomContainer).chkMultiLine.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 60808, "Multiline", -1)
        DirectCast(Me.Parent, CustomContainer).chkDefault.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 5137, "DefaultValue", -1)
        DirectCast(Me.Parent, CustomContainer).chkDropDownFixed.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 3490, "FixedList", -1)

        Dim sFilter As String = LoadFieldKey(DirectCast(sender, CustomField).ID, 39988, "ClientFilter", -1)

        ' ClientFilter codes are tested one by one, so each checkbox reflects just its own code.
        If InStr(sFilter, "[1]") > 0 Then DirectCast(Me.Parent, CustomContainer).chkClient.Checked = True Else DirectCast(Me.Parent, CustomContainer).chkClient.Checked = False
        If InStr(sFilter, "[2]") > 0 Then DirectCast(Me.Parent, CustomContainer).chkOrganisation.Checked = True Else DirectCast(Me.Parent, CustomContainer).chkOrganisation.Checked = False
        If InStr(sFilter, "[3]") > 0 Then DirectCast(Me.Parent, CustomContainer).chkEmployee.Checked = True Else DirectCast(Me.Parent, CustomContainer).chkEmployee.Checked = False

        SetDefaultClient(LoadFieldKey(DirectCast(sender, CustomField).ID, 47264, "Default", -1)) ' is this field a client field (defined by default ie firstname, lastname etc)

        ' chkDropDownFixed was set from FixedList above; ListOnly now overrides it.
        DirectCast(Me.Parent, CustomContainer).chkDropDownFixed.Checked = LoadFieldKey(DirectCast(sender, CustomField).ID, 64428, "ListOnly", -1)

        DirectCast(Me.Parent, CustomContainer).cmbType.Text = LoadFieldKey(DirectCast(sender, CustomField).ID, 4580, "FType", -1)
        DirectCast(Me.Parent, CustomContainer).cmbFormat.Text = LoadFieldKey(DirectCast(sender, CustomField).ID, 60411, "Format", -1)

        CurrentField = LoadFieldKey(DirectCast(sender, CustomField).ID, 65172, "FieldName", -1)
        ' SaveTotalCalc writes to this ID (ClickEdit sets both for a new field too).
        CurrentFieldID = DirectCast(sender, CustomField).ID

        ' if its a default field and not offical disallow editing the format/type
        ' only offical developers are allowed to change these
        If LoadFieldKey(DirectCast(sender, CustomField).ID, 47264, "Default", -1) = True And gOfficial = 0 Then
            ' This method only disables the two combos and never re-enables them.
            DirectCast(Me.Parent, CustomContainer).cmbType.Enabled = False
            DirectCast(Me.Parent, CustomContainer).cmbFormat.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Saves the panel to the field without closing the panel or changing nCurrentField.
    ''' </summary>
    Sub ClickSaveSetting(sender As Object)
        ' constantly being called as double click is started

        On Error Resume Next

        UpdateSettings(sender)
    End Sub

    ''' <summary>
    ''' Final save: writes the settings, refreshes groups, then clears nCurrentField so
    ''' UpdateSettingsPanel hides the panel.
    ''' </summary>
    Sub ClickSave(sender As Object)
        On Error Resume Next

        UpdateSettings(sender)
        UpdateGroup()

        nCurrentField = Nothing
        UpdateSettingsPanel()
    End Sub

    Sub UpdateSettingsPanel()
        On Error Resume Next

        If Not IsNothing(nCurrentField) Then
            DirectCast(Me.Parent, CustomContainer).FieldType = nCurrentField.Type
            DirectCast(Me.Parent, CustomContainer).UpdatePanel()

            DirectCast(Me.Parent, CustomContainer).pnlSettings.Visible = True
            ' UpdateSettings writes developer keys only when this box has text, so clearing it
            ' stops an earlier entry from being saved to another field.
            DirectCast(Me.Parent, CustomContainer).txtDeveloper.Text = ""

            ' CInt(True) is -1, so 0 means a left-column field, and the panel opens at that
            ' field's right edge. For a right-column field, the panel's right edge meets the left
            ' of the field's SplitterPanel.
            If CInt(nCurrentField.RightSide) = 0 Then DirectCast(Me.Parent, CustomContainer).pnlSettings.Left = nCurrentField.Right Else DirectCast(Me.Parent, CustomContainer).pnlSettings.Left = DirectCast(nCurrentField.Parent, SplitterPanel).Left - DirectCast(Me.Parent, CustomContainer).pnlSettings.Width
            ' Records the field's top for the Reposition call that follows.
            CurrentPosPanel = nCurrentField.Top

            Call DirectCast(Me.Parent, CustomContainer).Reposition(False)
        Else
            DirectCast(Me.Parent, CustomContainer).pnlSettings.Visible = False
        End If
    End Sub

End Class
