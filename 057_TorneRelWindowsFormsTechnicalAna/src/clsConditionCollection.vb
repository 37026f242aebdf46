' Groups condition entries for one market and sector, with a mode that chooses between a default
' condition number and a custom list. The XmlAttribute marks make DefaultCondition, Market, Sector
' and Mode serialize as attributes under XmlSerializer, while the CustomCondition list serializes
' as child elements. GetCondition searches the custom list. The constructor creates that list
' empty, so lookups work before any entry is added.
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports TorneRel.Windows.Forms.TechnicalAnalysis.clsCondition

Public Class clsConditionCollection
    Public Enum enumConditionModes
        ModeDefault
        ModeCustom
    End Enum
    Private _Market As enumSymbolGroupType = enumSymbolGroupType._ALL
    Private _Sector As String = ""
    Private _DefaultCondition As Integer = 0
    Private _CustomCondition As List(Of clsCondition) = Nothing

    Private _Mode As enumConditionModes = enumConditionModes.ModeDefault
    <XmlAttribute("DefaultCondition")> Public Property DefaultCondition() As Integer
        Get
            Return _DefaultCondition
        End Get
        Set(ByVal value As Integer)
            _DefaultCondition = value
        End Set
    End Property
    Public Property CustomCondition() As List(Of clsCondition)
        Get
            Return _CustomCondition
        End Get
        Set(ByVal value As List(Of clsCondition))
            _CustomCondition = value
        End Set
    End Property
    <XmlAttribute("Market")> Public Property Market() As enumSymbolGroupType
        Get
            Return _Market
        End Get
        Set(ByVal value As enumSymbolGroupType)
            _Market = value
        End Set
    End Property
    <XmlAttribute("Sector")> Public Property Sector() As String
        Get
            Return _Sector
        End Get
        Set(ByVal value As String)
            _Sector = value
        End Set
    End Property
    <XmlAttribute("Mode")> Public Property Mode() As enumConditionModes
        Get
            Return _Mode
        End Get
        Set(ByVal value As enumConditionModes)
            _Mode = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the first custom entry whose Condition matches exactly and whose Period matches
    ''' ignoring case. For example, ("RSI", "d") matches an entry with Period "D", but ("rsi", "D")
    ''' does not match it. When nothing matches it returns Nothing. Any exception during the scan,
    ''' such as a null strPeriod or a null list, is swallowed and also gives Nothing.
    ''' </summary>
    Public Function GetCondition(ByVal strCondition As String, ByVal strPeriod As String) As clsCondition
        Dim itemCon As clsCondition = Nothing
        Try
            For Each itemCon In _CustomCondition
                If strCondition = itemCon.Condition AndAlso strPeriod.ToUpper = itemCon.Period.ToUpper Then
                    Return itemCon
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Public Sub New()
        _CustomCondition = New List(Of clsCondition)
    End Sub
End Class
