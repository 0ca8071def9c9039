' Lets the user map the columns of a comma-separated file to client-detail fields, then imports
' each data row of that file into tclientdetails. Load fills the target list from the
' tclientdetails form definition, keeping nArray and nArrayEncrypted aligned index for index with
' its items, and fills the source list from the file's header line. Add and Delete keep
' nFromArray, nToArray and lstConvert in step. The import looks up each header column through
' FindInConvList to pick the field and encryption flag for every value, so FileName and FileType
' must be set before the form loads.
Option Explicit On
Imports System.IO

Public Class frmMatchFields
    ''' <summary>
    ''' Internal field names, one per cmbToFields item and at the same index, so a combo selection
    ''' index can be turned into a field name.
    ''' </summary>
    Dim nArray As New List(Of String)
    Dim nFromArray As New List(Of String)
    Dim nToArray As New List(Of String)
    ''' <summary>
    ''' Encryption flag for each entry of nArray, at the same index.
    ''' </summary>
    Dim nArrayEncrypted As New List(Of Integer)
    Public FileName As String
    Public FileType As String
    Private Sub frmMatchFields_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ThisTable As String = ""
        Dim nFieldCount As Integer
        Dim ThisFieldName As String
        Dim enc As Integer
        Dim tForm As New CustomForm

        'if we have not read the field info then do so
        If mdlDatabase.InputSelectID("trwd", 1, 0, 0) = True Then
            gCustomReportFields = mdlDatabase.InputGet("cstrpt", 2, False, 0)
        End If
        ' Runs on both branches, so the select opened above is closed before the tform query below
        ' uses the same last argument 0.
        mdlDatabase.InputCloseSelect(0)

        Me.lstConvert.Items.Clear()
        Me.nArray.Clear()

        tForm.InitTempForm()
        Me.cmbToFields.Items.Clear()
        mdlDatabase.SelQuery("SELECT * FROM tform", 0, 0, True)
        Do While mdlDatabase.slsGetRow(0)
            ThisTable = mdlDatabase.InputGet("formname", 2, False, 0)
            ' Only the tclientdetails form supplies target fields; every other tform row is read
            ' and skipped.
            If mdlDatabase.InputGet("idcode", 2, False, 0) = "tclientdetails" Then
                tForm.LoadData(mdlDatabase.InputGet("data", 2, True, 0))
                nFieldCount = tForm.LoadFieldKey(-1, 21230, "glbField_Count", -1)
                If tForm.LoadFieldKey(-1, 33439, "glbShowGrid", -1) <> "1" Then
                    Me.cmbToFields.Items.Add("[" & ThisTable & "] ID")
                    Me.cmbToFields.Items.Add("[" & ThisTable & "] Date Created")
                    ' ID and Date Created have no form field entry, so their names and a 0
                    ' encryption flag are added by hand to keep the three lists aligned.
                    Me.nArray.Add("id")
                    Me.nArray.Add("date")
                    Me.nArrayEncrypted.Add(0)
                    Me.nArrayEncrypted.Add(0)
                    For t As Integer = 0 To nFieldCount - 1
                        tForm.LoadFieldKey(t, 4725, "FieldType", -1)
                        ThisFieldName = tForm.LoadFieldKey(t, 23645, "LabelName", -1)
                        Me.cmbToFields.Items.Add("[" & ThisTable & "] " & ThisFieldName)
                        Me.nArray.Add(tForm.LoadFieldKey(t, 65172, "FieldName", -1))
                        enc = tForm.IsEncrypted(t)
                        Me.nArrayEncrypted.Add(enc)
                    Next
                End If
            End If
        Loop
        Me.cmbToFields.AutoCompleteMode = AutoCompleteMode.[Append]
        Me.cmbToFields.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbToFields.AutoCompleteSource = AutoCompleteSource.ListItems

        Me.cmbFromField.Items.Clear()
        ' The extension is compared case-insensitively, so ".cvs" also matches; any other type
        ' leaves the source list empty.
        If UCase(Me.FileType) = ".CVS" Then  'its a CVS file
            Me.cmbFromField.Items.Add("[Generate ID]")
            Me.cmbFromField.Items.Add("[Generate Date]")
            ' These two entries come first in nFromArray, which is why Delete and FindInConvList
            ' skip the difference in counts between nFromArray and nToArray.
            Me.nFromArray.Add("[Generate ID]")
            Me.nFromArray.Add("[Generate Date]")
            Dim textLine() As String
            textLine = System.IO.File.ReadAllLines(Me.FileName)
            For Each st As String In textLine
                ' Only the first line is split, on every comma; Exit For stops after it, and an
                ' empty file leaves just the two generate entries.
                Dim items() As String = st.Split(",")
                For t As Integer = 0 To items.GetUpperBound(0)
                    Me.cmbFromField.Items.Add(items(t))
                Next
                Exit For
            Next

            Me.cmbFromField.AutoCompleteMode = AutoCompleteMode.[Append]
            Me.cmbFromField.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cmbFromField.AutoCompleteSource = AutoCompleteSource.ListItems

        End If

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If Me.cmbFromField.Text.Length = 0 Then
            MsgBox("Select From Field")
            Exit Sub
        End If
        If Me.cmbToFields.Text.Length = 0 Then
            MsgBox("Select To Field")
            Exit Sub
        End If
        ' btnDelete removes the same index from lstConvert and nToArray, and from nFromArray after
        ' its two generate entries, so every Add must append to all three.
        Me.nFromArray.Add(Me.cmbFromField.Text)
        ' cmbToFields is a drop-down list, so non-empty text means a real selection whose index
        ' also points into nArray.
        Me.nToArray.Add(Me.nArray.Item(Me.cmbToFields.SelectedIndex))
        Me.lstConvert.Items.Add(Me.cmbFromField.Text & " ----> " & Me.cmbToFields.Text)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If Me.lstConvert.SelectedIndex <> -1 Then
            Dim selIndex As Integer = Me.lstConvert.SelectedIndex
            Me.lstConvert.Items.RemoveAt(selIndex)
            ' With the two generate entries present the offset is 2: three mappings give
            ' nFromArray 5 items, so selIndex 0 removes item 2.
            Me.nFromArray.RemoveAt(selIndex + Me.nFromArray.Count - Me.nToArray.Count)
            Me.nToArray.RemoveAt(selIndex)
        End If
    End Sub

    ''' <summary>
    ''' Returns True on the first mapping whose source equals ArrayCol. FieldName and Encrypted are
    ''' then filled from it. ID and ForceInsert are changed only when [Generate ID] is mapped to id,
    ''' and otherwise keep their earlier values.
    ''' </summary>
    Public Function FindInConvList(ArrayCol As String, ByRef FieldName As String, ByRef Encrypted As Integer, ByRef ID As Long, ByRef ForceInsert As Boolean)
        For i As Integer = 0 To Me.nToArray.Count - 1
            If ArrayCol = Me.nFromArray(i + Me.nFromArray.Count - Me.nToArray.Count) Then
                FieldName = Me.nToArray(i)
                ' The encryption flag is found by looking up the field name in nArray, not by the
                ' mapping's position.
                Encrypted = Me.nArrayEncrypted(Me.nArray.IndexOf(FieldName))

                ' Asking for a new client ID here gives each imported row its own ID and marks the
                ' row as an insert.
                If FieldName = "id" And ArrayCol = "[Generate ID]" Then
                    ForceInsert = True
                    ID = mdlDatabase.GenerateClientID()
                End If

                Return (True)
            End If
        Next
        Return (False)
    End Function
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim firstLine() As String = Nothing
        Dim first As Integer = 0
        Dim ThisField As String = ""
        Dim CEncrypted As Integer = 0
        Dim ClientID As Long = 0
        Dim ForceInsert As Boolean = False
        If UCase(Me.FileType) = ".CVS" Then
            Dim textLine() As String
            textLine = System.IO.File.ReadAllLines(Me.FileName)
            For Each st As String In textLine
                ' The first line is the header. Its column t names the field for column t of every
                ' later row; values past the header's last column have no field and are skipped.
                If first = 0 Then
                    firstLine = st.Split(",")
                Else
                    ' Clears earlier input for tclientdetails so each row is written from its own
                    ' values only.
                    mdlDatabase.InputClear("tclientdetails")
                    Dim items() As String = st.Split(",")
                    ' Runs once per row before the columns, so a generated ID is ready for
                    ' InputUpdate; ClientID and ForceInsert are declared outside the loop, so
                    ' without this mapping they keep their values from earlier rows.
                    FindInConvList("[Generate ID]", ThisField, CEncrypted, ClientID, ForceInsert)
                    ' A row shorter than the header stops at its own last value, e.g. a 6-column
                    ' header and a 4-value row give t = 0 to 3.
                    For t As Integer = 0 To Math.Min(items.GetUpperBound(0), firstLine.GetUpperBound(0))
                        If FindInConvList(firstLine(t), ThisField, CEncrypted, ClientID, ForceInsert) = True Then
                            mdlDatabase.InputAdd(items(t), ThisField, CEncrypted, False)
                        End If
                    Next
                    ' Writes the collected values for this row under ClientID, as an insert when
                    ' ForceInsert is set.
                    mdlDatabase.InputUpdate(ClientID, ForceInsert, 0)

                End If
                first = first + 1
            Next
        End If
    End Sub
End Class
