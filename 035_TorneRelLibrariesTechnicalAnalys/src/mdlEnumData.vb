' Defines the numeric codes for drawing tools, indicator kinds and moving-average kinds. The
' indicator and moving-average codes rely mostly on implicit numbering, so the position of each
' member fixes its value.
Option Explicit On
Option Strict On


''' <summary>
''' Tool codes 0 to 12 are consecutive, and the special tools sit apart at 95 to 99.
''' </summary>
Public Enum LineStudy
    Ellipse = 0
    Rectangle = 1
    TrendLine = 2
    SpeedLine = 3
    GannFan = 4
    FiboArc = 5
    FiboFan = 6
    FiboRet = 7
    FiboTime = 8
    TironLevels = 9
    Quadrant = 10
    RaffRegress = 11
    ErrorChannel = 12
    Text = 95
    Remove = 96
    Horizontal = 97
    Parellel = 98
    PointLine = 99
End Enum
''' <summary>
''' From idIndex = 0, each member takes the next value in order, so idADLINE is 4 and idSettle lands
''' at 88.
''' </summary>
Public Enum IndicatorType
    idIndex = 0
    idBollinger
    idHighLow
    idEnv

    idADLINE
    idADLINEB
    idADLINEV
    idADRATIO
    idADIS
    idMedianPrice
    idPriceROC
    idSTD
    idTypicalPrice
    idVolumeROC
    idWeightedClose
    idAvgOHLC
    idPREM
    idACCUM
    idAccumulativeSwing
    idChaikinMoneyFlow
    idCommodityChannelIndex
    idCompareRelativeStrength
    idMassIndex
    idMoneyFlow
    idNegativeVolume
    idOBV
    idPerformance
    idPositiveVolume
    idPriceVolumeTrend
    idRSI
    idStochasticMomentum
    idSwing
    idTradeVolume
    idLinearRegessionSlop
    idLinearRegessionRSquared
    idLinearRegessionForecast
    idLinearRegessionIntercept
    idTimeSeriesForcast
    idExponentialMovAvg
    idSimpleMovavg
    idTimeSeriesMovAvg
    idTriangularMovAvg
    idVIDYA
    idWeightedMovAvg
    idVariableMovAvg
    idWellesWilderSmoothing
    idModifiedMovAvg
    idAccerelation
    idADX
    idAvgTrueRange
    idChaikinVolatilityOsc
    idChandeMomentumOsc
    idDetrendedPriceOsc
    idEaseOfMovement
    idMACD
    idMACDosc
    idMACDHist
    idMomentum
    idParabolic
    idPriceOsc
    idStocasticOsc
    idFSTO
    idSSTO
    idModifyStocastic
    idTRIX
    idTrueRage
    idUltimateOsc
    idVAD
    idVerticalHorizontalFilter
    idVolumeOsc
    idWilliamsAccDist
    idWilliamR
    idSimADX
    idSimMACD
    idSimRSI
    idSimPRAB
    idSimWILLR
    idSimFSTO
    idSimSSTO
    idSimSMAV
    idSimEMAV
    idSimESMAV
    idOBLevel
    idOSLevel
    idPREV
    idPCHG
    idAvgPrice
    idOpenInt
    idSettle
    ''' <summary>
    ''' The explicit values carry on directly from idSettle's 88. Adding a member before this line
    ''' would push idSettle to 89, and VB would accept that duplicate of idVolume without an error.
    ''' </summary>
    idVolume = 89
    idValue = 90
    idAFET_OpenInterest = 91
End Enum

''' <summary>
''' Numbering starts at 1, so the default value 0 matches no member. Each later member adds one,
''' which makes Smooth 10.
''' </summary>
Public Enum MovingAverageType
    Simple = 1
    Exponential
    TimeSeries
    Variable
    Triangular
    Weighted
    VIDYA
    Modified
    SimpleSmooth
    Smooth
End Enum
