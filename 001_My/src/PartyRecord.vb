''' <summary>
''' Groups company info, a street address and bank details as one party record.
''' </summary>
Public NotInheritable Class PartyRecord
    Public identifier As CompanyInfo
    Public address As StreetAddress
    Public other As BankDetails
End Class
