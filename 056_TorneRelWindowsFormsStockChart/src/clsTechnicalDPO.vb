#Region "Technical.Oscillator.DetrendedPrice"
'*
'*   The Detrended Price Oscillator is used when long-term trends or outliers must be removed from prices or index indicators.
'*
'*   <p>Created: 12-Mar-2004</p>
'*
'*   @version 1.0
'**
Public Class clsTechnicalDPO
    Inherits Technical

    Public Const DPO_STRING As String = "DPO"

    '*
    '*   Creates an instance of the Detrended Price Oscillator class 
    '*   for the Technical.Oscillator Index.
    '**
    Public Sub New()
        Name = "Detrended Price Oscillator"
        Symbol = DPO_STRING
        Group = GroupTypes.Oscillator
        MAType = MATypes.Simple
        Source = SourceTypes.Close


        ' Create all available Parameters for this technical
        Dim prm As Parameter
        prm = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(prm)

        ' Create all LineSeries for this technical
        Dim Serie As LineSerie
        Serie = New LineSerie(DPO_STRING, Color.BurlyWood)
        LineSeries.Add(Serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Detrended Price Oscillator is used when long-term trends or outliers must be removed from prices or index indicators."
    End Sub

    '***
    '**
    '**   Calculates the results of the technical indicator.<br>
    '**   This method must be called always before accessing the results (Result property).<br>
    '**
    '**   @see #result
    '*
    '*
    Public Overrides Sub Calculate()
        Dim MaRs As Recordset = Nothing
        Dim DpF As New Field

        On Error GoTo ErrorHandler
        '** Validate the field result name
        Dim FieldName As String
        If (FieldNameResult.Length = 0) Then
            FieldName = DPO_STRING
        Else
            FieldName = FieldNameResult
        End If

        Dim Db As Database = Me.Db
        Dim Periods As Single = Me.Parameters(0).Value
        Dim fSrc As Field = Me.FieldSource

        Dim RecordCount As Integer 'clsDatabase recordset record count

        Dim I As Integer 'found dim
        Dim AFC As Integer
        Dim RS As Recordset

        '** get record count from clsDatabase recordset
        RecordCount = Db.getRecordCount

        '** initialize recordset fields
        DpF.initialize(RecordCount, FieldName)

        ' If MAType matches no case, obj stays Nothing, and the With block below fails into
        ' the error handler, which raises 1105.
        Dim obj As Technical = Nothing
        Select Case MAType
            Case MATypes.Simple
                obj = New TechnicalSMAV
            Case MATypes.Exponential
                obj = New TechnicalEMAV
            Case MATypes.TimeSeries
                obj = New TechnicalTSMAV
            Case MATypes.Triangular
                obj = New TechnicalTAMAV
            Case MATypes.Variable
                obj = New TechnicalVMAV
            Case MATypes.Weighted
                obj = New TechnicalWMAV
            Case MATypes.VIDYA
                obj = New TechnicalVIDYA
            Case MATypes.Modified
                obj = New TechnicalMMAV
        End Select
        With obj
            .Db = Db
            ' The average and the subtraction below both use this same source field.
            .CustomFieldSource = fSrc
            .FieldNameResult = "MA"
            .Parameters(0).Value = Periods
            .Calculate()
        End With
        MaRs = obj.Result

        Dim CNF As Integer

        CNF = Periods + Math.Ceiling(Periods / 2) + 1
        Db.setPosition(CNF)

        ' Negative averages are clamped to 0, so at those records the DPO equals the source
        ' value itself.
        For I = 0 To RecordCount
            If MaRs.getValue("MA", I) < 0 Then
                MaRs.setValue("MA", I, 0)
            End If
        Next

        ' Output starts once the looked-back average is valid, so with Periods 14 the first
        ' write is at record 22.
        For I = CNF To RecordCount
            ' Subtracts the average from Periods / 2 + 1 records earlier. E.g. with Periods
            ' 14, record 22 uses the average at record 14, and record 30 uses record 22.
            DpF.setValue(Db.getPosition, fSrc.getValue(Db.getPosition) - MaRs.getValue("MA", _
                (Db.getPosition - ((Periods / 2) + 1))))
            Db.MoveNext()
        Next

        ' Positions 0 to CNF - 1 are blanked whatever they hold.
        For AFC = 0 To CNF - 1
            DpF.setValue(AFC, Technical.NULL_VALUE)
        Next

        Db.MoveFirst()

        RS = New Recordset
        RS.addField(DpF)
        Result = RS
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Oscillator.DetrendedPriceOscillator.UnexpectedError", _
            "An unexpected error has occured")
    End Sub
End Class
#End Region 'DetrendedPriceOscillator
