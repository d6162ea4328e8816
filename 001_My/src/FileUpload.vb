''' <summary>
''' Describes an uploaded file with offer number, user name, paths, creation and modification times
''' as Long, raw content bytes and a hash string; DateFormat and CurrencyCode take default strings
''' from StringResolver when an instance is created.
''' </summary>
Public NotInheritable Class FileUpload
    Public FileName As String
    Public OfferNumber As Long
    Public UserName As String
    Public DateFormat As String = StringResolver.Resolve(309497964)
    Public Path As String
    Public FilePath As String
    Public CurrencyCode As String = StringResolver.Resolve(309517335)
    Public CreatedAt As Long
    Public ModifiedAt As Long
    Public Content As Byte()
    Public Hash As String
End Class
