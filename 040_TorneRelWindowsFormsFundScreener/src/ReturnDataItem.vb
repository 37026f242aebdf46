''' <summary>
''' Holds result symbols keyed by string. The dictionary starts as Nothing until it is assigned.
''' </summary>
Public Class ReturnDataItem
    Public symbols As Dictionary(Of String, Symbol) = Nothing
End Class
