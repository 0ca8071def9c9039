Partial Module mdlGlobal

    Partial Public Class FormList

        ''' <summary>
        ''' A new list starts empty, so Add and the other members work before any LoadData.
        ''' </summary>
        Public Sub New()
            Clear()
        End Sub

        ''' <summary>
        ''' Drops every item. nStartIndex is left as it is.
        ''' </summary>
        Public Sub Clear()
            nListItems = New List(Of FormItem)
        End Sub

        Public Function GetCount() As Integer
            If nListItems Is Nothing Then Return 0
            Return nListItems.Count
        End Function

    End Class

End Module
