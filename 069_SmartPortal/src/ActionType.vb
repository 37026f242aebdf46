''' <summary>
''' Lists six actions, implicitly numbered 0 through 5 in declaration order.
''' </summary>
Public Enum ActionType
    SaveTemplate
    OpenTemplate
    NewAlert
    OpenAlert
    DeleteTemplate
    Close
End Enum
