Public NotInheritable Class ItemGroup
    Public Title As String
    ''' <summary>
    ''' Stays Nothing if the JSON has no items member, so check it before iterating.
    ''' </summary>
    Public Items As List(Of DocumentInfo)
    Public Note As String
End Class
