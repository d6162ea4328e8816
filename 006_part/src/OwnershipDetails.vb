''' <summary>
''' An empty class; it declares no members and holds no data.
''' </summary>
Public Class OwnershipDetails

End Class
