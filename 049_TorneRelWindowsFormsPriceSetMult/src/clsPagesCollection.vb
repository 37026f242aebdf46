' Holds pages of symbols: each clsListOfSymbols keeps a keyed dictionary and a separate list, and
' clsPagesCollection keeps all pages plus the active page and the active symbol.
Imports System.Collections.Generic

Public Class clsListOfSymbols
	Public ListOfSymbol As New Dictionary(Of String, clsSymbol) 'danh sach ma
	''' <summary>
	''' This list is filled apart from ListOfSymbol, and nothing keeps the two in step.
	''' </summary>
	Private m_Symbols As New List(Of clsSymbol)

	Public Property Symbols() As List(Of clsSymbol)
		Get
			Return m_Symbols
		End Get
		Set(ByVal value As List(Of clsSymbol))
			m_Symbols = value
		End Set
	End Property
End Class

Public Class clsPagesCollection
	Private m_ListOfSymbols As New List(Of clsListOfSymbols)
	''' <summary>
	''' Callers set this and ActiveSymbol directly, and nothing checks that the page is in
	''' ListOfSymbols or that the symbol belongs to it.
	''' </summary>
	Private m_ActivePage As clsListOfSymbols
	Private m_ActiveSymbol As clsSymbol

	Public Property ActiveSymbol() As clsSymbol
		Get
			Return m_ActiveSymbol
		End Get
		Set(ByVal value As clsSymbol)
			m_ActiveSymbol = value
		End Set
	End Property

	Public Property ActivePage() As clsListOfSymbols
		Get
			Return m_ActivePage
		End Get
		Set(ByVal value As clsListOfSymbols)
			m_ActivePage = value
		End Set
	End Property

	Public Property ListOfSymbols() As List(Of clsListOfSymbols)
		Get
			Return m_ListOfSymbols
		End Get
		Set(ByVal value As List(Of clsListOfSymbols))
			m_ListOfSymbols = value
		End Set
	End Property
End Class
