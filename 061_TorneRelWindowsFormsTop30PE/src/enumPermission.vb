''' <summary>
''' Visible is 0, so an unassigned enumPermission variable reads as Visible.
''' </summary>
Public Enum enumPermission
    Visible
    Usable
    Disable
End Enum
