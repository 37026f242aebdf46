' Keeps symbol records in an ordered list plus a dictionary keyed by each record's trimmed,
' upper-cased Symbol. Callers must fill both, and Remove drops an entry from both.
Option Explicit On

Imports clsGridList

Public Class clsListOfSymbols
#Region "Declare Variables"
    Private oSymbols As List(Of clsSymbol) = New List(Of clsSymbol)

#End Region

#Region "Properties"
    Public dictSymbols As Dictionary(Of String, clsSymbol) = New Dictionary(Of String, clsSymbol)

    Public Property Symbols() As List(Of clsSymbol)
        Get
            Return (Me.oSymbols)
        End Get
        Set(ByVal value As List(Of clsSymbol))
            Me.oSymbols = value
        End Set
    End Property
#End Region

#Region "Class Method"
    Public Sub Remove(ByVal oSymbol As clsSymbol)
        If oSymbol IsNot Nothing AndAlso Me.dictSymbols.ContainsKey(oSymbol.Symbol) Then
            ' Removes the dictionary's stored instance rather than the argument, so a different
            ' object with the same key still removes the matching list entry.
            Me.Symbols.RemoveAt(Me.Symbols.IndexOf(Me.dictSymbols(oSymbol.Symbol)))
            Me.dictSymbols.Remove(oSymbol.Symbol)
        End If
    End Sub
#End Region
End Class
