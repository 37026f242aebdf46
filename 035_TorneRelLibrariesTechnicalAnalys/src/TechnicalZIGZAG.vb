' Marks swing pivots in a price series. A bar becomes a pivot when price later reverses from it by
' at least the ZIGZAG % parameter. The scan compares source values (Close by default) with each
' bar's High and Low, and writes a confirmed peak's High or a trough's Low at the record where it
' occurred. Only record 0 and pivot records are written. Every run, partial or full, rescans from
' record 0; partial mode only clears the cached field first.
Imports DrawingColor = System.Drawing.Color

Public Class TechnicalZIGZAG
    Inherits Technical

    Public Const ZIGZAG_STRING As String = "ZIGZAG"

    Public Sub New()
        Me.Name = "ZIG ZAG"
        Me.Symbol = ZIGZAG_STRING
        Me.Group = Technical.GroupTypes.General
        Me.Source = Technical.SourceTypes.Close
        ' The single parameter is a percentage threshold. It appears in the display name and is
        ' read again inside the loop for each comparison.
        Dim aParameter As Parameter = New Parameter("ZIGZAG %", 10, 65500, 0.01, 0.05)
        Me.Parameters.Add(aParameter)
        Dim aLineSerie As LineSerie = New LineSerie(ZIGZAG_STRING, DrawingColor.Orange)
        aLineSerie.DisplayType = LineSerie.LineSerieTypes.ZigZag
        Me.LineSeries.Add(aLineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        Me.Description = "Simple Wave By Percent."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim db As Database
        Dim aField As Field
        Dim aFieldSource As Field
        Dim aHighField As Field
        Dim aLowField As Field
        Dim i As Integer
        Dim aNewTop As Boolean
        Dim aZigZag As Boolean
        Dim iChangedAt As Integer = 0
        Dim aZigZagPercent As Single
        Dim aNewValue As Double
        Dim aTopValue As Double
        Dim aLastHigh As Double
        Dim aLastLow As Double
        Dim aZigValue As Double
        Dim aZagValue As Double
        Dim iLength As Integer
        Dim rs As Recordset
        Dim iStartRecord As Integer

        ' aNewTop tells whether the current leg is rising (seeking a peak) or falling. aZigZag
        ' stays False until the first move of threshold size is seen.
        aNewTop = True
        aZigZag = False

        On Error GoTo ErrHandler
        Dim sFName As String

        If Me.FieldResult Is Nothing Then
            sFName = ZIGZAG_STRING
        Else
            sFName = Me.FieldResult.Fieldname
        End If

        ' Load Function-wide Variables:
        db = Me.Db
        aFieldSource = Me.FieldSource
        aHighField = Me.Rs.GetField("High")
        aLowField = Me.Rs.GetField("Low")

        aZigZagPercent = Me.Parameters.Item(0).Value

        Me.LineSeries.Item(0).DisplayName = String.Format(".{0}({1}) {2}", ZIGZAG_STRING, aZigZagPercent, Me.getOptionalString)

        iLength = CInt(db.GetRecordCount())

        iStartRecord = CInt(aZigZagPercent - 1)

        aField = Nothing

        ' -----------------------------------------------------
        ' Check if it has to expand existing results:
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sFName) AndAlso Me.CalculateFields.Item(sFName) IsNot Nothing Then
            aField = Me.CalculateFields.Item(sFName)

            If iLength <> aField.Items.Count Then
                aField.Items.Add(CStr(Technical.NULL_VALUE))
            End If

            ' The rescan below rewrites every pivot, so earlier pivot records are cleared first.
            For i = 1 To iLength - 1
                aField.SetValue(i, Technical.NULL_VALUE)
            Next i

            iStartRecord = iLength - 1
        Else
            aField = New Field(sFName, iLength)
        End If

        ' Record 0 always carries the source value and serves as the reference aTopValue for
        ' detecting the first leg.
        aNewValue = aFieldSource.GetValue(0)
        aField.SetValue(0, aNewValue)
        aTopValue = aNewValue

        aLastHigh = aHighField.GetValue(0)
        aLastLow = aLowField.GetValue(0)

        ' The loop starts at 1 in both modes, so the whole history is rescanned on every call.
        For i = 1 To iLength - 1
            Dim aInValue As Double = aFieldSource.GetValue(i)
            Dim aHigh As Double = aHighField.GetValue(i)
            Dim aLow As Double = aLowField.GetValue(i)

            ' Once a leg is active, aNewValue, aZigValue and aZagValue describe the current pivot
            ' candidate at index iChangedAt.
            If aZigZag Then
                ' A rising leg moves its candidate to any bar whose High reaches or beats the
                ' candidate's High. A falling leg does the same for a Low at or below the
                ' candidate's Low.
                If aZigValue <= aHigh AndAlso aNewTop Then
                    aNewValue = aInValue
                    aZigValue = aHigh
                    aZagValue = aLow
                    iChangedAt = i
                ElseIf aZagValue >= aLow AndAlso Not aNewTop Then
                    aNewValue = aInValue
                    aZigValue = aHigh
                    aZagValue = aLow
                    iChangedAt = i
                End If

                ' A bar that did not become the candidate can confirm it. The reversal is measured
                ' from the candidate's source value, as a percentage of that value.
                If iChangedAt <> i Then
                    If aNewTop Then
                        ' For example, with threshold 10, a candidate close of 100 and High of 102
                        ' at record 5, and a later bar with High under 102 and Low 89: (100 - 89)
                        ' * 100 / 100 = 11, so record 5 gets 102 and a falling leg starts at that
                        ' later bar.
                        If ((aNewValue - aLow) * 100 / aNewValue) >= Me.Parameters.Item(0).Value Then
                            aField.SetValue(iChangedAt, aZigValue)
                            aNewTop = False
                            aNewValue = aInValue
                            aZigValue = aHigh
                            aZagValue = aLow
                            aTopValue = aInValue
                            aLastHigh = aHigh
                            aLastLow = aLow
                            iChangedAt = i
                        End If
                    ElseIf ((aHigh - aNewValue) * 100 / aNewValue) >= Me.Parameters.Item(0).Value Then
                        aField.SetValue(iChangedAt, aZagValue)
                        aNewTop = True
                        aNewValue = aInValue
                        aZigValue = aHigh
                        aZagValue = aLow
                        aTopValue = aInValue
                        aLastHigh = aHigh
                        aLastLow = aLow
                        iChangedAt = i
                    End If
                End If
            Else
                ' Before the first leg, moves are measured from the reference value. A rise uses
                ' the distance to the current High divided by that High; a fall uses the distance
                ' to the current Low divided by the reference value.
                If aTopValue <= aInValue Then
                    If ((aHigh - aTopValue) * 100 / aHigh) >= Me.Parameters.Item(0).Value Then
                        aZigZag = True
                        aNewTop = True
                        aNewValue = aInValue
                        aZigValue = aHigh
                        aZagValue = aLow
                        iChangedAt = i
                    End If
                ElseIf aTopValue >= aInValue Then
                    If ((aTopValue - aLow) * 100 / aTopValue) >= Me.Parameters.Item(0).Value Then
                        aZigZag = True
                        aNewTop = False
                        aNewValue = aInValue
                        aZigValue = aHigh
                        aZagValue = aLow
                        iChangedAt = i
                    End If
                End If
            End If
            ' At the last record the unconfirmed candidate is still written as a pivot. An
            ' iChangedAt of 0 means no leg ever started, so nothing is added.
            If i = iLength - 1 Then
                If iChangedAt <> 0 Then
                    If aNewTop Then
                        aField.SetValue(iChangedAt, aZigValue)
                    Else
                        aField.SetValue(iChangedAt, aZagValue)
                    End If
                End If
            End If
        Next i

        ' The previous result recordset is disposed before the new one replaces it.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        ' Add Field to Recordset
        rs = New Recordset
        rs.AddField(aField)

        ' calculations will be stored in the Technical object
        If Me.CalculateFields.ContainsKey(aField.Fieldname) Then
            Me.CalculateFields.Item(aField.Fieldname) = aField
        Else
            Me.CalculateFields.Add(aField.Fieldname, aField)
        End If

        Me.Result = rs

        Exit Sub
ErrHandler:
        Err.Raise(1105, "General.ZIGZAG.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
