''' <summary>
''' Has the same six fields as FinancingOffer but is a distinct, unrelated type.
''' </summary>
Public NotInheritable Class ModelOffer
    Public Title As String
    Public Subtitle As String
    Public Code As String
    Public Summary As String
    Public Currency As String
    Public Amount As Single
End Class
