''' <summary>
''' Gives each indicator kind a consecutive integer code; only idIndex is set explicitly, so every
''' later member's value follows its declaration order.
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

	''' <summary>
	''' Blank lines don't affect numbering: idTradeVolume above is 32, so this member continues at
	''' 33.
	''' </summary>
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
	idMACDIH
	idMomentum
	idParabolic
	idPriceOsc
	idStocasticOsc
	idFSTO
	idSSTO
	idModifyStocastic
	idTRIX
	idTrueRage

	''' <summary>
	''' Counting on, idTrueRage above is 66, so this member is 67.
	''' </summary>
	idUltimateOsc
	idVAD
	idVerticalHorizontalFilter
	idVolumeOsc
	idWilliamsAccDist
	idWilliamR
	'####Simulators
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
	''' <summary>
	''' idSimADX is 73, so idSimESMAV is 82 and this member takes 83.
	''' </summary>
	idOBLevel
	idOSLevel
	idPREV
	idPCHG
	idAvgPrice
	idOpenInt
	idSettle
	idVolume
	idValue

	''' <summary>
	''' Last member, with value 92; inserting or reordering any member above shifts every later
	''' code.
	''' </summary>
	idAFET_OpenInterest
End Enum
