' Computes a triangular moving average of the source field. For each record from the first full
' window onward, Calculate takes the Periods values ending at that record and, going back from it,
' weights them from 1 up to a peak and back down to 1. It then divides the weighted sum by the
' total weight. Even and odd Periods are handled apart because the peak weight and the number of
' values carrying it differ. The result is stored at the window's newest record in a one-field
' Recordset placed in Result, and the cursor is returned to the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalTAMAV
    Inherits Technical

#Region "Constants"
    Public Const TAMAV_STRING As String = "TAMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Triangular Moving Average"
        Me.Symbol = TAMAV_STRING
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
        line = New LineSerie(TAMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True

        Me.Description = "The Triangular Moving Average is similar to a Simple Moving Average, except that more weight is given to the price in the middle of the moving average periods."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim TMA1, SUMA As Double, i As Integer, CN As Integer
        Dim CNG1 As Integer, TMA2 As Single, counter As Integer, Output As Recordset
        Output = New Recordset

        On Error GoTo ErrorHandler

        Db = Me.Db


        Dim Periods As Single = Me.Parameters(0).Value
        Dim Shifts As Single = Me.Parameters(1).Value
        Dim fld As Field = Me.FieldSource
        Dim StartRecord As Integer = GetStartRecord(fld)
        Dim EndRecord As Integer
        Dim ResName As String


        ' The output field is named TAMAV whatever FieldNameResult holds.
        ResName = TAMAV_STRING
        Dim currpos As Integer
        Dim fldRes As New Field
        Dim fldAux As New Field

        i = Db.getRecordCount
        fldAux.initialize(i, "MA1")
        fldRes.initialize(i, ResName)

        ' Primero se saca la media movil central y luego se calcula la triangular
        If Periods Mod 2 = 0 Then
            TMA1 = Fix(Periods / 2)
            TMA2 = TMA1

        Else
            TMA1 = Periods / 2
            TMA2 = Fix(TMA1) + 1
        End If

        counter = 1
        ' Starting at StartRecord + Periods - 1 lets the first window reach back to StartRecord
        ' without passing it.
        EndRecord = StartRecord + Periods - 1
        Db.setPosition(EndRecord)

        For currpos = EndRecord To i
            SUMA = 0
            CN = 0
            If Periods Mod 2 = 0 Then
                counter = 2
                ' The window starts at currpos and runs back Periods records, so
                ' currpos itself is included.
                Db.setPosition(currpos)
                ' Weights rise going back from currpos; the cursor steps back after each read but
                ' stops at record 1, so that record would be read again.
                For CNG1 = 1 To TMA1
                    SUMA = SUMA + (CNG1 * fld.getValue(Db.getPosition))
                    counter = 21
                    If Db.getPosition > 1 Then Db.MovePrevious()
                    CN = CN + CNG1
                Next CNG1


                counter = 3
                ' The second half continues from where the first half left off, with weights
                ' falling back to 1.
                For CNG1 = TMA1 To 1 Step -1
                    SUMA = SUMA + (CNG1 * fld.getValue(Db.getPosition))
                    If Db.getPosition > 1 Then Db.MovePrevious()
                    CN = CN + CNG1
                Next CNG1
                ' CN is the weight total. Periods 4 gives weights 1,2,2,1 and CN 6, so values 10,
                ' 11, 12, 13 (newest first) give (10+22+24+13)/6 = 11.5.
                SUMA = SUMA / CN

                counter = 4
                Db.setPosition(Db.getPosition + TMA1)
            Else

                counter = 5
                Db.setPosition(currpos)
                counter = 6
                For CNG1 = 1 To TMA2

                    SUMA = SUMA + (CNG1 * fld.getValue(Db.getPosition))
                    CN = CN + CNG1
                    counter = 7
                    If Db.getPosition > 1 Then Db.MovePrevious()

                Next CNG1

                counter = 8
                ' For Periods 5 the weights are 1,2,3 then 2,1, so CN is 9 and the centre value
                ' carries a third of the weight.
                For CNG1 = TMA2 - 1 To 1 Step -1

                    SUMA = SUMA + (CNG1 * fld.getValue(Db.getPosition))
                    counter = 9
                    If Db.getPosition > 1 Then Db.MovePrevious()
                    CN = CN + CNG1
                Next CNG1

                SUMA = SUMA / CN
                counter = 10
                Db.setPosition(Db.getPosition + TMA2)
            End If

            counter = 11

            ' The cursor is placed on currpos whatever the weighting loops and the adjustment
            ' above left it on, so the value is stored at the newest record of its window and
            ' MoveNext steps to the next record.
            Db.setPosition(currpos)
            If (Db.getPosition >= 1) And (Db.getPosition <= i) Then
                fldRes.setValue(Db.getPosition, SUMA)
            End If
            Db.MoveNext()
        Next currpos
        Db.MoveFirst()

        Output.addField(fldRes)

        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Errors after On Error surface as error 1105 with a generic message.
        Err.Raise(1105, "MovingAverage.TriangularMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
