''' <summary>
''' Lets the user tick which listFields entries to link as client fields and choose one field of a
''' service as the description. The caller sets FieldList, DescriptionField and ServiceName first.
''' Load restores the ticks and the selection, and the OK button writes both values back and closes
''' the form. Checklist rows follow listFields order, and cmbDescription items follow
''' listServiceFields order.
''' </summary>
Public Class frmLinkClientFields

    ''' <summary>
    ''' Saved as "ClientFieldCount=n;;" followed by "CFi=field;;" pairs; on load a field starts
    ''' checked when a "CFi=field;;" pair names it exactly.
    ''' </summary>
    Public FieldList As String
    Public DescriptionField As String
    Public ServiceName As String
    Public listServiceFields As New List(Of String)

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        On Error Resume Next

        Dim j As Integer
        Dim k As Integer

        k = 0
        FieldList = ""
        ' Row j of the checklist is taken as listFields(j), because Load adds the rows in that
        ' order. k counts only ticked rows, so the CF indices run from 0 with no gaps.
        For j = 0 To listFields.Count - 1
            If chkClientFields.GetItemChecked(j) = True Then
                FieldList += "CF" + JStrL(k) + "=" + listFields(j).Field + ";;"
                k = k + 1
            End If
        Next j

        ' The count is known only after the loop, so it is put in front last. Ticking the first
        ' and third of three fields gives the header, then CF0 and CF1 naming those two fields.
        FieldList = "ClientFieldCount=" + JStrL(k) + ";;" + FieldList

        If Me.cmbDescription.Text.Length > 0 Then
            Dim sid As Integer = 0
            ' If the text matches no item, sid stays 0 and the first service field is used. The
            ' blank item that Load appends is never reached, because empty text skips this block.
            For j = 0 To Me.cmbDescription.Items.Count - 1
                If Me.cmbDescription.Text = Me.cmbDescription.Items(j) Then
                    sid = j
                    Exit For
                End If
            Next
            Me.DescriptionField = listServiceFields(sid)
        End If

        Me.Close()

    End Sub

    Private Sub frmLinkClientFields_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        On Error Resume Next

        Dim j As Integer

        chkClientFields.Items.Clear()
        For j = 0 To listFields.Count - 1
            chkClientFields.Items.Add(listFields(j).Label)
            ' The search starts just past the first ;; so the ClientFieldCount header is skipped.
            ' With no ;; at all, InStr gives 0 and the search starts at 1.
            If InStr(InStr(FieldList, ";;") + 1, FieldList, "=" + listFields(j).Field + ";;") > 0 Then
                chkClientFields.SetItemChecked(chkClientFields.Items.Count - 1, True)
            End If
        Next j

        Me.cmbDescription.Items.Clear()
        Me.cmbDescription.Text = ""
        Me.listServiceFields.Clear()

        Dim k_service As Integer
        For Each fObj In gListForm
            k_service = fObj.fList.GetValue(-1, 21230, "glbField_Count", -1)
            If fObj.IDCode = Me.ServiceName Then
                For j = 0 To k_service - 1
                    ' Fields whose FieldDelete value is non-zero are left out of both lists
                    ' together, which keeps their indices aligned.
                    If Val(fObj.fList.GetValue(j, 29405, "FieldDelete", -1)) = 0 Then
                        Me.cmbDescription.Items.Add(fObj.fList.GetValue(j, 23645, "LabelName", -1))
                        Me.listServiceFields.Add(fObj.fList.GetValue(j, 65172, "FieldName", -1))
                        If fObj.fList.GetValue(j, 65172, "FieldName", -1) = Me.DescriptionField Then
                            Me.cmbDescription.Text = fObj.fList.GetValue(j, 23645, "LabelName", -1)
                        End If
                    End If
                Next
                Exit For
            End If
        Next

        Me.cmbDescription.AutoCompleteMode = AutoCompleteMode.Append
        Me.cmbDescription.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbDescription.AutoCompleteSource = AutoCompleteSource.ListItems
        Me.cmbDescription.Items.Add("")

    End Sub

End Class
