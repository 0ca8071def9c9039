''' <summary>
''' Lets the user choose which forms, and which of their check-box and drop-down fields, go into
''' custom reports. The choice is kept as a comma-terminated string in gCustomReportFields. Load
''' reads the saved string from the "cstrpt" value of the "trwd" record. It then lists every form
''' whose glbShowGrid key is not "1", followed by that form's qualifying fields, and ticks the
''' entries the string names. btnOk_Click rebuilds the string from the ticked entries and writes it
''' back.
''' </summary>
Public Class frmCustomReportOptions

    ''' <summary>
    ''' Holds one key per chkFields item at the same index: the form idcode for a form entry, or
    ''' idcode.FieldName for a field entry.
    ''' </summary>
    Dim nArray As New List(Of String)

    Private Sub frmCustomReportOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim nCount As Integer
        Dim formName As String = ""
        Dim idCode As String = ""
        Dim labelName As String
        Dim fieldType As String
        Dim tempForm As New CustomForm

        If InputSelectID("trwd", 1, 0, 0) = True Then
            gCustomReportFields = InputGet("cstrpt", INPUTEnum.InputData, False, 0)
        End If
        InputCloseSelect(0)

        nArray.Clear()
        tempForm.InitTempForm()
        chkFields.Items.Clear()

        SelQuery("SELECT * FROM tform", 0, 0, True)
        While slsGetRow(0)
            formName = InputGet("formname", INPUTEnum.InputData, False, 0)
            idCode = InputGet("idcode", INPUTEnum.InputData, False, 0)
            tempForm.LoadData(InputGet("data", INPUTEnum.InputData, True, 0))
            nCount = CInt(tempForm.LoadFieldKey(-1, 21230, "glbField_Count", -1))

            If tempForm.LoadFieldKey(-1, 33439, "glbShowGrid", -1) <> "1" Then
                chkFields.Items.Add("[" & formName & "]")
                nArray.Add(idCode)
                ' A form entry is ticked when its idcode is one of the entries in the saved string.
                If InStr("," & gCustomReportFields, "," & idCode & ",") > 0 Then
                    chkFields.SetItemChecked(nArray.Count - 1, True)
                End If

                For i As Integer = 0 To nCount - 1
                    fieldType = CStr(tempForm.LoadFieldKey(i, 4725, "FieldType", -1))
                    If fieldType = "Check Box" Or fieldType = "Drop Down Menu" Then
                        labelName = CStr(tempForm.LoadFieldKey(i, 23645, "LabelName", -1))
                        chkFields.Items.Add("[" & formName & "] " & labelName)
                        nArray.Add(idCode + "." + tempForm.LoadFieldKey(i, 65172, "FieldName", -1))
                        ' Prefixing "," to the saved string and wrapping the key in commas matches
                        ' whole entries only. For example, "x,x.f1," contains ",x.f1," but not
                        ' ",x.f,".
                        If InStr("," & gCustomReportFields, "," & nArray(nArray.Count - 1) & ",") > 0 Then
                            chkFields.SetItemChecked(nArray.Count - 1, True)
                        End If
                    End If
                Next
            End If
        End While
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        gCustomReportFields = ""
        For i As Integer = 0 To nArray.Count - 1
            If chkFields.GetItemChecked(i) Then
                ' Each ticked key is followed by a comma, giving for example "x,x.f1,", the format
                ' Load checks against.
                gCustomReportFields = gCustomReportFields & nArray(i) & ","
            End If
        Next

        InputClear("trwd")
        InputAdd(gCustomReportFields, "cstrpt", INPUTEnum.InputData, False)
        InputUpdate(1, False, 0)
        Close()
    End Sub

End Class
