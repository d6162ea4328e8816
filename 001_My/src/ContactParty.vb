''' <summary>
''' Combines a company identity, a party address and a set of contact channels as one party.
''' </summary>
Public NotInheritable Class ContactParty
    Public identifier As CompanyIdentity
    Public address As PartyAddress
    Public other As ContactChannels
End Class
