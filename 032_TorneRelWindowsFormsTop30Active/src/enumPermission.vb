Public Enum enumPermission
    ''' <summary>
    ''' Unseen is 0, so an unassigned enumPermission reads as Unseen.
    ''' </summary>
    Unseen = 0
    Useable = 1
    Disable = 2
    ' Other names used by 069 TopActive
    Enable = Useable
    DisplayButNotAllowChange = Disable
End Enum
