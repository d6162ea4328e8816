''' <summary>
''' Value counterpart of ContactInfo.
''' </summary>
Public NotInheritable Class ContactDetails
    Public gender As String
    Public prefix As String
    Public name As String
    Public firstName As String
    Public email As String
    Public phone As String
End Class
