''' <summary>
''' Acknowledged, locked, visible and enabled flags, all False by default, with an untyped item
''' array.
''' </summary>
Public NotInheritable Class FlagSet
    Public IsAcknowledged As Boolean
    Public IsLocked As Boolean
    Public IsVisible As Boolean
    Public IsEnabled As Boolean
    Public Items As Object()
End Class
