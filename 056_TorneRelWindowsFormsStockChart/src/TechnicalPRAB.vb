' Computes a Parabolic stop-and-reverse series from the High and Low fields. Min AF serves as both
' the starting factor and its step, and Max AF is the cap. Calculate first scans from record 1
' while bars keep extending the range, to choose a starting side. It then runs a two-state loop
' that writes one SAR per record, moves the SAR toward the extreme point by the factor, and flips
' side when price reaches it.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalPRAB
    Inherits Technical

    Public Const PRAB_STRING As String = "PRAB"

    Public Sub New()
        Me.Name = "Parabolic"
        Me.Symbol = TechnicalPRAB.PRAB_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Parameters(0) is read as the initial and step acceleration factor and Parameters(1) as
        ' its maximum, so their order must stay.
        iParameter = New Parameter("Min AF", 0.02, 99, 1, 0.01)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("Max AF", 0.2, 99, 1, 0.1)
        Me.Parameters.Add(iParameter)
        iLineSerie = New LineSerie(TechnicalPRAB.PRAB_STRING, Color.BurlyWood)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Parabolic SAR was  developed by Welles Wilder. This indicator is always in the market (whenever a position is closed, an opposing position is taken)." & _
                            "  The Parabolic SAR indicator is most often used to set trailing price stops. A stop and reversal (SAR) occurs when the price penetrates a " & _
                            " Parabolic SAR level."
    End Sub

    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iFieldPRAB As New Field
        Dim iPositionDb As Integer
        Dim iFieldLong As Field
        Dim iFieldShort As Field
        Dim iSarAcceleratorMax As Single
        Dim iSarAccelerator As Single
        Dim iSARValue As Single
        Dim iExtremePoint As Single
        Dim iPositionPrab As Integer
        Dim iCount As Integer
        Dim iFieldNameResult As String
        Dim iState As Byte
        Dim iResult As Recordset
        Dim iStartPrab As Integer
        Dim iStartMa As Integer
        Dim iNew_iEP As Single
        Dim iEPUpdate As Single
        Dim iStartUpMax As Single
        Dim iStartDownMax As Single
        Dim iStartUpRevers As Single
        Dim iStartUpTemp As Single
        Dim iStartDownTemp As Single
        Dim iEPSwitchL2S As Boolean
        Dim iEPSwitchS2L As Boolean
        Dim iSwitchPts As Boolean
        Dim iFieldNameEP As String = ""

        If FieldNameResult.Length = 0 Then
            iFieldNameResult = TechnicalPRAB.PRAB_STRING
        Else
            iFieldNameResult = FieldNameResult
        End If
        iDb = Me.Db

        iFieldLong = Me.GetFieldSource(SourceTypes.High)
        iFieldShort = Me.GetFieldSource(SourceTypes.Low)
        iSarAccelerator = CType(Me.Parameters(0), Parameter).Value
        iSarAcceleratorMax = CType(Me.Parameters(1), Parameter).Value
        iCount = iDb.getRecordCount
        ' With no records nothing is computed and Result is Nothing; this method has no error
        ' handler, so other failures propagate as raised.
        If iCount = 0 Then
            Me.Result = Nothing
        Else
            iFieldPRAB.initialize(iCount, iFieldNameResult)

            'Find Bearish or Bullish Pattern, Initialize Value
            iDb.setPosition(2)
            iPositionDb = 1
            iSwitchPts = False
            iStartUpTemp = iFieldLong.getValue(iPositionDb)
            iStartDownTemp = iFieldShort.getValue(iPositionDb)
            iStartUpMax = 0
            iStartDownMax = 9999
            iStartUpRevers = iSarAccelerator
            iEPUpdate = iSarAccelerator
            iEPSwitchL2S = True
            iEPSwitchS2L = True

            ' VB gives And precedence over Or, so a bar continues the scan if it makes a higher
            ' high while the first flag holds, or a lower low while the second holds; stopping at
            ' iCount keeps the later read at a valid index.
            Do Until iSwitchPts = True Or iPositionDb >= iCount
                If iFieldLong.getValue(iPositionDb) > iStartUpMax And iEPSwitchL2S _
                    Or iFieldShort.getValue(iPositionDb) < iStartDownMax And iEPSwitchS2L Then

                    ' A low under the previous high disables the high test, and a low above the
                    ' previous low disables the low test.
                    If iFieldShort.getValue(iPositionDb) < iStartUpMax Then iEPSwitchL2S = False
                    If iFieldShort.getValue(iPositionDb) > iStartDownMax Then iEPSwitchS2L = False

                    iStartUpTemp = iFieldLong.getValue(iPositionDb)
                    iStartDownTemp = iFieldShort.getValue(iPositionDb)
                    iStartUpMax = iFieldLong.getValue(iPositionDb)
                    iStartDownMax = iFieldShort.getValue(iPositionDb)

                    iPositionDb = iPositionDb + 1
                Else
                    iSwitchPts = True
                End If
            Loop

            ' If the last scanned high exceeds the current high, state 1 starts with SAR at that
            ' high and the extreme point at the current low; otherwise state 2 starts with SAR at
            ' the last scanned low and the extreme point at the current high.
            If iStartUpTemp > iFieldLong.getValue(iPositionDb) _
                Then
                iState = 1
                iSARValue = iStartUpMax
                iNew_iEP = iStartUpMax
                iExtremePoint = iFieldShort.getValue(iPositionDb)
            Else
                iState = 2
                iSARValue = iStartDownTemp
                iNew_iEP = iStartDownTemp
                iExtremePoint = iFieldLong.getValue(iPositionDb)
            End If

            iPositionDb = iPositionDb + 1

            Do While iPositionDb <= iCount
                If iState = 1 Then 'EP Bullish
                    ' By precedence this test reduces to SAR at or below the bar's high. The value
                    ' is then written for this bar and the state flips to 2 with factor 0, SAR and
                    ' base set to the extreme point (the bar's low if it is still the 99999
                    ' marker), and the extreme point set to 0 for the new side.
                    If iSARValue <= iFieldLong.getValue(iPositionDb) And _
                        iSARValue >= iFieldShort.getValue(iPositionDb) _
                            Or iSARValue < iFieldShort.getValue(iPositionDb) Then
                        'Switch
                        iPositionDb = iPositionDb + 1
                        iFieldPRAB.setValue(iPositionDb - 1, iSARValue)
                        iState = 2
                        iEPUpdate = 0
                        If iExtremePoint = 99999 Then iExtremePoint = iFieldShort.getValue(iPositionDb - 1)  'Initialize Accelerator
                        iSARValue = iExtremePoint
                        iNew_iEP = iExtremePoint
                        iExtremePoint = 0
                    Else
                        ' A new lower low becomes the extreme point and raises the factor by one
                        ' step, but only while the sum stays within Max AF.
                        If iExtremePoint > iFieldShort.getValue(iPositionDb) Then   'Initialize Accelerator
                            iExtremePoint = iFieldShort.getValue(iPositionDb)
                            If iEPUpdate + Val(iStartUpRevers) <= iSarAcceleratorMax Then iEPUpdate = iEPUpdate + Val(iStartUpRevers)
                        End If
                        iPositionDb = iPositionDb + 1
                        iFieldPRAB.setValue(iPositionDb - 1, iSARValue)
                        ' SAR moves from the base toward the extreme point: base 12, extreme 9 and
                        ' factor 0.04 give 12 + 0.04 * (9 - 12) = 11.88.
                        iSARValue = iNew_iEP + iEPUpdate * (iExtremePoint - iNew_iEP)
                        iNew_iEP = iSARValue
                    End If
                Else   'EP Bearish
                    ' This reduces to SAR at or above the bar's low; on that flip the state
                    ' returns to 1, the factor resets to 0, SAR starts at the extreme point (the
                    ' bar's high if it was still 0), and 99999 marks the new extreme point as
                    ' unset.
                    If iSARValue >= iFieldShort.getValue(iPositionDb) And _
                    iSARValue <= iFieldLong.getValue(iPositionDb) Or _
                       iSARValue > iFieldLong.getValue(iPositionDb) Then
                        iPositionDb = iPositionDb + 1
                        iFieldPRAB.setValue(iPositionDb - 1, iSARValue)
                        iState = 1
                        iEPUpdate = 0
                        If iExtremePoint = 0 Then iExtremePoint = iFieldLong.getValue(iPositionDb - 1)  'Initialize Accelerator
                        iSARValue = iExtremePoint
                        iNew_iEP = iExtremePoint
                        iExtremePoint = 99999  'Initilize extreme point for bull
                    Else
                        If iExtremePoint < iFieldLong.getValue(iPositionDb) Then  'Initialize Accelerator
                            iExtremePoint = iFieldLong.getValue(iPositionDb)
                            If iEPUpdate + Val(iStartUpRevers) <= iSarAcceleratorMax _
                                Then iEPUpdate = iEPUpdate + Val(iStartUpRevers)
                        End If
                        iPositionDb = iPositionDb + 1
                        iFieldPRAB.setValue(iPositionDb - 1, iSARValue)
                        ' Mirrored update: base 10, extreme 13 and factor 0.04 give a next SAR of
                        ' 10.12.
                        iSARValue = iNew_iEP + iEPUpdate * (iExtremePoint - iNew_iEP)
                        iNew_iEP = iSARValue
                    End If
                End If
                ' Each pass writes exactly one record, at iPositionDb minus 1, and the cursor
                ' follows it one step per pass.
                If iDb.getPosition <= iDb.getRecordCount Then iDb.MoveNext()
            Loop
            iDb.MoveFirst()

            iResult = New Recordset
            iResult.addField(iFieldPRAB)
            Me.Result = iResult
        End If
    End Sub
End Class
