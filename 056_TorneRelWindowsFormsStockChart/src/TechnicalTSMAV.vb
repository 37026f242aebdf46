' Builds a shifted copy of the FORC field that TechnicalFORC produces for the same source and
' Periods, and returns it in Result. Calculate runs the helper and reads its FORC value at each
' record from the start record on. It writes each value Shifts records later into its own field.
' It then removes the SQAR, SLOP, ITCP and FORC fields from the helper's Recordset before adding
' that field, and leaves the cursor of Db on the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalTSMAV
    Inherits Technical

#Region "Constants"
    Private Const TSMAV_STRING As String = "TSMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "TimeSeries Moving Average"
        Me.Symbol = TSMAV_STRING
        Me.Group = Technical.GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close

        'Setup parameters
        ' Periods
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        ' Shifts
        p = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(p)
        '  MA 
        line = New LineSerie(TSMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True

        Me.Description = "A Time Series Moving Average is similar to a Simple Moving Average, except that values are derived from linear regression forecast values instead of raw values."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim fldRes As New Field, TSMA As Double, Periods, Shifts As Single, fldSource As Field
        Dim i, counter As Integer, Indicator As TechnicalFORC, prevPos As Integer, Output As Recordset
        Dim StartRecord, EndRecord As Integer, ResName, nsqa, nforc, nslp, nitc As String, _
            hasperiods As Boolean
        nsqa = TechnicalSQAR.SQAR_STRING
        nforc = "FORC"
        nslp = TechnicalSLOP.SLOP_STRING
        nitc = "ITCP"
        Output = New Recordset
        Db = Me.Db
        Periods = Me.Parameters(0).Value
        Shifts = Me.Parameters(1).Value

        fldSource = Me.FieldSource
        On Error GoTo ErrorHandler

        If FieldNameResult.Length = 0 Then
            ResName = TSMAV_STRING
        Else
            ResName = FieldNameResult
        End If

        i = Db.getRecordCount
        fldRes.initialize(i, ResName)
        ' The helper runs when the Recordset created above lacks a FORC field; its Result then
        ' replaces Output, and hasperiods records that its fields must be cleaned up.
        If Not (Output.isValidField(nforc)) Then
            Indicator = New TechnicalFORC
            Indicator.Db = Db
            Indicator.CustomFieldSource = fldSource
            ' The helper takes this indicator's Periods as its first parameter and reads the same
            ' source field.
            Indicator.Parameters(0).Value = Periods
            Indicator.Calculate()
            Output = Indicator.Result
            Indicator = Nothing
            hasperiods = True
        End If

        StartRecord = GetStartRecord(fldSource)
        ' Copying starts at the start record itself, with no warm-up offset.
        EndRecord = StartRecord

        prevPos = EndRecord
        Db.setPosition(prevPos)

        For counter = EndRecord To i

            TSMA = Output.getValue(nforc, Db.getPosition)

            ' Shifts moves the stored position: with Shifts 2 the value read at record 10 goes to
            ' record 12, and targets outside 1..i are dropped.
            If (Db.getPosition + CInt(Shifts) >= 1) And (Db.getPosition + CInt(Shifts) <= i) Then
                fldRes.setValue(Db.getPosition + CInt(Shifts), TSMA)
            End If


            Db.MoveNext()
        Next

        ' Removing the helper fields leaves the TSMAV field added below as this indicator's output
        ' in Result.
        If hasperiods Then
            If (Output.isValidField(nsqa)) Then Output.removeField(nsqa)
            If (Output.isValidField(nslp)) Then Output.removeField(nslp)
            If (Output.isValidField(nitc)) Then Output.removeField(nitc)
            If (Output.isValidField(nforc)) Then Output.removeField(nforc)
        End If


        Db.MoveFirst()

        Output.addField(fldRes)

        Me.Result = Output

        Exit Sub
ErrorHandler:
        ' Errors after On Error become error 1105 with a generic message.
        Err.Raise(1105, "MovingAverage.TimeSeriesMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
