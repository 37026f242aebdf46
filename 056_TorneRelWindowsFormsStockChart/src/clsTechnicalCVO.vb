Imports System.Math

#Region "Technical.Oscillator.ChaikinVolatility"
'*
'*   The Chaikin Volatility Oscillator is a moving average derivative of the AccumulationDistribution Index.
'*
'*   <p>Created: 12-Mar-2004</p>
'*
'*   @version 1.0
'**
Public Class clsTechnicalCVO
    Inherits Technical

    Public Const CVO_STRING As String = "CVO"

    '*
    '*   Creates an instance of the Chaikin Volatility Oscillator class 
    '*   for the Technical.Oscillator Index.
    '**
    Public Sub New()
        Name = "Chaikin Volatility Oscillator"
        Symbol = CVO_STRING
        Group = GroupTypes.Oscillator
        MAType = MATypes.Simple

        ' Create all available Parameters for this technical
        Dim prm As Parameter
        prm = New Parameter("Periods", 12, 65500, 1, 1)
        Parameters.Add(prm)

        prm = New Parameter("Rate of Change", 12, 65500, 1, 1)
        Parameters.Add(prm)

        ' Create all LineSeries for this technical
        Dim Serie As LineSerie
        Serie = New LineSerie(CVO_STRING, Color.BurlyWood)
        LineSeries.Add(Serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Chaikin Volatility Oscillator is a moving average derivative of the Accumulation/Distribution index."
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
        Dim NewRst As New Recordset
        Dim CvoF As New Field
        Dim HlCol As New Field
        Dim HlRs As New Recordset

        On Error GoTo ErrorHandler
        '** Validate the field result name
        Dim FieldName As String
        If (FieldNameResult.Length = 0) Then
            FieldName = CVO_STRING
        Else
            FieldName = FieldNameResult
        End If

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs
        Dim Periods As Single = Me.Parameters(0).Value
        ' The number of records between the two averages compared. E.g. 12 compares each
        ' average with the one 12 records earlier.
        Dim RC As Single = Me.Parameters(1).Value

        Dim I As Integer 'found dim
        Dim AFC As Integer
        Dim RecordCount As Integer

        Dim CurAvNew As Double
        Dim LastAvNew As Double
        Dim Cvo1, Cvo2 As Double
        Dim CvoCal As Double

        '** get record count from clsDatabase recordset
        RecordCount = Db.getRecordCount

        '** initialize recordset fields
        CvoF.initialize(RecordCount, FieldName)
        HlCol.initialize(RecordCount, "HL")

        '*   Sets the db cursor to the first record
        Db.MoveFirst()

        'Get High-Low Column
        For I = 1 To RecordCount
            ' The cursor position indexes both the read and the write, so the MoveFirst above
            ' must come first. E.g. High 12.5 and Low 11 give 1.5.
            HlCol.setValue(Db.getPosition, Rs.getField("High").getValue(Db.getPosition) - _
                Rs.getField("Low").getValue(Db.getPosition))
            Db.MoveNext()
        Next

        ' If MAType matches no case, tch stays Nothing, and the With block below fails into
        ' the error handler, which raises 1105.
        Dim tch As Technical = Nothing
        Select Case MAType
            Case MATypes.Simple
                tch = New TechnicalSMAV
            Case MATypes.Exponential
                tch = New TechnicalEMAV
            Case MATypes.TimeSeries
                tch = New TechnicalTSMAV
            Case MATypes.Triangular
                tch = New TechnicalTAMAV
            Case MATypes.Variable
                tch = New TechnicalVMAV
            Case MATypes.Weighted
                tch = New TechnicalWMAV
            Case MATypes.VIDYA
                tch = New TechnicalVIDYA
            Case MATypes.Modified
                tch = New TechnicalMMAV
        End Select
        With tch
            .Db = Db
            .CustomFieldSource = HlCol
            .FieldNameResult = "HLMA"
            .Parameters(0).Value = Periods
            .Calculate()
        End With
        HlRs = tch.Result
        Dim CNF As Integer

        ' Output starts once the earlier compared average is one record past the averaging
        ' window. E.g. Periods 12 and Rate of Change 12 start at record 25.
        CNF = Periods + RC + 1
        Db.setPosition(CNF)

        For I = CNF To RecordCount
            ' CurAvNew is the average RC records back, and LastAvNew is the current one.
            CurAvNew = HlRs.getField("HLMA").getValue(Db.getPosition - RC)
            LastAvNew = HlRs.getField("HLMA").getValue(Db.getPosition)
            '%%
            '%
            '%   Calculate Cvo. If for some reason the number 
            '%   is divisbale by zero then Cvo automatically
            '%   will be set to zero.
            '%
            If (CurAvNew <> 0) And (LastAvNew <> 0) Then
                Cvo1 = (CurAvNew - LastAvNew)
                Cvo2 = (Cvo1 / CurAvNew)
                ' This is the percent change of the current average against the earlier one.
                ' E.g. 2.0 then 2.5 gives (2.0 - 2.5) / 2.0 * -100 = 25.
                CvoCal = (Cvo2 * -100)
            Else
                CvoCal = 0
            End If
            CvoF.setValue(I, CvoCal)
            Db.MoveNext()
        Next

        '** Empty the periods of data
        For AFC = 0 To CNF - 1
            CvoF.setValue(AFC, Technical.NULL_VALUE)
        Next

        '*   Sets the db cursor back to the first record
        Db.MoveFirst()
        '*   Add fields to recordset
        NewRst.addField(CvoF)
        Result = NewRst
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Oscillator.ChaikinVolitlity.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
#End Region 'ChaikinVolatility
