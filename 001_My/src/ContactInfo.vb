''' <summary>
''' Per-field state objects for a contact's gender, prefix, name, first name, email and phone, all
''' Nothing until assigned.
''' </summary>
Public NotInheritable Class ContactInfo
    Public gender As GenderFieldState
    Public prefix As ContactPrefixField
    Public name As ContactNameField
    Public firstName As ContactFirstNameField
    Public email As EmailFieldState
    Public phone As PhoneFieldState
End Class
