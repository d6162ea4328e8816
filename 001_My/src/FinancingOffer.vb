''' <summary>
''' Describes one offer; Amount is a Single, and Currency is stored separately.
''' </summary>
Public NotInheritable Class FinancingOffer
    Public Title As String
    Public Subtitle As String
    Public Code As String
    Public Summary As String
    Public Currency As String
    Public Amount As Single
End Class
