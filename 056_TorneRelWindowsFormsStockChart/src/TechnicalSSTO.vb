' Exposes the slow stochastic as its own indicator by copying its three parameters and MAType into
' a new TechnicalSTO on the same Db and returning that object's Result as is. Its defaults, %K
' Slowing 3 and the Modified moving average, make TechnicalSTO take its slow branch, which smooths
' %D a second time.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalSSTO
    Inherits Technical

    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"

    Public Sub New()
        Me.Name = "Slow Stochastics Oscillator"
        Me.Symbol = "SSTO"
        Me.Group = Technical.GroupTypes.Oscillator
        Me.MAType = MATypes.Modified

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Copied by position into TechnicalSTO as %K periods, slowing and %D periods, so the order
        ' must stay.
        iParameter = New Parameter("%K Periods", 9, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("%K Slowing", 3, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("%D Periods", 3, 120, 1, 1)
        Me.Parameters.Add(iParameter)

        iLineSerie = New LineSerie(TechnicalSSTO.STO_K_STRING, Color.Cyan)
        Me.LineSeries.Add(iLineSerie)
        iLineSerie = New LineSerie(TechnicalSSTO.STO_D_STRING, Color.Red)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed " & _
                         "in proportion to its closing price range over a specified period of time."
    End Sub

    ''' <summary>
    ''' No error handler here: errors from TechnicalSTO propagate to the caller unchanged.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iTechnicalSSTO As TechnicalSTO

        iTechnicalSSTO = New TechnicalSTO
        iDb = Me.Db
        With iTechnicalSSTO
            .Db = iDb
            .Parameters(0).Value = Me.Parameters(0).Value
            .Parameters(1).Value = Me.Parameters(1).Value
            .Parameters(2).Value = Me.Parameters(2).Value
            .MAType = Me.MAType
            .Calculate()
            Me.Result = .Result
        End With
    End Sub

End Class
