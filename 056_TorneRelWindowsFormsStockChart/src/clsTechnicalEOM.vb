#Region "Technical.Oscillator.EaseOfMovement"
'*
'*   The Ease of Movement oscillator shows a unique relationship between price change and volume.
'*
'*   <p>Created: 15-Mar-2004</p>
'*
'*   @version 1.0
'**
Public Class clsTechnicalEOM
    Inherits Technical

    Public Const EOM_STRING As String = "EOM"

    '*
    '*   Creates an instance of the Ease of Movement Index class 
    '*   for the Technical.Oscillator Index.
    '**
    Public Sub New()
        Name = "Ease Of Movement"
        Symbol = EOM_STRING
        Group = GroupTypes.Oscillator
        MAType = MATypes.Simple

        ' Create all available Parameters for this technical
        Dim Prm As Parameter
        Prm = New Parameter("Periods", 10, 65500, 1, 1)
        Parameters.Add(Prm)

        ' Create all LineSeries for this technical
        Dim Serie As LineSerie
        Serie = New LineSerie(EOM_STRING, Color.BurlyWood)
        LineSeries.Add(Serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Ease of Movement oscillator shows a unique relationship between price change and volume."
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
        Dim RoeF As New Field
        Dim MaRs As Recordset = Nothing

        On Error GoTo ErrorHandler
        '** Validate the field result name
        Dim FieldName As String
        If (FieldNameResult.Length = 0) Then
            FieldName = EOM_STRING
        Else
            FieldName = FieldNameResult
        End If

        Dim Db As Database = Me.Db
        Dim RS As Recordset = Me.Rs
        Dim Periods As Single = Me.Parameters(0).Value

        Dim I As Integer 'found dim
        Dim AFC As Integer

        Dim RecordCount As Integer 'clsDatabase recordset record count

        Dim TempHghLw, TempR, BoxR As Double
        Dim Eom1, Eom2 As Double
        '** get record count from clsDatabase recordset
        RecordCount = Db.getRecordCount

        '** initialize recordset fields
        RoeF.initialize(RecordCount, FieldName)

        ' Starts at record 2 because each step needs the previous record's midpoint.
        Db.setPosition(2)
        For I = 2 To RecordCount
            ' The midpoint move, e.g. High 12 and Low 10 after High 10 and Low 8 give 11 - 9 =
            ' 2.
            TempHghLw = (RS.getValue("High", Db.getPosition) + RS.getValue("Low", _
                Db.getPosition)) / 2 - (RS.getValue("High", Db.getPosition - 1) + RS.getValue("Low", Db.getPosition - 1)) / 2
            TempR = RS.getValue("High", Db.getPosition) - RS.getValue("Low", Db.getPosition)

            ' A zero High - Low range gives 0 instead of dividing by zero.
            If TempR <> 0 Then
                BoxR = RS.getValue("Volume", Db.getPosition) / TempR
                If BoxR <> 0 Then Eom1 = TempHghLw / BoxR Else Eom1 = 0
            Else
                BoxR = 0
                Eom1 = 0
            End If
            ' Eom1 equals move * range / volume. E.g. move 2, range 2 and volume 40000 give
            ' BoxR 20000 and Eom1 0.0001, which becomes 1 after scaling.
            Eom2 = Eom1 * 10000

            RoeF.setValue(Db.getPosition, Eom2)
            Db.MoveNext()
        Next

        ' If MAType matches no case, Obj stays Nothing, and the With block below fails into
        ' the error handler, which raises 1105.
        Dim Obj As Technical = Nothing
        Select Case MAType
            Case MATypes.Simple
                Obj = New TechnicalSMAV
            Case MATypes.Exponential
                Obj = New TechnicalEMAV
            Case MATypes.TimeSeries
                Obj = New TechnicalTSMAV
            Case MATypes.Triangular
                Obj = New TechnicalTAMAV
            Case MATypes.Variable
                Obj = New TechnicalVMAV
            Case MATypes.Weighted
                Obj = New TechnicalWMAV
            Case MATypes.VIDYA
                Obj = New TechnicalVIDYA
            Case MATypes.Modified
                Obj = New TechnicalMMAV
        End Select

        With Obj
            .Db = Db
            ' The average is taken over the raw EOM values written above.
            .CustomFieldSource = RoeF
            .FieldNameResult = "MA"
            .Parameters(0).Value = Periods
            .Calculate()
        End With
        MaRs = Obj.Result

        ' RoeF now refers to the averaged field, so the raw values are not returned.
        RoeF = MaRs.getField("MA")
        RoeF.setName(FieldName)

        '** Empty the periods of data
        For AFC = 0 To Periods
            RoeF.setValue(AFC, Technical.NULL_VALUE)
        Next
        Db.MoveFirst()

        Dim RS2 As New Recordset
        RS2.addField(RoeF)
        Result = RS2
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Oscillator.EaseOfMovement.UnexpectedError", _
                "An unexpected error has occured")
    End Sub
End Class

#End Region 'EaseOfMovement
