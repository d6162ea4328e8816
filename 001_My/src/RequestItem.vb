''' <summary>
''' One request of the lender; evidences stays Nothing when the JSON has none.
''' </summary>
Public NotInheritable Class RequestItem
    Public evidences As List(Of LabelKeyEntry)
End Class
