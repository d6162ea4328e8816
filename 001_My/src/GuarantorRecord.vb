''' <summary>
''' Same shape as ContactParty, except that its identifier is typed as CompanyIdentity2.
''' </summary>
Public NotInheritable Class GuarantorRecord
    Public identifier As CompanyIdentity2
    Public address As PartyAddress
    Public other As ContactChannels
End Class
