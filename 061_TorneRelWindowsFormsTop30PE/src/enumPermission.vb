''' <summary>
''' Visible is 0, so an unassigned enumPermission variable reads as Visible.
''' </summary>
Public Enum enumPermission
    Visible
    Usable
    Disable
    ' Other names used by 069 Top30PE
    UntouchMode = Visible
    AdvancerMode = Usable
    BasicMode = Disable
End Enum
