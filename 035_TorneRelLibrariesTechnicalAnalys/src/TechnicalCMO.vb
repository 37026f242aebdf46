Imports System.Math
Imports System.Drawing
Imports TorneRel.Libraries

''' <summary>
''' Chande momentum oscillator. It sums the rising and the falling close-to-close changes over
''' Periods pairs and gives 100 * (up - down) / (up + down), which lies between -100 and 100.
''' </summary>
Public Class TechnicalCMO
    Inherits Technical
    ' Calculation Method
    ' begin at period 2,  until time period 14 only use 14 periods as tmie series and calculate by same method

    Public Const CMO_STRING As String = "CMO"

    Sub New()

        Name = "Chande Momentum Oscillator"
        Symbol = CMO_STRING
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close
        Dim P As Parameter
        Dim s As LineSerie

        P = New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(P)

        ' CMO
        s = New LineSerie(CMO_STRING, Color.Orange)
        LineSeries.Add(s)
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False

        Description = "The Chande Momentum Oscillator (Chande) is an advanced momentum oscillator derived from linear regression."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim UpSum, DownSum, CMO, PrevClose, CurrClose As Double
        Dim Field1 As Field
        Dim NumOfPeriod2, i, J, Recordcount As Integer
        Dim PeriodInDay As Single
        Dim RsResult As Recordset
        Dim FieldClose As Field
        Dim Entry, StartRecord As Integer

        Dim CMO_STRING As String

        If Me.FieldResult Is Nothing Then
            CMO_STRING = TechnicalCMO.CMO_STRING
        Else
            CMO_STRING = Me.FieldResult.Fieldname
        End If

        On Error GoTo Err_Handler
        Db = Me.Db
        FieldClose = Me.FieldSource
        PeriodInDay = Parameters(0).Value
        StartRecord = Me.GetStartRecord(FieldClose)

        LineSeries(0).DisplayName = "." & TechnicalCMO.CMO_STRING & " " & getOptionalString()

        Recordcount = Db.GetRecordCount
        NumOfPeriod2 = 0

        ' record the start record for the lookup
        ' have to note that we are starting off through the records becuase of the last record we need
        Entry = StartRecord + PeriodInDay - 1

        Field1 = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            CalculateFields.ContainsKey(CMO_STRING) Then
            Field1 = CalculateFields(CMO_STRING)

            ' this will occur if the last field hasnt been added yet
            If Recordcount <> Field1.Items.Count Then
                Field1.Items.Add(CType(Technical.NULL_VALUE, String))
            End If

            ' The value from iteration J is stored at J + 1, so the newest record is filled by J =
            ' Recordcount - 2.
            Entry = Recordcount - 2
        Else
            Field1 = New Field(CMO_STRING, Recordcount)
        End If

        ' calculate the CMO
        For J = Entry To Recordcount - 1
            ' Positions the cursor at the window start. Example with Periods 14 and J = 20: the
            ' start is 7, and the loop reads the pairs 6-7 through 19-20, ending at J.
            NumOfPeriod2 = J - (PeriodInDay - 1) + 1 ' Because Record Number start from 1, + additional 1 to make it 
            Db.SetPosition(NumOfPeriod2)
            UpSum = 0
            DownSum = 0

            For i = 1 To PeriodInDay
                Db.MovePrevious()
                PrevClose = FieldClose.GetValue(Db.GetPosition)
                Db.MoveNext()
                CurrClose = FieldClose.GetValue(Db.GetPosition)
                ' A pair with a null close adds to neither sum.
                If PrevClose <> Technical.NULL_VALUE AndAlso CurrClose <> Technical.NULL_VALUE Then
                    If CurrClose > PrevClose Then
                        UpSum = UpSum + CurrClose - PrevClose
                    ElseIf CurrClose < PrevClose Then
                        DownSum = DownSum + PrevClose - CurrClose ' suppose to get absolute value
                    End If
                End If
                Db.MoveNext()

            Next
            Db.MovePrevious()
            ' If every close in the window is equal, both sums are 0 and the result is null.
            If UpSum + DownSum = 0 Then
                CMO = Technical.NULL_VALUE
            Else
                CMO = 100 * (UpSum - DownSum) / (UpSum + DownSum)
            End If

            If Not IsNotNullResult AndAlso CMO <> Technical.NULL_VALUE Then
                IsNotNullResult = True
            End If

            NumOfPeriod2 = J + 1
            ' The last iteration has no following record to store into, so it ends the loop
            ' without writing.
            If NumOfPeriod2 > Recordcount - 1 Then
                Exit For
            End If

            Db.SetPosition(NumOfPeriod2)
            Field1.SetValue(Db.GetPosition, CMO)
            Db.MoveNext()
        Next
        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        RsResult = New Recordset()
        RsResult.AddField(Field1)

        ' save any last minute changes made to the fields
        If Me.CalculateFields.ContainsKey(CMO_STRING) Then
            Me.CalculateFields(CMO_STRING) = Field1
        Else
            Me.CalculateFields.Add(CMO_STRING, Field1)
        End If
        Result = RsResult

        Exit Sub
Err_Handler:
        Err.Raise(1105, "Oscillator.CMO.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
