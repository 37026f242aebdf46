''' <summary>
''' Acceleration is a second order indicator, in that it measures the momentum of an already momentous indicator 
''' (i.e. "Does momentum predict a faster rate of change in price?"). In addition, acceleration provides a way of 
''' "detrending" the price series, thus reducing the overall trend within a cycle.
''' </summary>
''' <remarks>
''' <b>Formula</b> (From "Technical Analysis of Stocks & Commodities" magazine) <br></br>
''' <br></br>
''' acceleration = momentum( momentum( price, <b>Periods1</b>), <b>Periods2</b>) <br></br>
''' <br></br>
''' Note: Use two successive "Momentum" calculations reflecting two different methods of calculating momentum. 
''' Recommended: the sum of these two momentums can be zero or very close to it in a neutral market.
''' </remarks>
Public Class TechnicalACC
    Inherits TorneRel.Windows.Forms.StockChart.Technical

#Region " Constructors "
    ''' <summary>
    ''' Both parameters are named Periods. Calculate takes the first for the inner momentum and the
    ''' second for the outer one.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        With Me
            .Name = "Accerelation"
            .Symbol = ACC_STRING
            .Group = GroupTypes.Oscillator
            .Source = SourceTypes.Close

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 10, 65500, 1, 1)
            Parameters.Add(lp)
            lp = New Parameter("Periods", 10, 65500, 1, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(ACC_STRING, Color.BurlyWood)
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False

            .Description = "No detail."

        End With
    End Sub

#End Region 'Constructors

#Region " Technical Strings Defined "

    Public Const ACC_STRING As String = "ACC"

#End Region 'Technical Strings Defined

#Region " Methods "

    Public Overrides Sub Calculate()
        Dim currentDb As Database
        ' One momentum instance runs twice, and the second run replaces its Result.
        Dim TMOM1 As New TechnicalMOM
        Dim fld As New Field
        Dim rsMom As New Recordset
        Dim Period1, Period2 As Single
        Dim period As Integer
        Dim resultName As String
        Dim fldSource As Field

        If FieldNameResult.Length = 0 Then
            resultName = ACC_STRING
        Else
            resultName = FieldNameResult
        End If

        currentDb = Db

        Period1 = Parameters(0).Value
        Period2 = Parameters(1).Value

        fldSource = FieldSource
        ' The record count comes from the database, not from the source field.
        period = currentDb.getRecordCount
        fld.initialize(period, resultName)

        On Error GoTo ErrorHandler
        With TMOM1
            .Db = currentDb
            .CustomFieldSource = fldSource
            ' Both passes write under the same result name. That is how the second pass and the
            ' final lookup find the field.
            .FieldNameResult = resultName

            .Parameters(0).Value = Period1
            .Calculate()
            rsMom = .Result

            ' The second pass uses the first momentum series as its source, which gives momentum
            ' of momentum.
            .CustomFieldSource = rsMom.getField(resultName)
            .FieldNameResult = resultName
            .Parameters(0).Value = Period2
            .Calculate()
            rsMom = .Result

        End With

        fld.setName(resultName)
        ' The result is the second pass's field, already named with the result name.
        fld = rsMom.getField(resultName)

        Dim rsResult As New Recordset
        rsResult.addField(fld)
        Result = rsResult
        Exit Sub

ErrorHandler:
        Err.Raise(1105, _
                    "Index.VariableAccumulateDistribution.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub

#End Region  'Methods

End Class
