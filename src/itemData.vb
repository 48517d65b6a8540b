''' <summary>
''' Pairs a display text with any data object; ToString returns only the text.
''' </summary>
Public Class itemData
    Public _item As String
    Public _itemData As Object

    Public Sub New(item As String, data As Object)
        _item = item
        _itemData = data
    End Sub

    Public Overrides Function ToString() As String
        Return _item
    End Function
End Class
