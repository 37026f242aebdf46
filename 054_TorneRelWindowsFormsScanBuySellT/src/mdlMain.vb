' Holds the name-keyed sector and industry dictionaries that mdlFunction's lookups read, plus two
' group-support flags.
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Collections.Generic
Module mdlMain
    Public dictSector As New Dictionary(Of String, clsSymbolType)
    Public dictIndustry As New Dictionary(Of String, clsSymbolType)
    Public bIsSupportDRGroup As Boolean = False
    Public bIsSupportDRxGroup As Boolean = False
End Module
