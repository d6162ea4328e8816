' Plain public-field classes that mirror the JSON shape of a paged API search response, so a
' deserializer can fill them by field name. Rootobject wraps Data, whose items list holds one Item
' per result, and each Item nests its trade names, business activities and addresses.
Namespace Profile
''' <summary>
''' Class for Deserialization of API Response.
''' </summary>
Public Class Rootobject
    Public apiVersion As String
    Public meta As Meta
    Public data As Data
End Class

Public Class Meta
    'Not Needed at the moment.
End Class

''' <summary>
''' Paging details sit beside the results: itemsPerPage, startPage and totalItems describe where
''' this page falls, and nextLink holds the link to the following page as sent.
''' </summary>
Public Class Data
    Public itemsPerPage As Integer
    Public startPage As Integer
    Public totalItems As Integer
    Public nextLink As String
    Public items As List(Of Item)
End Class

Public Class Item
    Public kvkNumber As String
    Public branchNumber As String
    Public rsin As String
    Public tradeNames As Tradenames
    Public legalForm As String
    Public businessActivities As List(Of Businessactivity)
    Public hasEntryInBusinessRegister As Boolean
    Public hasCommercialActivities As Boolean
    Public hasNonMailingIndication As Boolean
    Public isLegalPerson As Boolean
    Public isBranch As Boolean
    Public isMainBranch As Boolean
    Public employees As Integer
    Public foundationDate As String
    Public registrationDate As String
    Public addresses As List(Of Address)
End Class

Public Class Tradenames
    Public businessName As String
    Public shortBusinessName As String
    Public currentTradeNames() As String
    Public currentStatutoryNames() As String
End Class

Public Class Businessactivity
    Public sbiCode As String
    Public sbiCodeDescription As String
    Public isMainSbi As Boolean
End Class

Public Class Address
    ''' <summary>
    ''' The brackets escape the reserved word Type, so the field keeps the exact name type used when
    ''' matching.
    ''' </summary>
    Public [type] As String
    Public bagId As String
    Public street As String
    Public houseNumber As String
    Public houseNumberAddition As String
    Public postalCode As String
    Public city As String
    Public country As String
    Public gpsLatitude As Single
    Public gpsLongitude As Single
    Public rijksdriehoekX As Single
    Public rijksdriehoekY As Single
    Public rijksdriehoekZ As Single
End Class

End Namespace
