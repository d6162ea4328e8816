''' <summary>
''' Four independent string slots with no relationship enforced between them.
''' </summary>
Public NotInheritable Class KeyValueQuad
    Public FirstValue As String
    Public SecondValue As String
    Public ThirdValue As String
    Public FourthValue As String
End Class
