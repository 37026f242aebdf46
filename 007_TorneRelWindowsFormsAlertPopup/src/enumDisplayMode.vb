''' <summary>
''' The method in which the form instances are created versus replaced.
''' </summary>
Public Enum enumDisplayMode
    ''' <summary>
    ''' Zero, so an unassigned field of this type defaults to None.
    ''' </summary>
    None = 0
    Waterfall = 1
    Replace = 2
End Enum
