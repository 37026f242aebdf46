' Computes a money flow index over a window of periods records. Each record's typical price times
' its volume is added to a positive or a negative total, depending on whether the typical price
' rose or fell from the record before it. Calculate reads High, Low, Close and Volume at the
' cursor's position, moving the cursor back and forth to reach each record and its predecessor. It
' writes 100 - 100 / (1 + positive / negative) at the window's last record.
Imports System.Math

Public Class TechnicalMOF
    Inherits Technical

#Region "Local Const(s)"
    Public Const MOF_STRING = "MOF"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Money Flow"
        Symbol = MOF_STRING
        Group = GroupTypes.Index
        Dim param1 As Parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(param1)
        Dim serie1 As LineSerie = New LineSerie(MOF_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Money Flow Index measures money flow of a security, using volume and price for calculations."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldMOF As New Field
        Dim moneyFlowRatio As Double
        Dim negVal As Double
        Dim PosVal As Double
        Dim periods As Single
        Dim currentVol As Double
        Dim prevTyPrice As Double
        Dim i As Integer
        Dim currTyPrice As Double
        Dim rst As Recordset
        Dim records As Integer
        Dim mofIndex As Double
        Dim intMOF As Integer
        Dim rstResult As Recordset
        Dim fieldNameMOF As String
        Dim positionstart As Integer

        If FieldNameResult.Length = 0 Then
            fieldNameMOF = MOF_STRING
        Else
            fieldNameMOF = FieldNameResult
        End If

        dbMain = Db
        rst = Rs
        periods = Parameters.Item(0).Value
        records = dbMain.getRecordCount
        ' Periods must lie between 1 and the record count. This check runs before On Error is set,
        ' so a bad value raises error 1101 directly.
        If periods < 1 Or periods > records Then
            Err.Raise(1101, "Index.MoneyFlowIndex", "Invalid Periods")
        End If

        fieldMOF.initialize(records, fieldNameMOF)

        On Error GoTo EH

        ' Starting at periods + 2 leaves room for the predecessor read. With 14 periods, i = 16
        ' places the window on records 2 to 15, and record 1 is read only as the first
        ' predecessor.
        positionstart = periods + 2
        dbMain.setPosition(positionstart)

        For i = positionstart To records + 1
            PosVal = 0
            negVal = 0
            dbMain.setPosition(i - periods)

            For intMOF = 1 To periods

                ' Each step reads the predecessor, returns to the current record and then
                ' advances, so every inner iteration moves the cursor one record net.
                dbMain.MovePrevious()

                prevTyPrice = (rst.getField("High").getValue(dbMain.getPosition) + rst.getField("Low").getValue(dbMain.getPosition) + rst.getField("Close").getValue(dbMain.getPosition)) / 3
                dbMain.MoveNext()
                currentVol = rst.getField("Volume").getValue(dbMain.getPosition)
                ' Volumes below 1 are counted as 1, so a zero-volume record still adds its typical
                ' price.
                If currentVol < 1 Then

                    currentVol = 1
                End If

                currTyPrice = (rst.getField("High").getValue(dbMain.getPosition) + rst.getField("Low").getValue(dbMain.getPosition) + rst.getField("Close").getValue(dbMain.getPosition)) / 3

                ' An unchanged typical price adds to neither total.
                If currTyPrice > prevTyPrice Then
                    PosVal = PosVal + (currTyPrice * currentVol)
                ElseIf currTyPrice < prevTyPrice Then
                    negVal = negVal + (currTyPrice * currentVol)
                End If
                dbMain.MoveNext()

            Next intMOF
            dbMain.MovePrevious()

            ' A value is written only when both totals are nonzero; otherwise the record keeps its
            ' initialized value.
            If PosVal <> 0 And negVal <> 0 Then

                moneyFlowRatio = PosVal / negVal
                ' For example, a positive total of 300 and a negative total of 100 give a ratio of
                ' 3 and an index of 100 - 25 = 75.
                mofIndex = (100 - (100 / (1 + moneyFlowRatio)))
                fieldMOF.setValue(dbMain.getPosition, mofIndex)

            End If
        Next
        dbMain.MoveFirst()

        rstResult = New Recordset
        rstResult.addField(fieldMOF)
        Me.Result = rstResult
        Exit Sub

EH:
        Err.Raise(1105, "Index.MoneyFlowIndex.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
