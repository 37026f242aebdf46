Partial Class wcBetaViewBySector

    ''' <summary>
    ''' The sectors of ListOfSector by name, filled once by InitialTempSector.
    ''' </summary>
    Public DictSector As New Dictionary(Of String, clsSector)

    ''' <summary>
    ''' The number of the named sector, sent as SectorID; "" for a name that is not in DictSector.
    ''' </summary>
    Private Function GetSectorNoBySectorName(ByVal strSectorName As String) As String
        If DictSector.ContainsKey(strSectorName) Then Return DictSector(strSectorName).No
        Return ""
    End Function

End Class
