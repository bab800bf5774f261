''' <summary>
''' Pairs display text with an integer tag; ToString returns only the text, so string displays show
''' just that.
''' </summary>
Friend Class ListItemData
    Public Value As String
    Public ItemData As Integer

    Public Sub New(ByVal AValue As String, ByVal AItemData As Integer)
        Value = AValue
        ItemData = AItemData
    End Sub

    Public Overrides Function ToString() As String
        Return Value
    End Function
End Class
