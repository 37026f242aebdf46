''' <summary>
''' One stock (or the index) of a reply. Row is its 1-based rank; grid rows 1 and 2 are headers,
''' so it is drawn on grid row Row + 2. An empty clsSymbol blanks its row.
''' </summary>
Public Class clsSymbol
    Public Property Row As Integer
    Public Property Symbol As String = ""
    Public Property FullSymbol As String = ""
    Public Property Last As Double
    Public Property Prev As Double
    Public Property Chg As Double
    Public Property PChg As Double
    Public Property SecID As Integer
    ''' <summary>
    ''' "1" after a live price change, "0" once drawn.
    ''' </summary>
    Public Property newRow As String = "0"
    Public Property NetProfitQ As Double
    Public Property NetProfitQNow As Double
    Public Property Quarter As String = ""
    Public Property CurrFiscal As String = ""
    Public Property AsofDate As String = ""

    Public Sub AddDataToGrid(ByVal uc As ucComparativeRelativeStrength)
        Dim intRow As Integer = Row + 2
        Dim bHasData As Boolean = Symbol <> ""
        With uc.oGridList
            .TextMatrix(intRow, idxCol.Number) = If(bHasData, CStr(Row), "")
            .TextMatrix(intRow, idxCol.Symbol) = Symbol
            .TextMatrix(intRow, idxCol.PChg) = If(bHasData, PChg.ToString("#,##0.00"), "")
            .TextMatrix(intRow, idxCol.NetProfit) = ""
            .CustomDrawMatrix(intRow, idxCol.NetProfit) = bHasData
            .TextMatrix(intRow, idxCol.NetProfitQ) = If(bHasData, NetProfitQ.ToString("#,##0.00"), "")
            .TextMatrix(intRow, idxCol.NetProfitQNow) = If(bHasData, NetProfitQNow.ToString("#,##0.00"), "")
            .TextMatrix(intRow, idxCol.AsofDate) = AsofDate
        End With
        RefreshTextData(uc)
    End Sub

    ''' <summary>
    ''' Colours the row: No., Symbol and %Chg by the sign of PChg, the net profits by their sign.
    ''' </summary>
    Public Sub RefreshTextData(ByVal uc As ucComparativeRelativeStrength)
        If Row < 1 Then Return
        Dim intRow As Integer = Row + 2
        Dim oColor As Color = uc.GetCompareColor("0", PChg)
        With uc.oGridList
            .ForeColorMatrix(intRow, idxCol.Number) = oColor
            .ForeColorMatrix(intRow, idxCol.Symbol) = oColor
            .ForeColorMatrix(intRow, idxCol.PChg) = oColor
            .ForeColorMatrix(intRow, idxCol.NetProfitQ) = uc.GetCompareColor("0", NetProfitQ)
            .ForeColorMatrix(intRow, idxCol.NetProfitQNow) = uc.GetCompareColor("0", NetProfitQNow)
        End With
    End Sub
End Class
