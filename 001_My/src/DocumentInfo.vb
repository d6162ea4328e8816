''' <summary>
''' One document of an offer as GetItemList lists it.
''' </summary>
Public NotInheritable Class DocumentInfo
    Public documentType As String
    Public documentCode As String
    Public description As String
End Class
