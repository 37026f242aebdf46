' Computes a volatility-adjusted average. TechnicalSQAR is run on the same source and Periods, and
' its R-squared, scaled by the R2 Size parameter, sets how much of the current value is mixed with
' the previous record's value. Calculate walks from one record past the start record to the end
' and writes each blend into its own field. It then strips the helper fields and returns the
' Recordset in Result. The blend uses the previous source value, not the previous result.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalVIDYA
    Inherits Technical

#Region "Constants"
    Public Const VIDYA_STRING As String = "VIDYA"
#End Region

    Private m_Periods As Short = 0
    Private m_R2Size As Short
    Private m_Shifts As Short = 0

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Volatility Index Dynamic Average"
        Me.Symbol = VIDYA_STRING
        Me.Group = Technical.GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close

        'Setup parameters
        ' Periods
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        ' R2 Size
        p = New Parameter("R2 Size", 0.65, 99, 0, 0.01)
        Me.Parameters.Add(p)
        ' Shifts
        p = New Parameter("Shifts", 0, 65500, 1, 1)
        Me.Parameters.Add(p)
        '  MA 
        line = New LineSerie(VIDYA_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True

        Me.Description = "VIDYA (Volatility Index Dynamic Average), developed by Chande, is a moving average derived from linear regression R2."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim resultField As New Field, Periods, Shifts, R2Size As Single
        Dim fldSource As Field
        Dim i, Paso, count As Integer, SQAR As TechnicalSQAR, bHasR2 As Boolean
        Dim StartRecord, EndRecord As Integer, ResultName, nSQAR, nForc, nslp, nitc As String
        Dim avg, diffclose As Double
        Dim CurrentMA As Double, Output As Recordset
        Output = New Recordset
        nSQAR = TechnicalSQAR.SQAR_STRING
        nForc = "FORC"
        nslp = TechnicalSLOP.SLOP_STRING
        nitc = "ITCP"

        On Error GoTo ErrorHandler

        If FieldNameResult.Length = 0 Then
            ResultName = VIDYA_STRING
        Else
            ResultName = FieldNameResult
        End If

        Db = Me.Db

        ' Parameters
        Periods = Me.Parameters(0).Value
        R2Size = Me.Parameters(1).Value
        Shifts = Me.Parameters(2).Value

        fldSource = Me.FieldSource
        i = Db.getRecordCount

        resultField.initialize(i, ResultName)
        ' The helper runs when the Recordset created above has no SQAR field; its Result replaces
        ' Output, and bHasR2 marks that its fields are removed later.
        If Not (Output.isValidField(nSQAR)) Then
            SQAR = New TechnicalSQAR
            SQAR.Db = Db
            SQAR.CustomFieldSource = fldSource
            ' R-squared uses this indicator's Periods as its window length.
            SQAR.Parameters(0).Value = Periods
            SQAR.Calculate()
            Output = SQAR.Result
            SQAR = Nothing
            bHasR2 = True
        End If

        StartRecord = GetStartRecord(fldSource)
        ' Starting one record past the start record gives the MovePrevious below an earlier record
        ' to read.
        EndRecord = StartRecord + 1

        Paso = EndRecord
        Db.setPosition(Paso)

        For count = Paso To i
            ' diffclose takes the previous record's source value. The MovePrevious and MoveNext
            ' pair leaves the cursor where it was, so the MoveNext at the end of the pass is the
            ' only net step.
            Db.MovePrevious()
            diffclose = fldSource.getValue(Db.getPosition)
            Db.MoveNext()

            ' Where the R-squared field holds NULL_VALUE, the previous value is stored unchanged.
            If Output.getValue(nSQAR, Db.getPosition) = NULL_VALUE Then
                resultField.setValue(Db.getPosition, diffclose)
            Else
                ' With an R-squared of 0.9 and R2Size 0.65, avg is 0.585; a current value of 20
                ' and a previous value of 18 give 0.585*20 + 0.415*18 = 19.17.
                avg = Output.getValue(nSQAR, Db.getPosition) * R2Size
                CurrentMA = avg * (fldSource.getValue(Db.getPosition)) + (1 - avg) * diffclose
                If (Db.getPosition >= 1) And (Db.getPosition <= i) Then
                    resultField.setValue(Db.getPosition, CurrentMA)
                End If
            End If
            Db.MoveNext()
        Next

        ' The SQAR, SLOP, ITCP and FORC fields are removed only when the helper ran here, leaving
        ' the VIDYA field added below.
        If bHasR2 Then
            If (Output.isValidField(nSQAR)) Then Output.removeField(nSQAR)
            If (Output.isValidField(nslp)) Then Output.removeField(nslp)
            If (Output.isValidField(nitc)) Then Output.removeField(nitc)
            If (Output.isValidField(nForc)) Then Output.removeField(nForc)
        End If

        Db.MoveFirst()
        Output.addField(resultField)
        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Errors after On Error become error 1105 with a generic message.
        Err.Raise(1105, "MovingAverage.VIDYA.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
