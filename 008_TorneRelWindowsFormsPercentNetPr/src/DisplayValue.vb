' Names the two display choices, Cons and Comp.
Imports System.Web.Services
Imports System.Web.Services.Description



Imports System.Drawing.Drawing2D

Public Enum DisplayValue
    ''' <summary>
    ''' Cons has value 0, so an unset DisplayValue defaults to Cons.
    ''' </summary>
    Cons
    Comp
End Enum
