''' <summary>
''' Orders ListView rows by one column: as numbers when both cells are numbers, as dates when both
''' are dates, else as text ignoring case. Column -1 orders by each row's Tag as a number.
''' </summary>
Public Class clsListviewSorter
    Implements IComparer

    Private mColumn As Integer
    Private mOrder As SortOrder

    Public Sub New(ByVal Column As Integer, ByVal Order As SortOrder)
        mColumn = Column
        mOrder = Order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim A As ListViewItem = CType(x, ListViewItem)
        Dim B As ListViewItem = CType(y, ListViewItem)
        Dim Result As Integer
        If mColumn < 0 Then
            Result = Val(CStr(A.Tag)).CompareTo(Val(CStr(B.Tag)))
        Else
            Dim SA As String = If(mColumn < A.SubItems.Count, A.SubItems(mColumn).Text, "")
            Dim SB As String = If(mColumn < B.SubItems.Count, B.SubItems(mColumn).Text, "")
            If IsNumeric(SA) And IsNumeric(SB) Then
                Result = CDbl(SA).CompareTo(CDbl(SB))
            ElseIf IsDate(SA) And IsDate(SB) Then
                Result = CDate(SA).CompareTo(CDate(SB))
            Else
                Result = String.Compare(SA, SB, True)
            End If
        End If
        If mOrder = SortOrder.Descending Then Result = -Result
        Return Result
    End Function

End Class
