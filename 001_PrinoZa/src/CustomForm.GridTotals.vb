' Recomputes the derived values in a custom form's data grid: per-row total columns whose
' expressions come from each field's stored settings, running subtotals between marker rows, and
' formula rows built from earlier subtotals. CalcGridTotals first has OrderTotal rank the total
' fields. It then collects their grid columns and expressions, and puts in the values of fields
' that have no grid column. Finally it walks the rows once from top to bottom, so a subtotal or
' formula row only sees rows and named totals above it. The partial class also gets its
' settings-key enums, its row and column structures, and a dropdown handler that passes one
' field's choice on to the service type list.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    Public Structure ColumnInfo
        Dim Name As String
        Dim IDCode As String
        Dim Confidential As Boolean
        Dim Encrypted As Integer
        Dim Value As String
        Dim Value2 As String
        Dim Table As String
        Dim nOperator As String
        Dim nOperator2 As String
        Dim ColSizeToHeader As Boolean
        Dim Format As String
        Dim length As Integer
        Dim IsDate As Integer
        Dim IsDropDown As Integer
        Dim IsCheckBox As Integer
        Dim FType As String
        Dim OnChangeUpdateForm As Integer
        Dim VisibleIf As String
        Dim DSS_RefFieldName As String
        Dim DSS_RefFieldType As Integer
    End Structure
    ''' <summary>
    ''' Holds one subtotal or formula row for use by later formula rows. Name is the row's
    ''' first-cell text in brackets, so it matches a token like [Sub] in an (F= tag. Total is
    ''' indexed by grid column, and slot 0 (the label column) is never filled.
    ''' </summary>
    Public Structure TotalRow
        Dim Name As String
        Dim Total() As Double
    End Structure
    ''' <summary>
    ''' The nKey of a settings line is the CRC-16 of its key text (FormList.Add); 0 looks the
    ''' key up by its text instead.
    ''' </summary>
    Public Enum Key As UShort
        None = 0
    End Enum
    ''' <summary>
    ''' Each value is the nKey of a settings line, and the same key text has the same number in
    ''' every enum, e.g. FieldName is 65172 and FieldDelete is 29405.
    ''' </summary>
    Public Enum EnumKey As UShort
        glbField_Count = 21230
        DefaultValue = 5137
        DefaultFieldValue = 36684
        FieldDelete = 29405
        FieldName = 65172
        LabelName = 23645
    End Enum
    Public Enum enumCustomFormKey As UShort
        glbIDCode = 1299
        glbField_Count = 21230
    End Enum
    Public Enum enumCustomFieldKey As UShort
        DSS_RefFieldName = 11238
        DSS_RefFieldType = 50951
        FieldDelete = 29405
        FieldName = 65172
        FieldType = 4725
        Format = 60411
        FType = 4580
        ' A field's client types are stored as "ClientFilter" (UpdateSettings); the callers name
        ' them glbClientFilter with that key's nKey, as GetSummaryColumns does.
        glbClientFilter = 39988
        LabelName = 23645
        OnChangeUpdateForm = 8064
        RightSide = 25221
        Summary = 16804
        VisibleIf = 18711
    End Enum
    ''' <summary>
    ''' With an index, only that row's total columns are recomputed, but every subtotal and formula
    ''' row is still refreshed, because running sums read every row's current cells. Any exception
    ''' ends the pass silently, and rows already written keep their new values.
    ''' </summary>
    Sub CalcGridTotals(Optional index As Integer = -1)
        Dim i As Integer, xName As String, CalcField As String
        If Not DataGridView1.Visible Then Exit Sub

        Try
            Dim HcCalc As New mcCalc, bv As Boolean
            'If form is being used as a search form then get out
            If nFormSearch Then Exit Sub
            If gLoadingForm Then Exit Sub
            Dim TotCalcOrder As Long
            Dim CurCalcOrder As Long
            ' Clearing TotalCalcOrder on every field first keeps ranks from an earlier pass out of
            ' OrderTotal's ranking.
            For i = 0 To FieldCount - 1
                cstField(i).TotalCalcOrder = 0
            Next
            For i = 0 To FieldCount - 1
                'this is simpler than creating totalcalcorder field and having many null fields
                If LoadFieldKey(cstField(i).ID, 60411, "Format", -1) = "Total" Then
                    CurCalcOrder = 0
                    CalcField = LoadFieldKey(cstField(i).ID, 17091, "TotalCalc", -1)
                    ' An empty or "0" expression is not ranked, so that field keeps order 0 and is
                    ' still collected at xi = 0 below.
                    If Len(CalcField) > 0 And CalcField <> "0" Then 'This is a total field
                        OrderTotal(CalcField, CurCalcOrder, TotCalcOrder)
                    End If
                End If
            Next
            Dim nField As New List(Of Integer)
            Dim cName As New List(Of String)
            Dim xFName As String
            ' The lists are filled from the highest order down to 0, and nField(k) and cName(k)
            ' stay paired by index. A field whose name matches the Tag of several columns gets one
            ' entry per column.
            For xi As Long = TotCalcOrder To 0 Step -1
                For i = 0 To FieldCount - 1
                    If LoadFieldKey(cstField(i).ID, 60411, "Format", -1) = "Total" Then
                        If cstField(i).TotalCalcOrder = xi Then
                            xFName = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
                            For n As Integer = 0 To DataGridView1.Columns.Count - 1
                                If (xFName = DataGridView1.Columns(n).Tag) Then
                                    nField.Add(n)
                                    cName.Add(LoadFieldKey(cstField(i).ID, 17091, "TotalCalc", -1))
                                End If
                            Next
                        End If
                    End If
                Next
            Next

            Dim jFName As Boolean
            ' Fields with no grid column don't vary by row, so their names are replaced in every
            ' expression by their current form value. Val turns non-numeric text into 0, and Trim
            ' drops the leading space Str adds, e.g. 12.5 becomes "12.5".
            For k As Integer = 0 To cName.Count - 1
                For i = 0 To FieldCount - 1
                    jFName = False
                    xFName = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
                    For n As Integer = 0 To DataGridView1.Columns.Count - 1
                        If (xFName = DataGridView1.Columns(n).Tag) Then
                            jFName = True
                            Exit For
                        End If
                    Next
                    If Not jFName Then
                        cName(k) = Replace(cName(k), xFName, Trim(Str(Val(cstField(i).GetValue(-1, "", Nothing)))))
                    End If
                Next i
            Next k

            Dim TotalValue() As Double, nTotal As New List(Of TotalRow)
            ' Column 0 holds row labels and markers and is never summed. Sums start at 0, so rows
            ' above the first (TS) marker count toward the first (TE).
            ReDim TotalValue(DataGridView1.Columns.Count)
            'For each column create a total
            For Col As Integer = 0 To DataGridView1.Rows.Count - 1
                ' A "(TS)" marker starts a subtotal block by zeroing the sums; the marker row
                ' itself adds nothing.
                If (DataGridView1.Rows(Col).Cells(0).Tag = "(TS)") Then
                    For Cc As Integer = 1 To DataGridView1.Columns.Count - 1
                        TotalValue(Cc) = 0
                    Next
                ElseIf (DataGridView1.Rows(Col).Cells(0).Tag = "(TE)") Then
                    Dim T1 As New TotalRow
                    ReDim T1.Total(DataGridView1.Columns.Count)
                    For Cc As Integer = 1 To DataGridView1.Columns.Count - 1
                        ' Only read-only columns receive subtotals; editable columns keep their
                        ' cell values, and their slot in T1.Total stays 0.
                        If (DataGridView1.Columns(Cc).ReadOnly) Then
                            T1.Total(Cc) = TotalValue(Cc)
                            DataGridView1.Rows(Col).Cells(Cc).Value = JStrD(TotalValue(Cc))
                        End If
                    Next Cc
                    T1.Name = "[" + DataGridView1.Rows(Col).Cells(0).Value + "]"
                    nTotal.Add(T1)
                ElseIf (Mid(DataGridView1.Rows(Col).Cells(0).Tag, 1, 3) = "(F=") Then
                    Dim T1 As New TotalRow
                    ReDim T1.Total(DataGridView1.Columns.Count)
                    For Cc As Integer = 1 To DataGridView1.Columns.Count - 1
                        If (DataGridView1.Columns(Cc).ReadOnly) Then
                            ' Example: tag "(F=[Sub]*2)" gives "([Sub]*2)". If the (TE) row
                            ' labelled Sub held 12 in this column, the text becomes that value
                            ' times 2 and evaluates to 24. Only totals already in nTotal are
                            ' replaced, so a formula can use rows above it only.
                            CalcField = "(" + Mid(DataGridView1.Rows(Col).Cells(0).Tag, 4)
                            For Tt As Integer = 0 To nTotal.Count - 1
                                CalcField = Replace(CalcField, nTotal(Tt).Name, JStrD(nTotal(Tt).Total(Cc)))
                            Next
                            xName = JStrD(HcCalc.evaluate(CalcField, bv))
                            ' Results such as a division by zero are shown as 0.0, not NaN or
                            ' Infinity, and later formulas see them as 0.
                            If (xName = "NaN" Or xName = "Infinity" Or xName = "-Infinity") Then xName = "0.0"
                            DataGridView1.Rows(Col).Cells(Cc).Value = xName
                            T1.Total(Cc) = Val(xName)
                        End If
                    Next Cc
                    T1.Name = "[" + DataGridView1.Rows(Col).Cells(0).Value + "]"
                    nTotal.Add(T1)
                Else
                    ' A row is recomputed only when there is no index or this is the index, the
                    ' row is editable, and its first cell isn't empty.
                    If ((index = -1 Or Col = index) And (Not DataGridView1.Rows(Col).ReadOnly) And (DataGridView1.Rows(Col).Cells(0).Value <> "")) Then
                        For k As Integer = 0 To nField.Count - 1
                            DataGridView1.Rows(Col).Cells(nField(k)).Value = CalcGridFieldTotal(Col, cName(k))
                        Next
                    End If
                    ' Every plain row adds to the running sums, whether or not it was recomputed;
                    ' Val counts blank or text cells as 0. Subtotal and formula rows are never
                    ' added.
                    For Cc As Integer = 1 To DataGridView1.Columns.Count - 1
                        TotalValue(Cc) += Val(DataGridView1.Rows(Col).Cells(Cc).Value)
                    Next Cc
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CF_OutletActivity_ClickDropDown(ByVal sender As Object)
        ' The sender is cast to CustomField, so any other sender type throws InvalidCastException.
        ' Its current dropdown text is handed to ServiceTypeDropDown together with the
        ' CF_ServiceType field's combo box.
        ServiceTypeDropDown(CF_ServiceType.cmbEdit, CType(sender, CustomField).cmbEdit.Text)
    End Sub

    Private Sub CF_OutletActivity_Load(sender As Object, e As EventArgs)

    End Sub

    Private Sub CF_OutletActivity_VisibleChanged(sender As Object, e As EventArgs)
    End Sub
End Class
