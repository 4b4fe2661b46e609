''' <summary>
''' The user's presence; Offline is zero, and so it is the default value.
''' </summary>
Public Enum UserState As Integer
    Offline
    Online
    Away
End Enum
