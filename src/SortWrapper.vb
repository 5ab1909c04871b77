''' <summary>
''' Pairs a ListViewItem with a column index so rows can be sorted by that sub-item's text. The
''' nested SortComparer orders two wrappers by it, ascending or descending according to its flag.
''' </summary>
Public Class SortWrapper
    Friend sortItem As ListViewItem
    Friend sortColumn As Integer

    Sub New(Item As ListViewItem, iColumn As Integer)
        sortItem = Item
        sortColumn = iColumn
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return sortItem.SubItems(sortColumn).Text
        End Get
    End Property

    Class SortComparer : Implements System.Collections.IComparer

        Private ascending As Boolean
        Sub New(asc As Boolean)
            ascending = asc
        End Sub
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim item1 As SortWrapper = CType(x, SortWrapper)
            Dim item2 As SortWrapper = CType(y, SortWrapper)
            Dim text1 As String = item1.sortItem.SubItems(item1.sortColumn).Text
            Dim text2 As String = item2.sortItem.SubItems(item2.sortColumn).Text
            ' String.CompareTo compares with the current culture, and multiplying by -1 reverses
            ' the order for descending sorts.
            Return text1.CompareTo(text2) * IIf(ascending, 1, -1)
        End Function
    End Class
End Class
