''' <summary>
''' Lets the user build a calculation formula from the custom form's numeric and date fields, test
''' it, and save it. Load fills Fields and FieldCount from GetDecimalDateFields, and later steps
''' depend on those arrays. CalcString checks each bracketed name against that list. It then
''' evaluates a copy with the test value put in place of each name, and returns a second copy with
''' each name replaced by its IDCode. Save stores that coded formula with the raw text and sets
''' FSave, so closing the form does not ask again.
''' </summary>
Public Class frmMath
    Private FieldCount As Long
    Private Fields() As CustomForm.ColumnInfo
    Private CurrentIndex As Long
    Private LastWas2 As Boolean
    Private FSave As Boolean
    Public This_CodeID As String

    Private Sub frmMath_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        Dim i As Long

        FSave = False

        cmbFieldName.Items.Clear()

        frmCustomForm.CustomContainer1.CustomForm1.GetDecimalDateFields(Fields, FieldCount)

        For i = 0 To FieldCount - 1
            ' Leaves out the field whose IDCode equals This_CodeID, so the formula cannot pick it.
            If This_CodeID <> Fields(i).IDCode Then
                cmbFieldName.Items.Add(Fields(i).Name)
            End If
        Next

        cmbFieldName.AutoCompleteMode = AutoCompleteMode.Append
        ' DropDownList allows only listed names, so text inserted by btnAdd always matches a known
        ' field.
        cmbFieldName.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFieldName.AutoCompleteSource = AutoCompleteSource.ListItems
    End Sub

    Private Sub Save()
        On Error Resume Next

        Dim sOut1, sOut2 As String

        sOut2 = ""
        sOut1 = CalcString(sOut2)

        ' An empty result means a name check or the evaluation failed, so nothing is stored and
        ' the form stays open.
        If Len(sOut1) > 0 Then
            frmCustomForm.CustomContainer1.CustomForm1.SaveTotalCalc(sOut1, sOut2)
            FSave = True
            Close()
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        On Error Resume Next

        Save()
    End Sub

    Private Sub frMath_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        On Error Resume Next

        If Len(txtCalcString.Text) > 0 And FSave = False Then
            If MsgBox("Do you want to save changes?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Save()
                ' If the user chose Yes but the save failed, closing is cancelled so the typed
                ' formula is not lost.
                If FSave = False Then e.Cancel = True
            End If
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        On Error Resume Next

        Dim i As Long

        i = txtCalcString.SelectionStart()

        ' Inserts the bracketed name at the caret rather than at the end.
        txtCalcString.Text = txtCalcString.Text.Insert(CInt(i), "[" + cmbFieldName.Text + "]")
    End Sub

    Function CalcString(ByRef sout2 As String, Optional showbox As Boolean = False) As String
        On Error Resume Next

        Dim i, L, J, K As Long, fstart As Boolean
        Dim fselect As Boolean, ExprStr As String
        Dim sTemp As String, dValue As Double, fok As Boolean, calc1 As mcCalc

        fstart = False
        fselect = False

        L = Len(txtCalcString.Text)
        ' Pairs each "[" with the next "]"; text after an unmatched "[" is never checked.
        For i = 1 To L
            If (fstart = False And Mid(txtCalcString.Text, i, 1) = "[") Then
                fstart = True
                J = i
            End If
            If (fstart = True And Mid(txtCalcString.Text, i, 1) = "]") Then
                K = i
                ExprStr = Mid(txtCalcString.Text, J + 1, K - J - 1)
                fselect = False
                ' J is reused here, which is fine only because fstart is reset before the next "["
                ' sets J again.
                For J = 0 To FieldCount - 1
                    If This_CodeID <> Fields(J).IDCode Then
                        If (Fields(J).Name = ExprStr) Then
                            fselect = True
                        End If
                    End If
                Next

                If (fselect = False) Then
                    MsgBox("Expression Error: " + ExprStr)
                    Return ""
                End If

                fstart = False
            End If
        Next

        calc1 = New mcCalc
        Dim sTemp2 As String
        sTemp2 = ""
        sTemp = txtCalcString.Text

        ' The caller gets the formula exactly as typed, before any substitution.
        sout2 = sTemp
        sTemp2 = sTemp
        For J = 0 To FieldCount - 1
            ' For "[Price]*[Qty]" with test value 3, sTemp becomes "3*3" for evaluation, while
            ' sTemp2 swaps each name for that field's IDCode.
            sTemp2 = Replace(sTemp2, "[" + Fields(J).Name + "]", Fields(J).IDCode)
            sTemp = Replace(sTemp, "[" + Fields(J).Name + "]", txtTestValue.Text)
        Next

        ' fok reports whether the expression parsed; dValue is only shown, never returned.
        dValue = calc1.evaluate(sTemp, fok)

        If (showbox = True) Then MsgBox("Expression Result = " + JStrL(dValue))
        If (fok = True) Then
            Return sTemp2
        Else
            Return ""
        End If
    End Function

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        On Error Resume Next

        Dim sOut1 As String

        sOut1 = ""
        ' Test passes showbox so the result is shown; the returned string and sOut1 are ignored.
        CalcString(sOut1, True)
    End Sub

    Private Sub cmbFieldName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFieldName.SelectedIndexChanged

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        On Error Resume Next

        LaunchHelp("h_design.html#calculate", "")
    End Sub
End Class
