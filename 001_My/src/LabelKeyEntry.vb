''' <summary>
''' Label, key, type and status strings plus an untyped lastUpdate value; type is bracketed because
''' Type is a keyword.
''' </summary>
Public NotInheritable Class LabelKeyEntry
    Public label As String
    Public key As String
    Public [type] As String
    Public status As String
    Public lastUpdate As Object
End Class
