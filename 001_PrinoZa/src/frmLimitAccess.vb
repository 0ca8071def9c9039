''' <summary>
''' Checked-list dialog over the tform rows of type "2" (compared in encrypted form), used in one of
''' two modes that the caller sets before showing it. In mode 0 it is a multi-select with an "ALL"
''' entry first; it is preselected from "[idcode]" tokens in input and returns the checked items in
''' output in the same format. In mode 1 it acts as a single choice: on closing it opens
''' frmUserPermission with the chosen row's read and write permissions, saves the result back to
''' that row and reloads it. The ItemCheck handler keeps the checks consistent with the mode.
''' </summary>
Public Class frmLimitAccess
    ''' <summary>
    ''' list_services_name runs parallel to the checklist items, including "ALL" in mode 0; list_id
    ''' has no "ALL" entry, so it lines up with the items only in mode 1, the only mode that reads
    ''' it.
    ''' </summary>
    Private list_services_name As New List(Of String)
    Private list_id As New List(Of Long)
    Public output As String
    Public input As String = ""
    Public Mode As Integer = 0
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub frmLimitAccess_Load(sender As Object, e As EventArgs) Handles Me.Load
        output = ""
        chkListServices.Items.Clear()
        list_services_name.Clear()
        list_id.Clear()

        If Mode = 0 Then
            chkListServices.Items.Add("ALL")
            list_services_name.Add("ALL")
        End If

        SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' ORDER BY formname", 0, 0, True)
        Do While CBool(slsGetRow(0))
            Dim matter As String = InputGet("idcode", 2, False, 0)
            list_services_name.Add(matter)
            chkListServices.Items.Add(InputGet("formname", 2, False, 0))
            list_id.Add(Long.Parse(InputGet("id", 0, False, 0)))
        Loop
        Dim selected As Boolean = False
        ' Len of Nothing is 0, so this test passes whenever input is not Nothing; an empty string
        ' simply matches nothing.
        If Not IsNothing(input) Or Len(input) > 0 Then
            For i As Integer = 0 To list_services_name.Count - 1
                If Not IsNothing(input) Then
                    ' An item is checked if its bracketed idcode appears anywhere in input, e.g.
                    ' "[A][B]" checks the items whose idcodes are A and B. Each SetItemChecked
                    ' call raises ItemCheck, so in mode 1 only the last match stays checked.
                    If input.LastIndexOf("[" & list_services_name(i) & "]") >= 0 Then
                        selected = True
                        chkListServices.SetItemChecked(i, True)
                    End If
                End If
            Next
        End If
        ' With no match, mode 0 falls back to checking "ALL" at index 0.
        If Mode = 0 And Not selected Then
            chkListServices.SetItemChecked(0, True)
        End If
    End Sub

    Private Sub chkListServices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkListServices.SelectedIndexChanged

    End Sub

    Private Sub frmLimitAccess_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        input = ""
        If Mode = 0 Then
            For i As Integer = 0 To chkListServices.Items.Count - 1
                If chkListServices.GetItemChecked(i) Then
                    ' output collects the checked idcodes in list order, e.g. "[ALL]" or "[A][B]".
                    output &= "[" & list_services_name(i) & "]"
                End If
            Next
        Else
            Dim tIndex As Integer = -1
            For i As Integer = 0 To list_services_name.Count - 1
                If chkListServices.GetItemChecked(i) Then
                    tIndex = i
                    Exit For
                End If
            Next
            ' Cancelling the close keeps the dialog open until a service is checked.
            If tIndex = -1 Then
                e.Cancel = True
                Exit Sub
            End If
            InputCloseSelect(0)
            SelQuery("SELECT * FROM tform WHERE idcode='" + InputEncrypt(list_services_name(tIndex), 2, False) + "'", 0, 0, True)

            If CBool(slsGetRow(0)) Then
                With frmUserPermission
                    .WritePermission = InputGet("write", 2, False, 0)
                    .ReadPermission = InputGet("read", 2, False, 0)

                    InputCloseSelect(0)
                    .UserID = 0
                    ' The permission dialog is modal, so the values written below are the ones it
                    ' holds after the user closes it; if no row was found it is not shown, and its
                    ' current values are written.
                    .ShowDialog(Me)
                End With
            End If
            InputClear("tform")
            InputAdd(frmUserPermission.WritePermission, "write", 2, False)
            InputAdd(frmUserPermission.ReadPermission, "read", 2, False)
            ' The update targets the chosen item's row id; indexing list_id by tIndex relies on
            ' mode 1 having no "ALL" entry.
            InputUpdate(list_id(tIndex), False, 0)
            ReloadForm(list_services_name(tIndex))


        End If
    End Sub

    Private Sub chkListServices_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkListServices.ItemCheck

        ' ItemCheck fires before the new state applies; the SetItemChecked calls below raise
        ' nested events with NewValue Unchecked, and those change nothing further.
        If Mode = 1 Then
            If e.NewValue = CheckState.Checked Then
                For i As Integer = 0 To chkListServices.Items.Count - 1
                    If e.Index <> i Then
                        chkListServices.SetItemChecked(i, False)
                    End If
                Next
            End If

        Else
            ' Mode 0: checking "ALL" clears every service, and checking any service clears "ALL",
            ' so "ALL" and a service are not left checked together.
            If e.Index = 0 And (e.NewValue = CheckState.Checked) Then
                For i As Integer = 1 To chkListServices.Items.Count - 1
                    If e.Index <> i Then
                        chkListServices.SetItemChecked(i, False)
                    End If
                Next
            End If
            If (e.Index) > 0 And (e.NewValue = CheckState.Checked) Then
                chkListServices.SetItemChecked(0, False)
            End If
        End If

    End Sub
End Class
