''' <summary>
''' Implicitly numbered 0 and 1; reordering members changes their values.
''' </summary>
Public Enum CompareBy
    Quarter
    Year
    ' Name used by clsAxis
    Quadrant = Quarter
End Enum

''' <summary>
''' Same implicit 0 and 1 numbering applies here.
''' </summary>
Public Enum DisplayValue
    Cons
    Comp
End Enum
