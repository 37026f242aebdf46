Imports TorneRel.Libraries.Beta

''' <summary>
''' The stocks of the chosen sector with their closing prices, and the market and sector index
''' series of the same dates (date yyyy-MM-dd -> value, oldest first). ShowData computes each
''' stock's beta, alpha, correlation and coefficient of determination against the market or the
''' sector (the control's CompareType) over the control's Period, and writes them to its grid, one
''' row per stock in list order.
''' </summary>
Public Class clsListOfSymbol
    Public ListOfSymbol As New List(Of clsSymbol)
    Public SortValueMarket As New SortedList
    Public SortValueSector As New SortedList
    Public NameMarket As String = ""
    Public NameSector As String = ""

    Public Sub ShowData(ByVal wc As wcBetaViewBySector)
        Dim oBench As SortedList = If(wc.CompareType = enumCompType.Sector, SortValueSector, SortValueMarket)
        Dim oBeta As New ClsBeta
        Dim arrResult() As String = Nothing
        AddHandler oBeta.CalculateCompleted, Sub(strBeta, strAlpha, strCorr, strCoef) arrResult = {strBeta, strAlpha, strCorr, strCoef}

        For i As Integer = 0 To ListOfSymbol.Count - 1
            Dim objSymbol As clsSymbol = ListOfSymbol(i)
            ' Only the dates that both series hold are paired, oldest first.
            Dim lstBench As New List(Of String)
            Dim lstSymbol As New List(Of String)
            For Each strDate As String In oBench.Keys
                If objSymbol.SortValueSymbol.ContainsKey(strDate) AndAlso CStr(objSymbol.SortValueSymbol(strDate)) <> "" Then
                    lstBench.Add(CStr(oBench(strDate)))
                    lstSymbol.Add(CStr(objSymbol.SortValueSymbol(strDate)))
                End If
            Next
            arrResult = {"", "", "", ""}
            oBeta.InputData(CStr(wc.Period), String.Join(";", lstBench), String.Join(";", lstSymbol))
            oBeta.Calculate()

            wc.oGridlist.TextMatrix(i + 1, StatColumn.Symbol) = objSymbol.NameSymbol
            wc.oGridlist.TextMatrix(i + 1, StatColumn.Beta) = arrResult(0)
            wc.oGridlist.TextMatrix(i + 1, StatColumn.Alpha) = arrResult(1)
            wc.oGridlist.TextMatrix(i + 1, StatColumn.CorrCoeff) = arrResult(2)
            wc.oGridlist.TextMatrix(i + 1, StatColumn.CoeffDeter) = arrResult(3)
        Next
    End Sub

    Public Function ChkSymbolInList(ByVal strSymbol As String) As Boolean
        Return ListOfSymbol.Exists(Function(o) o.NameSymbol = strSymbol)
    End Function
End Class
