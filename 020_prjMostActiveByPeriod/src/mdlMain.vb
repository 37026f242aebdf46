''' <summary>
''' Shared state and error reporting that wcMostActiveByPeriod calls, modelled on the other parts'
''' modules.
''' </summary>
Module mdlMain

    ''' <summary>
    ''' The control that reports errors; set by its constructor.
    ''' </summary>
    Public frmMainAppRef As wcMostActiveByPeriod = Nothing
    ''' <summary>
    ''' Share type of each symbol (e.g. "DR"), handed in by the host through SymbolShareType.
    ''' </summary>
    Public dictSymbolShareType As New Dictionary(Of String, String)

    Public Sub AddErrorToLog(ByVal strMethodName As String, ByVal oEx As Exception)
        Try
            If frmMainAppRef IsNot Nothing AndAlso oEx IsNot Nothing Then
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, oEx)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strLnNumber As String = ""
        Try
            If oEx IsNot Nothing Then
                strLnNumber = New Diagnostics.StackTrace(oEx, True).ToString.Trim
            End If
        Catch ex As Exception

        End Try
        Return strLnNumber
    End Function
End Module

''' <summary>
''' The four tables: oHeads(i) draws the head row (period and countdown) of table i, oGrids(i) its
''' ranked rows.
''' </summary>
Public Class clsGridListsCollection
    Public oHeads As New List(Of clsGridList.clsGridList)
    Public oGrids As New List(Of clsGridList.clsGridList)
End Class

''' <summary>
''' The symbols traded in one table's current period, in ranking order, and by name.
''' </summary>
Public Class clsListOfSymbols
    Public Symbols As New List(Of clsSymbol)
    Public dictSymbols As New Dictionary(Of String, clsSymbol)

    Public Function CheckSymbolInList(ByVal strSymbol As String) As Boolean
        Return dictSymbols.ContainsKey(strSymbol)
    End Function

    ''' <summary>
    ''' Position of the symbol in Symbols, or -1.
    ''' </summary>
    Public Function FindIndex(ByVal strSymbol As String) As Integer
        Return Symbols.FindIndex(Function(o) o.Symbol = strSymbol)
    End Function
End Class

''' <summary>
''' One symbol's trades within a table's period.
''' </summary>
Public Class clsSymbol
    Public Property No As Integer
    Public Property Symbol As String = ""
    Public Property Last As Double
    Public Property Prev As Double
    Public Property Chg As Double
    Public Property Ceiling As Double
    Public Property Floor As Double
    Public Property BoardLot As Double
    Public Property IPO As Double
    Public Property Volume As Decimal
    Public Property Value As Decimal
    Public Property Trade As Integer
End Class
