''' <summary>
''' Kind of message the edit master page passes to its content page (AYMessageEventArgs.MessageType).
''' </summary>
Public Enum AYMessageType
    ToolBarClick
    Print
    Request
    UIRequest
    UpdateObject
End Enum
