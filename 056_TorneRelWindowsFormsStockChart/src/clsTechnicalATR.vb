'*
'*   The Average True Range (Wilder) measures market volatility.
'*
'*   <p>Created: 30-Nov-2003</p>
'*
'*   @version 1.0
'**
Public Class clsTechnicalATR
    Inherits Technical

    '* 
    '*   Symbol string constant for this technical
    '** 
    Public Const ATR_STRING As String = "ATR"

    '*
    '*   Creates an instance of the Average True Range Index class for the Technical Index.
    '**
    Public Sub New()
        Name = "Average TrueRange"
        Symbol = ATR_STRING
        Group = GroupTypes.Oscillator

        ' Create all available Parameters for this technical
        Dim Prm As Parameter
        Prm = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(Prm)

        ' Create all LineSeries for this technical
        Dim serie As LineSerie
        serie = New LineSerie(ATR_STRING, Color.BurlyWood)
        LineSeries.Add(serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Average True Range (Wilder) measures market volatility."
    End Sub

    '***
    '**
    '**   Calculates the results of the technical indicator.<br>
    '*
    '**   This method must be called always before accessing the results (Result property).<br>
    '**
    '**   @see #result
    '*
    '*
    Public Overrides Sub Calculate()
        Dim NewRst As New Recordset
        Dim NewField As New Field
        Dim trFd As New clsTechnicalTR
        ' The average is always a simple moving average; MAType is not consulted by this
        ' class.
        Dim smavFd As New TechnicalSMAV

        ' Any failure here, including one inside the TR or average calculation, is replaced by
        ' error 1105 with a generic message.
        On Error GoTo ErrorHandler
        '** Validate the field result name
        Dim FieldName As String
        If (FieldNameResult.Length = 0) Then
            FieldName = ATR_STRING
        Else
            FieldName = FieldNameResult
        End If

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs
        Dim Periods As Single = Me.Parameters(0).Value
        Dim AFC As Integer
        Dim RecordCount As Integer 'clsDatabase recordset record count
        '** get record count from clsDatabase recordset
        RecordCount = Db.getRecordCount

        trFd.Db = Db
        ' This name must match the getField lookup below.
        trFd.FieldNameResult = "TR"
        trFd.Calculate()
        NewField = trFd.Result.getField("TR")

        With smavFd
            .Db = Db
            ' Averages the TR values instead of a price column.
            .CustomFieldSource = NewField
            .Parameters(0).Value = Periods
            .FieldNameResult = "A"
            .Calculate()
        End With
        NewRst = smavFd.Result
        NewField = NewRst.getField("A")
        ' Renamed so that the result is found under the line series name.
        NewField.setName(FieldName)

        ' Only positions 0 to Periods that hold exactly 0 become NULL_VALUE; a non-zero early
        ' value is kept.
        For AFC = 0 To Periods
            If NewField.getValue(AFC) = 0 Then
                NewField.setValue(AFC, Technical.NULL_VALUE)
            End If
        Next

        '*   Sets the db cursor back to the first record
        Db.MoveFirst()
        Dim RstResult As New Recordset
        RstResult.addField(NewField)
        Result = RstResult
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Oscillator.AverageTrueRange.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
