''' <summary>
''' Numbers the most-active list kinds from 1, each member one above the previous, so
''' MostActiveMAISwing is 15 and the five MainboardNoDW kinds take 16 to 20. Every kind pairs a
''' board group with Gainer, Loser, Volume, Value or Swing.
''' </summary>
Public Enum enumMostActiveType
    MostActiveMainboardGainer = 1
    MostActiveForeignGainer
    MostActiveMainboardLoser
    MostActiveForeignLoser
    MostActiveMainboardVolume
    MostActiveForeignVolume
    MostActiveMainboardValue
    MostActiveForeignValue
    MostActiveMainboardSwing
    MostActiveForeignSwing
    MostActiveMAIGainer
    MostActiveMAILoser
    MostActiveMAIVolume
    MostActiveMAIValue
    MostActiveMAISwing

    MostActiveMainboardNoDWGainer
    MostActiveMainboardNoDWLoser
    MostActiveMainboardNoDWVolume
    MostActiveMainboardNoDWValue
    MostActiveMainboardNoDWSwing
End Enum
