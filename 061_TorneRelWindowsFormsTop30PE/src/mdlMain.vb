''' <summary>
''' Holds the application-wide sector and industry dictionaries that mdlFunction's name lookups
''' read.
''' </summary>
Module mdlMain
    Public dictSector As New Dictionary(Of String, clsSymbolType)
    Public dictIndustry As New Dictionary(Of String, clsSymbolType)
End Module
