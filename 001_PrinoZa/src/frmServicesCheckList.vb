''' <summary>
''' Shows a checklist dialog that lists either service forms plus outlet names, or active access
''' levels from tal, depending on IsGroup. On load, the lists are filled and entries whose keys
''' appear in ListString are pre-checked. ListI is kept parallel to chkServices so that each row
''' index maps to its key. On closing, ListString is rebuilt from the checked rows, so a caller
''' reads it after the form closes.
''' </summary>
Public Class frmServicesCheckList
    Public ListString As String
    Dim Count As Integer = 0
    Dim ListI() As String
    Public IsGroup As Boolean

Private Sub frmServicesCheckList_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next

    Count = 0
    Dim Total As Long
    Dim TempString As String, TmpS As String
    chkServices.Items.Clear()
    If IsGroup = False Then
        Label1.Text = "Select Services"
        chkServices.Items.Add("[ALL]")

        ' This first pass only counts the services so ListI can be sized; the query at 27 then
        ' walks the same rows again to collect their idcodes.
        SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'", 0, 0, True)
        Do While slsGetRow(0)
            chkServices.Items.Add(InputGet("formname", 2, False, 0))
            Count += 1
        Loop
        InputCloseSelect(0)

        ReDim ListI(Count + 1)
        SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "'", 0, 0, True)
        ListI(0) = "ALL_SERVICES"

        ' ALL_SERVICES is matched as a plain substring, while ids are wrapped in commas below so
        ' that id 1 does not match inside ",12,".
        If InStr(ListString, ListI(0)) > 0 Then
            chkServices.SetItemChecked(0, True)
        End If
        ' Restarting at 1 keeps ListI and chkServices aligned, since index 0 is [ALL] in both.
        Count = 1
        Do While slsGetRow(0)
            ListI(Count) = InputGet("idcode", 2, False, 0)
            If InStr("," & ListString & ",", "," & ListI(Count) & ",") > 0 Then
                chkServices.SetItemChecked(Count, True)
            End If
            Count += 1
        Loop
        InputCloseSelect(0)

        pnlOffices.Visible = True
        chkOffice.Items.Clear()
        SelQuery("SELECT * FROM toutlet", 0, 0, True)
        chkOffice.Items.Add("[ALL]")
        Do While slsGetRow(0)
            TempString = InputGet("name", 2, False, 0)
            ' Blank outlet names are skipped, so office rows have no ListI keys and are saved by
            ' name instead.
            If Len(Trim(TempString)) > 0 Then
                chkOffice.Items.Add(TempString)
            End If
        Loop
        InputCloseSelect(0)
        Dim i As Integer
        For i = 0 To chkOffice.Items.Count - 1
            If InStr(ListString, "[" & chkOffice.Items(i) & "]") > 0 Then
                chkOffice.SetItemChecked(i, True)
            End If
        Next i
    Else
        Dim c As Integer = 0
        ' Slots are sized from all tal rows, inactive ones included, leaving room for [ALL] plus
        ' every active row.
        Total = GetTotal("tal", 0, 0, True)
        ReDim ListI(Total)
        chkServices.Items.Add("[ALL]")
        If InStr(ListString, chkServices.Items(0).ToString) > 0 Then
            chkServices.SetItemChecked(0, True)
        End If
        ListI(c) = chkServices.Items(0).ToString
        c += 1
        SelQuery("SELECT * FROM tal", 0, 0, True)
        Do While slsGetRow(0)
            If GetBool(InputGet("active", 2, False, 0)) = True Then
                TmpS = InputGet("name", 2, False, 0)
                ListI(c) = "[" & InputGet("id_code", 2, False, 0) & "]"
                chkServices.Items.Add(TmpS)
                ' Bracketing the id keeps the match exact: "[1]" is not found in ",[12]".
                If InStr(ListString, ListI(c)) > 0 Then
                    chkServices.SetItemChecked(chkServices.Items.Count - 1, True)
                End If
                c += 1
            End If
        Loop
        InputCloseSelect(0)
        Label1.Text = "Select Access Levels"
        pnlOffices.Visible = False
    End If
End Sub

Private Sub frmServicesCheckList_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    On Error Resume Next
    Dim i As Integer
    ListString = ""
    For i = 0 To chkServices.Items.Count - 1
        If chkServices.GetItemChecked(i) = True Then
            ' This relies on the index alignment built on load. Each key is prefixed with a comma,
            ' e.g. ",ALL_SERVICES,5,[Head]".
            ListString &= "," & ListI(i)
        End If
    Next
    For i = 0 To chkOffice.Items.Count - 1
        If chkOffice.GetItemChecked(i) = True Then
            ListString += ",[" + chkOffice.Items(i) + "]"
        End If
    Next
End Sub
Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
    On Error Resume Next
    Me.Close()
End Sub

Private Sub chkOffice_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkOffice.ItemCheck
    On Error Resume Next
    ' ItemCheck fires before the change, so e.NewValue is the state about to be applied.
    Call SelectAllList(e.Index, e.NewValue, chkOffice)
End Sub

Private Sub chkServices_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkServices.ItemCheck
    On Error Resume Next
    Call SelectAllList(e.Index, e.NewValue, chkServices)
End Sub
End Class
