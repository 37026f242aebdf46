' Exposes the fast stochastic as its own indicator by forwarding its three parameters and MAType
' to a new TechnicalSTO on the same Db and taking that object's Result unchanged. With the default
' %K Slowing of 1, TechnicalSTO takes its fast branch and returns unsmoothed %K with its %D.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalFSTO
    Inherits Technical

    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"

    Public Sub New()
        Me.Name = "Fast Stochastics Oscillator"
        Me.Symbol = "FSTO"
        Me.Group = Technical.GroupTypes.Oscillator
        Me.MAType = MATypes.Simple

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Order matters: Calculate copies Parameters(0) to (2) by position into TechnicalSTO,
        ' which reads them as %K periods, slowing and %D periods.
        iParameter = New Parameter("%K Periods", 9, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("%K Slowing", 1, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("%D Periods", 3, 120, 1, 1)
        Me.Parameters.Add(iParameter)

        iLineSerie = New LineSerie(TechnicalFSTO.STO_K_STRING, Color.Cyan)
        Me.LineSeries.Add(iLineSerie)
        iLineSerie = New LineSerie(TechnicalFSTO.STO_D_STRING, Color.Red)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed " & _
                         "in proportion to its closing price range over a specified period of time."
    End Sub

    ''' <summary>
    ''' There is no error handler here, so errors raised by TechnicalSTO, including its 1105, reach
    ''' the caller unchanged.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iTechnicalFSTO As TechnicalSTO

        iTechnicalFSTO = New TechnicalSTO
        iDb = Me.Db
        With iTechnicalFSTO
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
