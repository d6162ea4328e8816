''' <summary>
''' The three values of the evidence lookup; offerNumber stays 0 when the case has none.
''' </summary>
Public NotInheritable Class OfferLookup
    Public emailaddress As String
    Public birthdate As String
    Public offerNumber As Long
End Class
