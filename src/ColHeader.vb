''' <summary>
''' Column header that remembers its own sort direction, set with its text, width and alignment.
''' </summary>
Public Class ColHeader
    Inherits ColumnHeader
    Public ascending As Boolean

    Public Sub New(text As String, width As Integer, align As HorizontalAlignment,
                   asc As Boolean)
        Me.Text = text
        Me.Width = width
        Me.TextAlign = align
        ascending = asc
    End Sub
End Class
