#Region "Technical.Oscillator.FastStochastics"
'*
'*   The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed in 
'*   proportion to its closing price range over a specified period of time.
'*
'*   <p>Created: 02-Dec-2003</p>
'*
'*   @version 1.0
'**
Public Class clsTechnicalFSTO
    Inherits Technical

    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"

    '**
    '*   Creates an instance of the Fast Stochastic Index class 
    '*   for the Technical Index.
    '*
    '**
    Public Sub New()
        Name = "Fast Stochastics Oscillator"
        Symbol = "FSTO"
        Group = GroupTypes.Oscillator
        MAType = MATypes.Simple


        ' Create all available Parameters for this technical
        Dim Prm As Parameter
        Prm = New Parameter("%K Periods", 9, 65500, 1, 1)
        Parameters.Add(Prm)

        Prm = New Parameter("%K Slowing", 3, 65500, 1, 1)
        Parameters.Add(Prm)

        Prm = New Parameter("%D Periods", 3, 120, 1, 1)
        Parameters.Add(Prm)

        ' Create all LineSeries for this technical
        Dim Serie As LineSerie
        Serie = New LineSerie(STO_K_STRING, Color.Cyan)
        LineSeries.Add(Serie)

        Serie = New LineSerie(STO_D_STRING, Color.Red)
        LineSeries.Add(Serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed in proportion to its closing price range over a specified period of time."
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
        ' All calculation is delegated to clsTechnicalSTO; this class only supplies its own
        ' defaults and MAType.
        Dim TStoc As New clsTechnicalSTO
        Dim Db As Database = Me.Db

        With TStoc
            .Db = Db

            ' Parameters are copied by index, so their order here (%K Periods, %K Slowing, %D
            ' Periods) must stay aligned with the order in clsTechnicalSTO.
            .Parameters(0).Value = Parameters(0).Value
            .Parameters(1).Value = Parameters(1).Value
            .Parameters(2).Value = Parameters(2).Value
            .MAType = MAType

            .Calculate()
            ' Result is taken exactly as produced. FieldNameResult is not forwarded, so the
            ' field names come from clsTechnicalSTO.
            Result = .Result
        End With
    End Sub
End Class
#End Region 'FastStochastics
