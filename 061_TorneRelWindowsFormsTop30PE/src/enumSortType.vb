''' <summary>
''' Two sort directions, with Ascending as 0 and Descending as 1.
''' </summary>
Public Enum enumSortType
    Ascending
    Descending
End Enum
