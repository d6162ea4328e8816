''' <summary>
''' Wraps a list of RequestItem that stays Nothing until a list is assigned.
''' </summary>
Public NotInheritable Class RequestList
    Public requests As List(Of RequestItem)
End Class
