''' <summary>
''' Kinds of popup message, numbered from zero; Unknown is the last member.
''' </summary>
Public Enum PopupType As Integer
    Status
    NewVisitor
    Incoming
    Logoff
    ServerURL
    Close
    Resize
    ClosePopup
    NewWindow
    Version
    Unknown
End Enum
