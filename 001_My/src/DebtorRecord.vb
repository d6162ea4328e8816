''' <summary>
''' Plain values for a debtor: strings for civil status, nationality, identity card, type and
''' language codes, Object for the four date fields so any representation or Nothing fits, and a
''' nested PostalAddress.
''' </summary>
Public NotInheritable Class DebtorRecord
    Public civilStatus As String
    Public nationality As String
    Public idCardType As String
    Public idCardNumber As String
    Public idCardExpeditionDate As Object
    Public idCardExpirationDate As Object
    Public idCardExpeditionPlace As String
    Public birthDate As Object
    Public birthPlace As String
    Public debtorType As String
    Public languageCode As String
    Public address As PostalAddress
    Public dateSinceAtCurrentAddress As Object
End Class
