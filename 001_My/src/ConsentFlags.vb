''' <summary>
''' Two Boolean activity flags defaulting to False, alongside email and phone strings.
''' </summary>
Public NotInheritable Class ConsentFlags
    Public hasActivityMSC As Boolean
    Public hasActivitySensitiveCountries As Boolean
    Public email As String
    Public phone As String
End Class
