''' <summary>
''' Lists the forms in table tform, marks each one √ or X for the current employee, and lets the
''' user open the chosen form or, as an administrator, delete it along with its data. Load calls
''' RefreshList to build the list and then SelectForm. Whenever the selection changes, the fields
''' ServiceName, Permission, tID and ServiceSelected are reloaded from the chosen row. The open,
''' double-click, Enter and delete handlers then act on those fields. When gOpenForm names a listed
''' form and that form is permitted, the matching form opens at once without user input.
''' </summary>
Public Class frmServiceForms

    ''' <summary>
    ''' Holds the record id read back with Val from the name cell's Tag. -1 means no row has been
    ''' selected yet, and delete does nothing in that state.
    ''' </summary>
    Private tID As Long = -1

    Private ServiceSelected As String
    ''' <summary>
    ''' Copies the selected row's first column. "X" is also the reset value, so the open paths
    ''' refuse an unpermitted row and an empty selection alike.
    ''' </summary>
    Private Permission As String
    Public ServiceName As String = ""
    ''' <summary>
    ''' When True, the open paths only close the form and leave ServiceName for the caller to read.
    ''' </summary>
    Public SelectOnly As Boolean
    ''' <summary>
    ''' When 1, every type-2 form is listed and access is judged from the read list instead of the
    ''' write list.
    ''' </summary>
    Public AllServices As Long

    ''' <summary>
    ''' Set True only by btnCancel_Click; Load resets it to False.
    ''' </summary>
    Public Cancel As Boolean

    ''' <summary>
    ''' Finds the row whose name equals gOpenForm; if several rows match, the last one wins. A
    ''' permitted match opens at once. Otherwise the selection handler reruns, so the state matches
    ''' the row RefreshList selected.
    ''' </summary>
    Public Sub SelectForm()
        On Error Resume Next
        If gOpenForm.Length > 0 Then
            btnOpen.Enabled = False
            btnDelete.Enabled = False
            ServiceSelected = ""
            Permission = "X"
            ServiceName = ""
            For t As Integer = 0 To lvServices.Items.Count - 1
                If gOpenForm = lvServices.Items(t).SubItems(1).Text Then
                    ServiceName = lvServices.Items(t).Tag
                    Permission = lvServices.Items(t).Text
                    tID = Val(lvServices.Items(t).SubItems(1).Tag)
                    ServiceSelected = lvServices.Items(t).SubItems(1).Text
                    btnOpen.Enabled = True
                    btnDelete.Enabled = True
                End If
            Next

            If Permission <> "X" Then
                Open()
            Else
                lvServices_SelectedIndexChanged(lvServices, EventArgs.Empty)
            End If


        End If
    End Sub

    Private Sub frmServiceForms_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        Cancel = False

        btnOpen.Enabled = False
        If gEditMode = 1 Then
            btnDelete.Visible = True
        Else
            btnDelete.Visible = False
        End If

        ' The list must be filled before SelectForm can search it.
        RefreshList()

        SelectForm()
    End Sub

    Private Sub RefreshList()
        On Error Resume Next

        ' The branches are tested in order, so edit mode or AllServices overrides the generic flag
        ' and any client filter.
        If gEditMode = 1 Or AllServices = 1 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' ORDER BY formname", 0, 0, True)
        ElseIf gGeneric = 1 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' AND generic='" + InputEncrypt("-1", 2, False) + "' ORDER BY formname", 0, 0, True)
        ElseIf frmClient.CustomContainer1.CustomForm1.ClientFilterID = 1 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' AND client='" + InputEncrypt("-1", 2, False) + "' ORDER BY formname", 0, 0, True)
        ElseIf frmClient.CustomContainer1.CustomForm1.ClientFilterID = 2 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' AND organization='" + InputEncrypt("-1", 2, False) + "' ORDER BY formname", 0, 0, True)
        ElseIf frmClient.CustomContainer1.CustomForm1.ClientFilterID = 3 Then
            SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' AND employee='" + InputEncrypt("-1", 2, False) + "' ORDER BY formname", 0, 0, True)
        End If
        Dim sFormName As String
        Dim s As String
        ' This local variable hides the field, so building the list leaves the current selection's
        ' permission untouched.
        Dim Permission As String
        Dim Read As String

        lvServices.Items.Clear()

        With lvServices
            ' Clear removes the columns as well as the items, so adding them again on each refresh
            ' does not duplicate them.
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True

            .Columns.Add("AL", 40)
            .Columns.Add("Service", 350)
            .Columns.Add("Form ID", 100)
            Do While slsGetRow(0)

                Dim iRow = New ListViewItem()
                s = InputGet("idcode", 2, False, 0)


                Read = InputGet("read", 2, False, 0)
                Permission = InputGet("write", 2, False, 0)

                If AllServices = 0 Then

                    ' Access is granted when the list is empty, when gAccessLevel is at most 1,
                    ' when the list is "[-1]" or "0", or when it contains the bracketed JStrL form
                    ' of gEmployeeID. For example, if that form is "7", the list "[3][7]" contains
                    ' "[7]", so the row gets √.
                    If Len(Permission) = 0 Or gAccessLevel <= 1 Or InStr(Permission, "[" + JStrL(gEmployeeID) + "]") > 0 Or Permission = "[-1]" Or Permission = "0" Then
                        iRow.Text = "√"
                    Else

                        iRow.Text = "X"

                    End If

                Else

                    If Len(Read) = 0 Or gAccessLevel <= 1 Or InStr(Read, "[" + JStrL(gEmployeeID) + "]") > 0 Or Read = "[-1]" Or Read = "0" Then
                        iRow.Text = "√"
                    Else

                        iRow.Text = "X"

                    End If

                End If


                sFormName = InputGet("formname", 2, False, 0)

                iRow.SubItems.Add(sFormName)
                ' The record id is stored on the name cell, which is where the selection handler
                ' reads tID from.
                iRow.SubItems(iRow.SubItems.Count - 1).Tag = InputGet("id", 0, False, 0)
                ' The idcode becomes ServiceName, which is the key that Open and delete both use.
                iRow.Tag = s
                iRow.SubItems.Add(ConvertCodeToNumber(s))

                lvServices.Items.Add(iRow)

            Loop

            InputCloseSelect(0)
        End With

        ' Selecting row 0 raises SelectedIndexChanged, so the state fields follow the new list.
        If lvServices.Items.Count > 0 Then
            lvServices.Items.Item(0).Selected = True
            lvServices.Select()
        End If


    End Sub

    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs)
        On Error Resume Next
        RefreshList()
    End Sub

    Private Sub lvServices_DoubleClick(sender As Object, e As EventArgs) Handles lvServices.DoubleClick
        On Error Resume Next
        ' The same rule as btnOpen_Click: "X" blocks the open and clears ServiceName.
        If Permission = "X" Then
            ServiceName = ""
            MsgBox("You do not have permission to this service")
        Else

            If SelectOnly = False Then
                Open()
                Me.Close()
            Else
                Me.Close()
            End If
        End If
    End Sub

    Private Sub lvServices_KeyDown(sender As Object, e As KeyEventArgs) Handles lvServices.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            If Permission = "X" Then
                ServiceName = ""
                MsgBox("You do not have permission to this service")
            Else
                Open()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The fields are reset before the loop so that a deselection leaves "X" and disabled buttons.
    ''' ServiceName is not reset, so callers check Permission before calling Open.
    ''' </summary>
    Private Sub lvServices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvServices.SelectedIndexChanged
        On Error Resume Next
        btnOpen.Enabled = False
        btnDelete.Enabled = False
        ServiceSelected = ""
        Permission = "X"

        For Each iIndex As Integer In lvServices.SelectedIndices
            ServiceName = lvServices.Items(iIndex).Tag
            Permission = lvServices.Items(iIndex).Text
            tID = Val(lvServices.Items(iIndex).SubItems(1).Tag)
            ServiceSelected = lvServices.Items(iIndex).SubItems(1).Text
            btnOpen.Enabled = True
            btnDelete.Enabled = True
        Next

    End Sub

    ''' <summary>
    ''' Does nothing while ServiceName is empty. Clearing gEditMode and gOpenForm afterwards stops a
    ''' later load of this form from reopening the same service.
    ''' </summary>
    Sub Open()
        On Error Resume Next
        If Len(ServiceName) > 0 Then
            If gEditMode = 1 Then
                frmFind.Hide()
                frmClient.Hide()
            End If
            ShowCustomForm(2, ServiceName, 0)
            gEditMode = 0
            gOpenForm = ""
            Me.Close()
        End If

    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        On Error Resume Next

        If Permission = "X" Then
            ServiceName = ""
            MsgBox("You do not have permission to this service")
        Else
            If SelectOnly = False Then
                Open()
                Me.Close()
            Else
                Me.Close()
            End If


        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        On Error Resume Next
        Cancel = True
        Me.Close()
    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub

    ''' <summary>
    ''' The frmLogin dialog must confirm administrator rights before anything is removed.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        On Error Resume Next
        frmLogin.CheckAdmin = True
        frmLogin.ShowDialog(Me)

        If frmLogin.IsAdmin = False Then
            MsgBox("You must be an administrator to execute a delete")
        Else

            If tID <> -1 Then

                Dim Result As MsgBoxResult

                Result = MsgBox("Warning all the records in " & ServiceSelected & " will be lost. Do you want to continue with the delete?", MsgBoxStyle.YesNo)

                If Result = MsgBoxResult.Yes Then
                    ' The catalogue rows in tform and tgservice are matched on the encrypted
                    ' idcode. The data table, however, is addressed by the plain idcode as its
                    ' table name.
                    ExeQuery("DELETE FROM tform WHERE idcode='" + InputEncrypt(ServiceName, 2, False) + "'", 0)
                    ExeQuery("DELETE FROM tgservice WHERE form_idcode='" + InputEncrypt(ServiceName, 2, False) + "'", 0)

                    'delete old tables

                    ExeQuery("DELETE FROM " & ServiceName, 0)
                    ExeQuery("Drop Table If Exists " & ServiceName, 0)

                    ' The select is closed before RefreshList issues a new query on the same
                    ' channel 0.
                    InputCloseSelect(0)
                    RefreshList()
                End If

            End If
        End If


    End Sub
End Class
