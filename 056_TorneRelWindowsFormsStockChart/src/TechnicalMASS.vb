''' <summary>
''' Computes a mass index from high-low ranges, summing over a window the ratio of a smoothed range
''' to a twice-smoothed range. Calculate runs TechnicalHML to get the "HML" field and feeds it to a
''' 9-period TechnicalEMAV that writes "EMA". It then reruns the same EMAV instance with that output
''' as its source to get the second smoothing. The final loop walks the cursor through each window
''' of periods records and writes the sum at the window's last record.
''' </summary>
Public Class TechnicalMASS
    Inherits Technical

#Region "Local Const(s)"
    Public Const MASS_STRING = "MASS"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Mass Index"
        Symbol = MASS_STRING
        Group = GroupTypes.Index
        Dim param1 As Parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(param1)
        Dim serie1 As LineSerie = New LineSerie(MASS_STRING, Drawing.Color.Cornsilk)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Mass Index identifies price changes by indexing the narrowing and widening change between high and low prices."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim EMA As Recordset
        Dim emaVALUE As Recordset
        Dim fieldMass As New Field
        Dim HMLtla As New TechnicalHML
        Dim HMLrst As Recordset
        Dim emavTla As New TechnicalEMAV
        Dim currentValue As Double
        Dim rst As Recordset
        Dim periods As Single
        Dim records As Integer
        Dim i As Integer
        Dim rstResult As Recordset
        Dim intMass As Integer
        Dim massIndex As Double
        Dim fieldNameMass As String
        Dim fieldHML As Field
        Dim positionstart As Integer

        If FieldNameResult.Length = 0 Then
            fieldNameMass = MASS_STRING
        Else
            fieldNameMass = FieldNameResult
        End If

        On Error GoTo EH

        dbMain = Db
        rst = Rs
        periods = Parameters.Item(0).Value
        records = dbMain.getRecordCount

        ' Periods must lie between 1 and the record count.
        If periods < 1 Or periods > records Then
            Err.Raise(1101, "Index.MassIndex", "Invalid Periods")
        End If

        fieldMass.initialize(records, fieldNameMass)

        HMLtla.Db = Db
        ' The field is named "HML" so it can be fetched by that name just below.
        HMLtla.FieldNameResult = "HML"
        HMLtla.Calculate()

        HMLrst = HMLtla.Result
        fieldHML = HMLrst.getField("HML")

        emavTla.Db = Db
        emavTla.CustomFieldSource = fieldHML
        ' Both smoothing passes use a fixed 9 and do not depend on the Periods parameter.
        emavTla.Parameters.Item(0).Value = 9
        emavTla.FieldNameResult = "EMA"
        emavTla.Calculate()

        EMA = emavTla.Result
        fieldHML = EMA.getField("EMA")

        ' Reusing emavTla keeps its cursor, its period of 9 and its result name "EMA". Only the
        ' source changes, so the second run smooths the first run's output.
        emavTla.CustomFieldSource = fieldHML

        emavTla.Calculate()

        emaVALUE = emavTla.Result
        ' The first computed window needs twice the period count of history. With 14 periods, i
        ' starts at 29.
        positionstart = periods * 2 + 1

        dbMain.setPosition(positionstart)

        For i = positionstart To records + 1
            massIndex = 0

            ' Places the cursor at the window's first record. With 14 periods and i = 29, the sum
            ' covers records 15 to 28.
            dbMain.setPosition(i - periods)

            For intMass = 1 To periods
                currentValue = emaVALUE.getValue("EMA", dbMain.getPosition)
                ' Positions where the second smoothing is 0 are skipped and add nothing to the
                ' sum.
                If currentValue <> 0 Then
                    massIndex = massIndex + (EMA.getValue("EMA", dbMain.getPosition) / currentValue)
                End If
                dbMain.MoveNext()
            Next intMass
            ' After the inner loop the cursor is one past the window. Stepping back puts it on the
            ' window's last record, for example 28 when i = 29.
            dbMain.MovePrevious()

            fieldMass.setValue(dbMain.getPosition, massIndex)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()

        rstResult = New Recordset
        rstResult.addField(fieldMass)
        Me.Result = rstResult
        Exit Sub

EH:
        Err.Raise(1105, "Index.MassIndex.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
