' Names the two periods a comparison can use: quarter or year.
Imports System.Web.Services
Imports System.Web.Services.Description



Imports System.Drawing.Drawing2D

Public Enum CompareBy
    ''' <summary>
    ''' Quarter has value 0, so an unset CompareBy defaults to Quarter.
    ''' </summary>
    Quarter
    Year
End Enum
