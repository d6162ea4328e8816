''' <summary>
''' Two PersonRecord references, manager and contact, both Nothing until assigned.
''' </summary>
Public NotInheritable Class PartyPair
    Public manager As PersonRecord
    Public contact As PersonRecord
End Class
